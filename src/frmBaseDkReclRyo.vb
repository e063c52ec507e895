''' <summary>
''' Copies dish (料理) data from the source connection pro_strRcyMotoDbConn into the target database,
''' after a *.calryo file has been picked and its kind checked. On execution the form backs up the
''' target file and reads every source dish key that has detail rows. It then builds arrays of SQL
''' statements and runs them against the target. uscUwagaki picks one of three modes: 0 inserts only
''' dishes missing from the target, 1 deletes and re-inserts each dish, and 2 shows each dish in
''' frmEditRyoSave and executes it at once when confirmed. uscUwagakiShn and two check boxes decide
''' how the related food, composite-food and component rows are copied. All SQL builders share a
''' ByRef string array plus a last-used index that starts at -1.
''' </summary>
Public Class frmBaseDkReclRyo
    Inherits frmBaseDkReclOrg

#Region "変数宣言"
    '========================================================================================
    '   変数宣言領域
    '========================================================================================

    ''' <summary>画面称格納変数</summary>
    ''' <remarks></remarks>
    Private pri_strGmnNm As String = "料理再利用"

    ''' <summary>
    ''' Five-part dish key in the column order of M_料理. The same shape holds the source key read
    ''' from the source database and the target key the SQL writes to; both are filled from the same
    ''' row, except in mode 2, where the target is read back from frmEditRyoSave.
    ''' </summary>
    Private Structure srtRyoPKeyInfo
        Dim ChoKtDai As Integer
        Dim ChoKtSho As Integer
        Dim ShokushuKbn As Integer
        Dim DaikgaeNo As Integer
        Dim RyoNo As Integer
    End Structure

    ''' <summary>
    ''' Number of dishes whose key conditions are OR-ed into one chunk in subMakeDelInsSqlUwagaki.
    ''' fncGetMakeInsSql divides the dish count by the same value to predict how many chunks, each
    ''' worth seven progress ticks, will be processed.
    ''' </summary>
    Private Const pri_conRyoMatome As Integer = 100
#End Region

#Region "New"
    '========================================================================================
    '   Newイベント
    '========================================================================================

    Public Sub New()
        InitializeComponent()

        '画面名設定
        '------------------------------------------------------------------------------------
        Me.pro_strGmnNm = Me.pri_strGmnNm

        '基底クラス設定
        Me.pro_JikkouKind = clsEnum.e_save_kind.ryo

    End Sub

#End Region

#Region "サブルーチン"
    '========================================================================================
    '   サブルーチン
    '========================================================================================
    Private Sub uscChkUwagakiShnTani_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnTani.evtCheckedChanged
        Try
            ' Both override check boxes funnel into the same visibility check, so toggling either
            ' one re-evaluates the pair.
            Call Me.subVisibleHacTaniLbl()
        Catch ex As clsShard.ThrowException
            ' Exception pattern shared by every method here: a ThrowException raised deeper gets
            ' this class and method added to its route and is rethrown unchanged, while any other
            ' exception is wrapped once in a new ThrowException carrying its message and the
            ' current location, so exceptions leaving these Try blocks are always ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Sub uscChkUwagakiShnHac_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnHac.evtCheckedChanged
        Try
            ' Same handling as the unit check box: a change on the order-unit box re-runs
            ' subVisibleHacTaniLbl.
            Call Me.subVisibleHacTaniLbl()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 制御変数初期化処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            ' Defers entirely to the base initialisation; the override adds this method to the
            ' exception route when that call fails.
            Call MyBase.subOvrInitBefore()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ファイルオープンダイアログ表示処理
    ''' </summary>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean
        Dim strSaveObj As String
        Try
            ' The incoming filter is not passed on; the base dialog always gets the dish-file
            ' filter for *.calryo. The save-target label is cleared first so a file that fails the
            ' content check does not leave the previous description showing.
            If MyBase.subOverOpenFileDialog("料理 (*.calryo)|*.calryo") = True Then
                Me.uscSaveObj.Prp_Text = ""

                '内容チェック
                '------------------------------------------------------------------------
                If Me.fncOverDbKindCheckGetComment() = False Then
                    ' When the content check fails, the recycle comment box is emptied too, and
                    ' False tells the caller the file was rejected.
                    Me.ucpRecl.Prp_Text = ""
                    Return False
                End If

                '保存対象指定テキスト
                '------------------------------------------------------------------------
                strSaveObj = ""
                ' The length of pro_strSaveJokenAry decides the label. Length 2 gives "A ～ B".
                ' Length 4 gives "A（ C ～ D ）" from elements 0, 2 and 3. Length 6 gives "A － C（ E ～
                ' F ）" from elements 0, 2, 4 and 5. Any other length leaves the label empty. For
                ' example, {"x","y"} yields "x ～ y".
                Select Case Me.pro_strSaveJokenAry.Length - 2
                    Case 0
                        strSaveObj = Me.pro_strSaveJokenAry(0) & " ～ " & Me.pro_strSaveJokenAry(1)
                    Case 2
                        strSaveObj = Me.pro_strSaveJokenAry(0) & _
                                   "（ " & Me.pro_strSaveJokenAry(2) & " ～ " & Me.pro_strSaveJokenAry(3) & " ）"
                    Case 4
                        strSaveObj = Me.pro_strSaveJokenAry(0) & _
                                   " － " & Me.pro_strSaveJokenAry(2) & _
                                   "（ " & Me.pro_strSaveJokenAry(4) & " ～ " & Me.pro_strSaveJokenAry(5) & " ）"
                End Select
                Me.uscSaveObj.Prp_Text = strSaveObj
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        ' Reached whenever no exception occurs and the content check did not fail. This includes
        ' the case where the base dialog returned False, in which case nothing above was changed.
        Return True
    End Function

    ''' <summary>
    ''' データベース保存種類チェック処理
    ''' </summary>
    ''' <param name="prm_save_kind"></param>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Function fncOverDbKindCheck(ByVal prm_save_kind As Integer) As Boolean
        Dim blnChk As Boolean = False
        Try
            ' Only the dish save kind is accepted, the same e_save_kind.ryo the constructor stores
            ' in pro_JikkouKind; every other value leaves blnChk False.
            Select Case prm_save_kind
                Case clsEnum.e_save_kind.ryo
                    blnChk = True
            End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
        Return blnChk
    End Function

    ''' <summary>
    ''' 実行前チェック処理
    ''' </summary>
    ''' <remarks>
    ''' ファイルオープン時にチェックする為ダミー
    ''' </remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        'ファイルオープン時にチェック

        Dim blnChk As Boolean = False
        Try
            '戻り値設定
            '--------------------------------------------------------------------------------
            blnChk = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try
        ' True on every call; the file's content is checked when it is opened, through
        ' fncOverDbKindCheckGetComment in subOverOpenFileDialog.
        Return blnChk
    End Function

    ''' <summary>
    ''' 実行処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Sub subOverExec()

        Dim intSqlIdx As Integer
        Dim strSqlAry() As String
        ' The backup name is taken before the Try so the Finally block can still delete the file
        ' by that name.
        Dim strBackFileName As String = fncGetBackFileNm()                          'バックアップファイル名
        Dim blnDel As Boolean = False
        ' Order inside the Try: wait cursor, all controls disabled, a copy of pro_DbFileNm written
        ' under strBackFileName, and only then fncGetMakeInsSql. In mode 2 that call already
        ' writes to the database while the user confirms each dish.
        Try

            'カーソル砂時計
            '--------------------------------------------------------------------------------
            Me.Cursor = Cursors.WaitCursor

            'メニュー無効化
            '--------------------------------------------------------------------------------
            Call subCtrlAllDisabled()

            'バックアップファイル作成
            '--------------------------------------------------------------------------------
            Call subFileCopy(Me.pro_DbFileNm, strBackFileName, True)

            '再利用処理sql作成
            '--------------------------------------------------------------------------------
            strSqlAry = Me.fncGetMakeInsSql(Me.pro_strRcyMotoDbConn)
            '-------------------------------------------------------------------------
            '●データ登録
            '-------------------------------------------------------------------------
            If Me.uscUwagaki.Prp_BtnSelectedIdx < 2 Then
                ' Reached only in modes 0 and 1, which merely collect SQL in fncGetMakeInsSql and
                ' run it here in one batch, with the statement count as the bar maximum. strSqlAry
                ' is Nothing when mode 0 found every dish already present or the source had no
                ' dishes; then only the bar maximum is set to 1.
                If Not IsNothing(strSqlAry) Then
                    'プログレスバー処理開始処理
                    '------------------------------------------------------------------------
                    Call subPrgrsBarStart(Me.pro_conProgBarMsg, strSqlAry.Length, 0)

                    'Db処理
                    '------------------------------------------------------------------------
                    Call Me.pro_clsDb.fncDbExec(strSqlAry, Me.pro_strDbConn, Me.uscProgress, 1, 10)
                Else
                    Me.uscProgress.subPrgrsBarSetMaxValue(1)
                End If
                '-------------------------------------------------------------------------
                '食品マスタ抽出データを単位、発注単位、目標量、在庫チェック日をゼロクリア
                '-------------------------------------------------------------------------
                Dim strShnSqlAry() As String = Nothing
                ' intSqlIdx is the last-used index of the new array, so -1 makes the first
                ' statement land at element 0.
                intSqlIdx = -1
                ' The food-master follow-up SQL, driven by the unit and order-unit check boxes,
                ' goes into its own array and runs only after the main batch has been executed.
                Call Me.subGetShnMstHoseiSql(Me.uscChkUwagakiShnTani.Prp_Checked, Me.uscChkUwagakiShnHac.Prp_Checked, strShnSqlAry, intSqlIdx)

                If Not IsNothing(strShnSqlAry) Then
                    'Db処理
                    '------------------------------------------------------------------------
                    Call Me.pro_clsDb.fncDbExec(strShnSqlAry, "", Nothing, 1, 10)

                End If
            End If

            'フラグセット
            '--------------------------------------------------------------------------------
            blnDel = True
            ' The flag is set just before Return, and the Finally block still runs. Only this path
            ' removes the backup, so when an exception leaves the method the backup copy stays on
            ' disk.
            Return

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            'バックアップファイル削除
            '--------------------------------------------------------------------------------
            If blnDel = True Then  '削除フラグがオンなら
                Call subFileDel(strBackFileName)
            End If

            'Menu Enable
            '--------------------------------------------------------------------------------
            Call subCtrlAllEnabled()

            'プログレスバー終了処理
            '--------------------------------------------------------------------------------
            Call subPrgrsBarEnd()

            ' Cleanup runs on success and failure alike: controls re-enabled, progress bar ended,
            ' cursor restored.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 再利用実施処理
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">再利用もとdb接続文字列</param>
    ''' <remarks>
    ''' </remarks>
    Private Function fncGetMakeInsSql(ByVal prm_strDbConnFrom As String) As String()
        ' Builds the recycle SQL from the source connection. It reads every source dish key that
        ' has at least one detail row and handles each according to uscUwagaki. For modes 0 and 1
        ' it then appends food-related SQL for the dishes remembered in info. The accumulated
        ' array is the result.
        Try
            Dim strRet As String() = Nothing
            ' Last used index of strRet; -1 means empty. It is passed ByRef to every SQL builder
            ' called here.
            Dim intLastSqlIdx As Integer = -1
            Dim aryAllPKeyTo As String() = Nothing
            Dim intPurodtDts As Integer = 0
            ' Starts as dk_exec, is handed to subSetPrmKey for each dish in mode 2, and is then
            ' overwritten with the choice the form returns.
            Dim e_kakunin As clsEnum.e_dk_kakunin = clsEnum.e_dk_kakunin.dk_exec
            Dim intCnt As Integer = 0
            Dim clsCom As New clsCommon

            ' Source keys of the dishes that got SQL in modes 0 and 1, later used to decide which
            ' foods to copy; cntRyoList holds its last index.
            Dim info() As srtRyoPKeyInfo = Nothing
            Dim cntRyoList As Integer = -1

            Dim srtKeyFrom As srtRyoPKeyInfo
            Dim allKeyMae3 As srtRyoPKeyInfo
            Dim strProgMsg As String
            Dim strRyoJoken As String
            Dim strWhere As String
            Dim strWhereBase As String
            Dim allKey() As String
            Dim strSql As String
            Dim blnFKakuninCansel As Boolean
            Dim allKeyCnt As Integer

            ' Mode 2 gets a different progress message; its bar counts only dishes, because no
            ' chunk ticks are reserved below.
            If Me.uscUwagaki.Prp_BtnSelectedIdx = 2 Then
                strProgMsg = Me.pro_conProgBarMsg
            Else
                strProgMsg = Me.pro_conProgBarMsgBef1
            End If
            ReDim allKey(0)
            strWhere = ""
            ' Key condition with the RM. alias. In mode 2 it is formatted per row and later
            ' re-aliased to RD. and RDF. by string replacement, so the prefix text must stay
            ' exactly "RM.".
            strWhereBase = "RM.調理形態大分類 = {0} AND RM.調理形態小分類={1} AND RM.食種区分={2} AND RM.代替番号={3} AND RM.料理番号={4} "
            strRyoJoken = ""
            ' Distinct dish keys from M_料理 that have at least one M_料理明細 row, so dishes without
            ' details are never recycled; ordered by the full key.
            strSql = "SELECT DISTINCT RM.調理形態大分類, RM.調理形態小分類, RM.食種区分, RM.代替番号, RM.料理番号 " & _
                     " FROM M_料理 RM  " & Environment.NewLine
            strSql &= "INNER JOIN M_料理明細 RD ON " & _
                      " RD.調理形態大分類=RM.調理形態大分類 AND RD.調理形態小分類=RM.調理形態小分類 " & Environment.NewLine
            strSql &= "       AND RD.食種区分 = RM.食種区分 AND RD.代替番号 = RM.代替番号 AND RD.料理番号 = RM.料理番号 " & _
                      Environment.NewLine
            strSql &= "ORDER BY RM.調理形態大分類, RM.調理形態小分類, RM.食種区分, RM.代替番号, RM.料理番号 "

            Dim dt As DataTable = Me.pro_clsDb.fncGetQueryData(strSql, prm_strDbConnFrom)
            Using dt
                Dim intMsg As Integer = 0
                ' Extra ticks are reserved only outside mode 2 and only when uscUwagakiShn is 1,
                ' the path where subMakeDelInsSqlUwagaki reports seven steps per chunk.
                If Me.uscUwagaki.Prp_BtnSelectedIdx <> 2 Then
                    'プログレスバーの件数を算出する
                    If Me.uscUwagakiShn.Prp_BtnSelectedIdx = 1 Then
                        intCnt = dt.Rows.Count
                        ' Chunk count is the truncated quotient plus one for any remainder. For
                        ' 250 dishes: 250/100 = 2.5 truncates to 2, and 250 Mod 100 = 50 adds 1,
                        ' giving 3 chunks. Times 7 that is 21, so the bar maximum becomes 250 + 21
                        ' = 271.
                        intMsg = clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, intCnt / pri_conRyoMatome, 0)
                        If dt.Rows.Count Mod pri_conRyoMatome > 0 Then
                            intMsg += 1
                        End If
                        intMsg *= 7

                    End If
                End If
                'プログレスバー処理
                Call Me.subPrgrsBarStart(strProgMsg, dt.Rows.Count + intMsg, 0)
                'インサートするキーを取得する
                '---------------------------------------------------------
                For i As Integer = 0 To dt.Rows.Count - 1
                    'from
                    With srtKeyFrom
                        ' Source and target keys start identical, so modes 0 and 1 copy each dish
                        ' onto the same key.
                        .ChoKtDai = dt.Rows(i).Item("調理形態大分類")
                        .ChoKtSho = dt.Rows(i).Item("調理形態小分類")
                        .ShokushuKbn = dt.Rows(i).Item("食種区分")
                        .DaikgaeNo = dt.Rows(i).Item("代替番号")
                        .RyoNo = dt.Rows(i).Item("料理番号")
                    End With
                    'to
                    With allKeyMae3
                        .ChoKtDai = dt.Rows(i).Item("調理形態大分類")
                        .ChoKtSho = dt.Rows(i).Item("調理形態小分類")
                        .ShokushuKbn = dt.Rows(i).Item("食種区分")
                        .DaikgaeNo = dt.Rows(i).Item("代替番号")
                        .RyoNo = dt.Rows(i).Item("料理番号")
                    End With

                    ' Integer key parts are converted to strings for subGetInsSqlPkDiff, in the
                    ' same order as the key fields.
                    aryAllPKeyTo = New String() {allKeyMae3.ChoKtDai, allKeyMae3.ChoKtSho, allKeyMae3.ShokushuKbn, allKeyMae3.DaikgaeNo, allKeyMae3.RyoNo}

                    ' Reset for each row; True means SQL was added for this dish and its key must
                    ' be remembered.
                    blnFKakuninCansel = False
                    Select Case Me.uscUwagaki.Prp_BtnSelectedIdx
                        Case 0, 1
                            If Me.uscUwagaki.Prp_BtnSelectedIdx = 0 Then
                                ' Mode 0 adds SQL only when the target has no dish with this key;
                                ' the return value tells whether it did.
                                blnFKakuninCansel = Me.fncMakeInsOnlySql(prm_strDbConnFrom, srtKeyFrom, allKeyMae3, aryAllPKeyTo, strRet, intLastSqlIdx)
                            Else
                                '再利用処理(削除後登録)
                                Call subMakeDelInsSql(prm_strDbConnFrom, srtKeyFrom, allKeyMae3, aryAllPKeyTo, strRet, intLastSqlIdx)
                                ' Mode 1 always deletes and re-inserts, so every dish counts as
                                ' handled.
                                blnFKakuninCansel = True
                            End If
                            If blnFKakuninCansel = True Then
                                'キー退避
                                cntRyoList += 1
                                ' ReDim Preserve grows info by one slot per handled dish and keeps
                                ' the earlier keys.
                                ReDim Preserve info(cntRyoList)
                                With info(cntRyoList)
                                    .ChoKtDai = srtKeyFrom.ChoKtDai
                                    .ChoKtSho = srtKeyFrom.ChoKtSho
                                    .DaikgaeNo = srtKeyFrom.DaikgaeNo
                                    .ShokushuKbn = srtKeyFrom.ShokushuKbn
                                    .RyoNo = srtKeyFrom.RyoNo
                                End With
                            End If
                        Case 2
                            With dt.Rows(i)
                                ' Key condition for this source dish, with the RM. alias. It is
                                ' reused for the detail query and, in food mode 0, for the food
                                ' query.
                                strWhere = String.Format(strWhereBase, .Item("調理形態大分類"), .Item("調理形態小分類"), .Item("食種区分"), .Item("代替番号"), .Item("料理番号"))
                            End With
                            '再利用登録処理(登録対象は常にインサート)
                            Dim dt2 As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei2, "", strWhere, "", "", prm_strDbConnFrom)
                            Using dt2
                                Me.subSetRyoriMem(dt2)
                            End Using
                            Call Me.pro_srtPrmkey.subSetPrmKey(clsEnum.e_ryo_save_mode.ryo_save_dk, e_kakunin)
                            '再利用時は料理明細を差し替えして確認のための表示処理をする
                            Call Me.pro_clsCom.subShowNextForm(Me, "frmEditRyoSave", Me.pro_srtPrmkey, False, True, True, True)
                            ' After frmEditRyoSave returns, prm_ary_key(0) holds the user's choice
                            ' as an e_dk_kakunin value.
                            e_kakunin = CInt(Me.pro_srtPrmkey.prm_ary_key(0))
                            Select Case e_kakunin
                                ' dk_exec builds and runs SQL for this dish right away, dk_recent
                                ' skips it, and dk_close abandons the remaining dishes.
                                Case clsEnum.e_dk_kakunin.dk_exec
                                    'データコミット
                                    Me.Cursor = Cursors.WaitCursor
                                    '
                                    With allKeyMae3
                                        ' The target key is read back from pro_srtPrmkey.ryori as
                                        ' the form left it.
                                        .ChoKtDai = Me.pro_srtPrmkey.ryori.t_dai
                                        .ChoKtSho = Me.pro_srtPrmkey.ryori.t_sho
                                        .ShokushuKbn = Me.pro_srtPrmkey.ryori.shokusyu_kbn
                                        .DaikgaeNo = Me.pro_srtPrmkey.ryori.daigae_no
                                        .RyoNo = Me.pro_srtPrmkey.ryori.ryo_no
                                    End With

                                    aryAllPKeyTo(0) = CStr(allKeyMae3.ChoKtDai)
                                    aryAllPKeyTo(1) = CStr(allKeyMae3.ChoKtSho)
                                    aryAllPKeyTo(2) = CStr(allKeyMae3.ShokushuKbn)
                                    aryAllPKeyTo(3) = CStr(allKeyMae3.DaikgaeNo)
                                    aryAllPKeyTo(4) = CStr(allKeyMae3.RyoNo)
                                    '
                                    If IsNothing(info) Then '配列が初期化されていない場合
                                        ' In mode 2, info holds one slot at most: it is created
                                        ' here when Nothing and erased after execution, so info(0)
                                        ' is always the current source dish.
                                        ReDim Preserve info(0)
                                    End If
                                    With info(0)
                                        .ChoKtDai = srtKeyFrom.ChoKtDai
                                        .ChoKtSho = srtKeyFrom.ChoKtSho
                                        .DaikgaeNo = srtKeyFrom.DaikgaeNo
                                        .ShokushuKbn = srtKeyFrom.ShokushuKbn
                                        .RyoNo = srtKeyFrom.RyoNo
                                    End With
                                    Select Case Me.uscUwagakiShn.Prp_BtnSelectedIdx
                                        ' Food mode 0 selects the foods used by this dish's
                                        ' details plus the constituent foods of its composite
                                        ' foods, re-aliasing the key condition to RD. and RDF.;
                                        ' the SQL text is handed to subMakeDelInsSqlMitouroku.
                                        Case 0
                                            '登録分
                                            strSql = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 SH INNER JOIN M_料理明細 RD ON " & _
                                                     "SH.食品群=RD.食品群 AND SH.食品コード=RD.食品コード AND SH.食品枝番=RD.食品枝番 WHERE " & _
                                                     strWhere.Replace("RM.", "RD.") & _
                                                     "UNION ALL " & _
                                                     "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 " & _
                                                     "FROM M_食品 AS SH  " & _
                                                     " INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番  " & _
                                                     " FROM M_複合食品 F INNER JOIN M_料理明細 RDF ON " & _
                                                     "RDF.食品群=F.食品群 AND RDF.食品コード=F.食品コード AND RDF.食品枝番 = F.食品枝番  AND " & _
                                                     strWhere.Replace("RM.", "RDF.") & _
                                                     ") " & _
                                                     "KS ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番" & _
                                                     " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "
                                            Call Me.subMakeDelInsSqlMitouroku(prm_strDbConnFrom, strRet, intLastSqlIdx, strSql, True)
                                        ' Food mode 1 runs the overwrite builder for the single
                                        ' key in info without progress ticks, since the mode 2 bar
                                        ' counts dishes only.
                                        Case 1
                                            '上書き処理
                                            Call Me.subMakeDelInsSqlUwagaki(prm_strDbConnFrom, info, strRet, intLastSqlIdx, False)

                                    End Select
                                    ' Food-master update SQL is appended to the same batch before
                                    ' it is executed.
                                    Call Me.subGetShnMstUpdSql(Me.uscChkUwagakiShnTani.Prp_Checked, Me.uscChkUwagakiShnHac.Prp_Checked, strRet, intLastSqlIdx)
                                    'Db処理
                                    '------------------------------------------------------------------------
                                    If Not IsNothing(strRet) Then
                                        ' Runs this dish's batch immediately, before the next dish
                                        ' is shown.
                                        Call Me.pro_clsDb.fncDbExec(strRet, "", Nothing, 1, 10)
                                    End If

                                    '-------------------------------------------------------------------------
                                    '食品マスタ抽出データを単位、発注単位、目標量、在庫チェック日をゼロクリア
                                    '-------------------------------------------------------------------------
                                    Dim strShnSqlAry() As String = Nothing
                                    ' The main batch has already run, so intLastSqlIdx is reused
                                    ' at -1 to start the correction array at element 0.
                                    intLastSqlIdx = -1
                                    Call Me.subGetShnMstHoseiSql(Me.uscChkUwagakiShnTani.Prp_Checked, Me.uscChkUwagakiShnHac.Prp_Checked, strShnSqlAry, intLastSqlIdx)

                                    If Not IsNothing(strShnSqlAry) Then
                                        'Db処理
                                        '------------------------------------------------------------------------
                                        Call Me.pro_clsDb.fncDbExec(strShnSqlAry, "", Nothing, 1, 10)

                                    End If
                                    '配列初期化
                                    Erase info
                                    ' Clears the food work table, the batch and its index so the
                                    ' next confirmed dish starts from empty state.
                                    Call Me.subWkTblClear(Me.pro_strMShnWkTblNm)
                                    strRet = Nothing
                                    intLastSqlIdx = -1
                                    Me.Cursor = Cursors.Default
                                Case clsEnum.e_dk_kakunin.dk_recent
                                    '処理スキップ
                                Case clsEnum.e_dk_kakunin.dk_close
                                    ' Jumps to the label inside the Using block and leaves the
                                    ' loop; the DataTable is still disposed and the post-loop code
                                    ' still runs.
                                    GoTo moveinExit
                            End Select
                            '--- 個々
                    End Select
                    ' One tick per source dish, whatever the mode or outcome; only dk_close leaves
                    ' before it.
                    Call Me.subPrgrsbarCountUp()
                Next

moveinExit:
            End Using

            ' Post-loop food handling for modes 0 and 1. In mode 2, info was erased after each
            ' execution, so it is Nothing here unless an earlier step failed.
            If Not IsNothing(info) Then
                Select Case Me.uscUwagakiShn.Prp_BtnSelectedIdx
                    Case 0
                        strSql = ""

                        '-------------------------------------------------------------------------
                        '●キーに該当する食品を検索しデータ登録
                        '-------------------------------------------------------------------------
                        If Me.uscUwagaki.Prp_BtnSelectedIdx = 0 Then
                            ' Collects each distinct food key (group, code, branch) across all
                            ' inserted dishes, including the constituents of composite foods.
                            Dim allShnKey() As srtShnKeyInfo = Nothing
                            Dim idx As Integer = -1
                            For i As Integer = LBound(info) To UBound(info)
                                'Key取得(インサートする料理の構成食品を取得する)
                                '--------------------------------------------------------------------------------
                                strSql = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH INNER JOIN " & _
                                         "M_料理明細 RD ON RD.食品群=SH.食品群 AND RD.食品コード=SH.食品コード AND RD.食品枝番 = SH.食品枝番 " & _
                                         "AND RD.調理形態大分類={0} AND RD.調理形態小分類={1} AND RD.食種区分={2} AND RD.代替番号={3} AND RD.料理番号={4} " & _
                                         "UNION ALL " & _
                                         "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 " & _
                                         "FROM M_食品 AS SH  " & _
                                         " INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番  " & _
                                         " FROM M_複合食品 F INNER JOIN M_料理明細 RDF ON " & _
                                         "RDF.食品群=F.食品群 AND RDF.食品コード=F.食品コード AND RDF.食品枝番 = F.食品枝番  AND " & _
                                         "RDF.調理形態大分類={0} AND RDF.調理形態小分類={1} AND RDF.食種区分={2} " & _
                                         "AND RDF.代替番号={3} AND RDF.料理番号={4}) " & _
                                         "KS ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番" & _
                                         " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "
                                ' String.Format fills the five key placeholders. Each is used
                                ' twice: once in the detail join and once in the composite-food
                                ' subquery.
                                strSql = String.Format(strSql, info(i).ChoKtDai, info(i).ChoKtSho, info(i).ShokushuKbn, _
                                                       info(i).DaikgaeNo, info(i).RyoNo)
                                Dim dt2 As DataTable = Me.pro_clsDb.fncGetQueryData(strSql, prm_strDbConnFrom)
                                Using dt2
                                    ' A dish whose query returns no foods adds nothing.
                                    If dt2.Rows.Count > 0 Then
                                        For j As Integer = 0 To dt2.Rows.Count - 1
                                            Dim blnChk As Boolean = False
                                            '最新に重複がないかチェック
                                            If IsNothing(allShnKey) = False Then
                                                ' Linear duplicate scan against the keys already
                                                ' collected. For example, if one dish yields X and Y
                                                ' and another yields Y and Z, allShnKey ends up as
                                                ' X, Y, Z.
                                                For i2 As Integer = LBound(allShnKey) To UBound(allShnKey)
                                                    If dt2.Rows(j).Item(0) = allShnKey(i2).shnGun AndAlso _
                                                        dt2.Rows(j).Item(1) = allShnKey(i2).shnCode AndAlso _
                                                        dt2.Rows(j).Item(2) = allShnKey(i2).shnEda Then
                                                        'すでに退避している場合
                                                        blnChk = True
                                                        ' Exit For leaves only the i2 scan; the outer food
                                                        ' and dish loops continue.
                                                        Exit For 'iループ抜ける
                                                    End If
                                                Next
                                            End If

                                            If blnChk = False Then
                                                idx += 1
                                                ' Grows the key array by one slot, keeping earlier
                                                ' keys.
                                                ReDim Preserve allShnKey(idx)

                                                allShnKey(idx).shnGun = dt2.Rows(j).Item(0)
                                                allShnKey(idx).shnCode = dt2.Rows(j).Item(1)
                                                allShnKey(idx).shnEda = dt2.Rows(j).Item(2)
                                            End If
                                        Next
                                    End If
                                End Using
                            Next
                            If IsNothing(allShnKey) = False Then
                                ' Uses the key-array form of subMakeDelInsSqlMitouroku; reached
                                ' only when at least one food was found.
                                Call Me.subMakeDelInsSqlMitouroku(prm_strDbConnFrom, strRet, intLastSqlIdx, allShnKey, True)
                            End If
                        ElseIf Me.uscUwagaki.Prp_BtnSelectedIdx = 1 Then
                            ' Mode 1 replaced every source dish, so the food query takes every
                            ' food referenced by any source detail row, without a key filter,
                            ' again adding composite-food constituents.
                            strSql = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH INNER JOIN " & _
                                         "M_料理明細 RD ON RD.食品群=SH.食品群 AND RD.食品コード=SH.食品コード AND RD.食品枝番 = SH.食品枝番 " & _
                                         "UNION ALL " & _
                                         "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 " & _
                                         "FROM M_食品 AS SH  " & _
                                         " INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番  " & _
                                         " FROM M_複合食品 F INNER JOIN M_料理明細 RDF ON " & _
                                         "RDF.食品群=F.食品群 AND RDF.食品コード=F.食品コード AND RDF.食品枝番 = F.食品枝番) " & _
                                         "KS ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番" & _
                                         " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "
                            Call Me.subMakeDelInsSqlMitouroku(prm_strDbConnFrom, strRet, intLastSqlIdx, strSql, True) '(個々は、すでに食品マスタは退避済の分) 
                        End If
                        '-------------------------------------------------------------------------
                        '食品マスタ抽出データを単位、発注単位、目標量、在庫チェック日をゼロクリア
                        '-------------------------------------------------------------------------
                        Call Me.subGetShnMstUpdSql(Me.uscChkUwagakiShnTani.Prp_Checked, Me.uscChkUwagakiShnHac.Prp_Checked, strRet, intLastSqlIdx)
                    Case 1
                        allKeyCnt = 0
                        ' Ticks for the chunks that will not be processed. The bar reserved seven
                        ' per chunk of all dishes, so the shortfall here is truncate((intCnt -
                        ' info.Length)/100) * 7. For 250 dishes with 120 handled: 130/100
                        ' truncates to 1, giving 7 ticks now, and the 120 keys make 2 chunks worth
                        ' 14 ticks later, matching the 21 reserved.
                        intPurodtDts = System.Convert.ToInt32((clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, CDec((intCnt - info.Length) / 100), 0) * 7))
                        For j As Integer = 1 To intPurodtDts
                            Call Me.subPrgrsbarCountUp()
                        Next
                        '登録分
                        Call Me.subMakeDelInsSqlUwagaki(prm_strDbConnFrom, info, strRet, intLastSqlIdx, True)
                        ' Food-master update SQL follows the overwrite SQL in the same array.
                        Call subGetShnMstUpdSql(Me.uscChkUwagakiShnTani.Prp_Checked, Me.uscChkUwagakiShnHac.Prp_Checked, strRet, intLastSqlIdx)

                End Select
            End If

            ' Return value set through the function name. It is Nothing when no statement was
            ' added, and in mode 2 after the last batch was reset.
            fncGetMakeInsSql = strRet

            ' Ends this bar; subOverExec starts its own bar when it executes the returned batch.
            Call Me.subPrgrsBarEnd()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Function

    ''' <summary>
    ''' SQL作成処理(削除後登録)
    ''' </summary>
    ''' <remarks>
    ''' ※引数のprm_strSqlは参照渡しなので注意
    ''' </remarks>
    Private Sub subMakeDelInsSql(ByVal prm_strDbConnFrom As String, ByVal prm_srtGenKeyFrom As srtRyoPKeyInfo, _
                                  ByVal prm_srtGenKeyTo As srtRyoPKeyInfo, _
                                  ByVal prm_strGenPKeyToAry() As String, _
                                  ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)
        ' Delete-then-insert for one dish. Target rows matching ToWhereName are deleted and
        ' re-read from the source rows matching FromWhereName, first for the detail table and then
        ' for the dish table. Last, the dish's image file name is blanked.
        Try
            ' FromWhereName carries its own WHERE because subGetInsSqlPkDiff receives a full
            ' clause, while ToWhereName is placed after the WHERE already in the DELETE template.
            Dim FromWhereName As String = "WHERE " & Me.fncGetBaseWhere(prm_srtGenKeyFrom)
            Dim ToWhereName As String = Me.fncGetBaseWhere(prm_srtGenKeyTo)

            Dim BaseSql As String
            Dim HenkanSql As String = ""
            BaseSql = "DELETE FROM {0} WHERE {1} "

            '料理名明細テーブル削除
            '------------------------------------------------------------------------
            HenkanSql = Me.pro_srtTblAry(Me.fncGetTblAryIdx(clsEnum.e_tblId.m_ryo_mei)).TblName
            ' The index is bumped before ReDim Preserve, so the array always has prm_intSqlIdx + 1
            ' slots. With -1 on entry, the delete lands at element 0 as "DELETE FROM <detail
            ' table> WHERE 調理形態大分類=… ".
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(BaseSql, HenkanSql, ToWhereName)
            'Insert処理
            '------------------------------------------------------------------------------------
            Call Me.subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ryo_mei, _
                                       prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, FromWhereName)

            '料理マスタテーブル削除
            '------------------------------------------------------------------------
            HenkanSql = Me.pro_srtTblAry(Me.fncGetTblAryIdx(clsEnum.e_tblId.m_ryo)).TblName
            ' Same append step for the dish master delete, which follows the detail insert.
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(BaseSql, HenkanSql, ToWhereName)
            'Insert処理
            '------------------------------------------------------------------------------------
            Call Me.subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ryo, _
                                       prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, FromWhereName)

            '料理テーブル更新
            '------------------------------------------------------------------------
            Call Me.subGetRyoUpdSqlSerialDiff(ToWhereName, prm_strSql, prm_intSqlIdx)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' SQL作成処理(追加の場合)
    ''' </summary>
    ''' <remarks>
    ''' ※引数のprm_strSqlは参照渡しなので注意
    ''' </remarks>
    Private Function fncMakeInsOnlySql(ByVal prm_strDbConnFrom As String, ByVal prm_srtRyoKeyFrom As srtRyoPKeyInfo, _
                                  ByVal prm_srtRyoKeyTo As srtRyoPKeyInfo, _
                                  ByVal prm_strRyoPKeyToAry() As String, _
                                  ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer) As Boolean
        ' Stays False when the target already has this dish, telling fncGetMakeInsSql not to
        ' remember the key.
        Dim blnFKakuninCansel As Boolean = False
        Try
            Dim dt As DataTable
            Dim FromWhere As String = "WHERE " & Me.fncGetBaseWhere(prm_srtRyoKeyFrom)
            Dim ToWhere As String = Me.fncGetBaseWhere(prm_srtRyoKeyTo)

            '料理データがすでに存在する場合は登録しない
            dt = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryori, "", ToWhere, "", "", "")

            ' Existence check against the target with the target key, using an empty connection
            ' argument as the other target queries here do. Any returned row means no SQL is
            ' added.
            If dt.Rows.Count = 0 Then
                ' Order here is master insert, image-name blank, then detail insert. The
                ' delete-then-insert path instead handles the details before the master.
                blnFKakuninCansel = True
                '料理マスタ挿入
                Call Me.subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ryo, _
                                          prm_strRyoPKeyToAry, prm_strSql, prm_intSqlIdx, FromWhere)
                '料理テーブル更新
                Call Me.subGetRyoUpdSqlSerialDiff(ToWhere, prm_strSql, prm_intSqlIdx)
                '料理明細 挿入
                Call Me.subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ryo_mei, _
                                          prm_strRyoPKeyToAry, prm_strSql, prm_intSqlIdx, FromWhere)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
        Return blnFKakuninCansel

    End Function

    ''' <summary>
    ''' SQL作成処理
    ''' </summary>
    ''' <remarks>
    ''' ※引数のprm_strSqlは参照渡しなので注意
    ''' </remarks>
    Private Sub subMakeDelInsSqlUwagaki(ByVal prm_strDbConnFrom As String, ByVal prm_srtRyoKeyFrom() As srtRyoPKeyInfo, _
                                            ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer, ByVal prm_blnProgresBar As Boolean, Optional ByVal prm_intRyoNo As Integer = -1)

        Dim strRyoJoken As String
        Dim strSJokShnGun As String


        ' Copies food master data for a set of dishes, in chunks of pri_conRyoMatome dishes. For
        ' each chunk it finds the source foods used in the details. It then takes M_食品, M_複合食品 and
        ' the component table in turn, handing a key-select SQL to subGetDelSqlSelKey and a join
        ' filter to fncGetInsSqlAnyTbl. Finally it records the food keys in the work table. With
        ' prm_blnProgresBar set, each chunk gives exactly seven ticks, the figure fncGetMakeInsSql
        ' reserves.
        Try
            Dim strWhereBase As String = ""
            ' Key condition without an alias, because it runs against M_料理明細 under the alias RI
            ' without prefixes.
            strWhereBase = "調理形態大分類={0} AND 調理形態小分類={1} AND 食種区分={2}  AND 代替番号={3} AND 料理番号={4} "

            'Fromの食品リスト接続条件設定
            '-----------------------------------------------------------------------
            Dim intCnt As Integer = 0
            Dim strJokenAry As New ArrayList
            strRyoJoken = ""
            ' Builds one parenthesised condition per dish, joined with OR, for example "(調理形態大分類=1
            ' AND … 料理番号=15 )".
            For i As Integer = LBound(prm_srtRyoKeyFrom) To UBound(prm_srtRyoKeyFrom)
                'Fromの食品リスト接続条件設定
                If strRyoJoken <> "" Then
                    strRyoJoken &= " OR "
                End If
                strRyoJoken &= "("
                strRyoJoken &= String.Format(strWhereBase, prm_srtRyoKeyFrom(i).ChoKtDai, _
                                                           prm_srtRyoKeyFrom(i).ChoKtSho, _
                                                           prm_srtRyoKeyFrom(i).ShokushuKbn, _
                                                           prm_srtRyoKeyFrom(i).DaikgaeNo, _
                                                           prm_srtRyoKeyFrom(i).RyoNo)

                strRyoJoken &= ")" & Environment.NewLine
                intCnt += 1
                ' Every pri_conRyoMatome dishes the text is closed off as a chunk, so 250 keys
                ' give chunks of 100, 100 and 50 conditions.
                If intCnt >= pri_conRyoMatome Then
                    strJokenAry.Add(strRyoJoken)
                    strRyoJoken = ""
                    intCnt = 0
                End If

            Next
            ' Keeps the final partial chunk.
            If strRyoJoken <> "" Then
                strJokenAry.Add(strRyoJoken)
            End If

            '料理の材料抽出
            For Each strSJokShnGun In strJokenAry

                Dim intIdx As Integer = 0
                Dim strResultSql As String = ""
                Dim ToShnJoken As String
                Dim strSel As String


                Dim strBaseSql As String = "DELETE FROM {0} {1} "
                Dim strJoin As String
                Dim strToShnFrom As String
                Dim strJokenFrom As String

                strJoin = ""
                ' Join template: {0} is the outer table name or alias and {1} a food condition; it
                ' is later used for M_複合食品 with alias A.
                strJoin = "INNER JOIN (SELECT 食品群, 食品コード, 食品枝番 FROM M_食品 " & _
                                           "           WHERE ({1}) ) SM " & _
                                          "ON SM.食品群={0}.食品群 AND SM.食品コード={0}.食品コード AND SM.食品枝番={0}.食品枝番 "

                ' Same filter as strJoin, but with the outer table named in {0}; used for the M_食品
                ' and M_複合食品 inserts.
                strToShnFrom = "" & _
                                "INNER JOIN (" & _
                                "    SELECT 食品群, 食品コード, 食品枝番 " & _
                                "    FROM M_食品 " & _
                                "    WHERE ({1}) " & _
                                ") SM " & _
                                "ON  {0}.食品群 = SM.食品群  " & _
                                "AND {0}.食品コード = SM.食品コード " & _
                                "AND {0}.食品枝番 = SM.食品枝番 "

                '構成食品を抽出(マスタ退避用、複合食品用)
                '--料理明細から一旦抽出(複合食品の構成食品群、食品コード、食品枝番を抽出)
                strResultSql = Me.pro_srtTblAry(Me.fncGetTblAryIdx(clsEnum.e_tblId.m_shn)).TblName
                strSel = ""
                ' Distinct food keys used by the chunk's dishes in the source detail table.
                strSel = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 " & _
                            "FROM M_料理明細 RI " & _
                            "WHERE ({0}) "

                strSel = String.Format(strSel, strSJokShnGun)
                Dim al As New ArrayList
                Dim dtGetInf As DataTable = Me.pro_clsDb.fncGetQueryData(strSel, prm_strDbConnFrom)
                Using dtGetInf
                    For i As Integer = 0 To dtGetInf.Rows.Count - 1
                        ' One condition per food. Group and code are parsed as Int32 and embedded
                        ' as numbers, and the branch is quoted as text with single quotes doubled.
                        ' For example, group 1, code 100, branch A gives "(SM.食品群=1 AND
                        ' SM.食品コード=100 AND SM.食品枝番='A')". A non-numeric group or code throws and
                        ' is rewrapped as a ThrowException.
                        ToShnJoken = String.Format("(SM.食品群={0} AND SM.食品コード={1} AND SM.食品枝番='{2}')", Int32.Parse(dtGetInf.Rows(i)("食品群")), Int32.Parse(dtGetInf.Rows(i)("食品コード")), Convert.ToString(dtGetInf.Rows(i)("食品枝番")).Replace("'", "''"))
                        al.Add(ToShnJoken)
                    Next
                End Using
                ' All food conditions of the chunk are OR-ed inside one pair of parentheses.
                strJokenFrom = "(" & String.Join(" OR ", al.ToArray) & ")"

                'From接続条件が決定できたので、食品群、食品コード、食品枝番を抽出(食品マスタから個の明細を抽出)
                strSel = ""
                ' Keys of the chunk's foods from M_食品 plus the constituent keys of those that are
                ' composite foods, so constituents are covered in the same pass.
                strSel = "SELECT 食品群, 食品コード, 食品枝番 FROM M_食品 SM WHERE {0} " & _
                         "UNION ALL " & _
                        "SELECT DISTINCT 構成食品群,構成食品コード,構成食品枝番 FROM M_複合食品 F WHERE {1}"

                ' The same food condition is re-aliased from SM. to F. for the M_複合食品 half.
                strSel = String.Format(strSel, strJokenFrom, strJokenFrom.Replace("SM.", "F."))

                '料理に含まれる食品群、食品コード、食品枝番を取得（構成食品含む）、それを退避用と複合食品用で使用
                Call Me.subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn, strSel, prm_strSql, prm_intSqlIdx)
                ' Tick 1 of 7 for this chunk.
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If
                '皆同じDelete
                'Delete M_食品


                Dim strFromJoin As String = String.Format(strToShnFrom, "M_食品", strJokenFrom.Replace("SM.", ""))
                Dim strFromFukugoJoin As String = String.Format(strToShnFrom, "M_複合食品", strJokenFrom.Replace("SM.", ""))
                ' fncGetShnFukuJoinSql combines the two joins. The result is the filter for the
                ' M_食品 insert and later the text recorded in the work table.
                Dim strFukuInsFieldStr As String = Me.fncGetShnFukuJoinSql(strFromJoin, strFromFukugoJoin)
                Call Me.fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn, prm_strSql, _
                                           prm_intSqlIdx, strFukuInsFieldStr, False, "")
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If

                strResultSql = Me.pro_srtTblAry(Me.fncGetTblAryIdx(clsEnum.e_tblId.m_shn_fukugo)).TblName
                ' Composite-food rows are selected by the chunk's own food keys only, unlike the
                ' M_食品 step, which also took the constituents.
                strSel = String.Format("SELECT 食品群, 食品コード, 食品枝番 FROM M_食品 SM WHERE ({0}) ", strJokenFrom)
                Call Me.subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_fukugo, strSel, prm_strSql, prm_intSqlIdx)
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If
                'Delete M_複合食品
                strFromJoin = String.Format(strJoin, "A", strJokenFrom.Replace("SM.", ""))
                ' The join text names the outer table A.
                Call Me.fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_fukugo, prm_strSql, _
                                      prm_intSqlIdx, strFromJoin, False, "")
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If

                strResultSql = Me.pro_srtTblAry(Me.fncGetTblAryIdx(clsEnum.e_tblId.m_shn_sei)).TblName

                '関連する成分データも取得
                Dim strSelSei As String
                strSelSei = ""
                ' Component keys come from the chunk's foods and from the foods that are
                ' constituents of its composite foods; the outer DISTINCT removes repeats.
                strSelSei = "SELECT DISTINCT 食品成分群, 食品成分コード, 食品成分枝番 " & _
                                    "FROM (  " & _
                                    "     SELECT  食品成分群, 食品成分コード, 食品成分枝番 FROM M_食品 SM WHERE ({0}) " & _
                                    "     UNION ALL " & _
                                    "     SELECT SH.食品成分群, SH.食品成分コード, SH.食品成分枝番 FROM M_複合食品 F " & _
                                    "     INNER JOIN M_食品 SH ON SH.食品群 = F.構成食品群 AND SH.食品コード = F.構成食品コード AND SH.食品枝番 = F.構成食品枝番 " & _
                                    "     WHERE ({1})" & _
                                    "     ) W "

                strSelSei = String.Format(strSelSei, strJokenFrom, strJokenFrom.Replace("SM.", "F."))
                Call Me.subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_sei, strSelSei, prm_strSql, prm_intSqlIdx)
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If

                strFromJoin = ""
                ' The component insert reuses that query as a derived table, joined to the outer
                ' table A on the three component key columns.
                strFromJoin = "INNER JOIN (" & strSelSei & "  ) SH " & _
                                    "ON A.食品成分群 = SH.食品成分群 AND A.食品成分コード = SH.食品成分コード AND A.食品成分枝番 = SH.食品成分枝番 "
                strJoin = strFromJoin
                Call Me.fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, prm_strSql, _
                                      prm_intSqlIdx, strJoin, False, "")
                If prm_blnProgresBar = True Then
                    Call Me.subPrgrsbarCountUp()
                End If

                '食品キー退避
                '---------------------------------------------------------------------------------------
                strSJokShnGun = strFukuInsFieldStr
                Call subInsShnWkTblKeyInf(prm_strDbConnFrom, strSJokShnGun)
                If prm_blnProgresBar = True Then
                    ' Tick 7 of 7, closing the chunk.
                    Call Me.subPrgrsbarCountUp()
                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Where作成処理
    ''' </summary>
    ''' <returns>string</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function fncGetBaseWhere(ByVal prm_srtRyoKey As srtRyoPKeyInfo, Optional ByVal prm_strAsTblNm As String = "") As String
        Dim RyoJoken As String = ""
        ' {0} is the alias prefix including its dot; the default empty prefix gives bare column
        ' names. For example, key (1,2,3,0,15) with "RM." gives "RM.調理形態大分類=1 AND RM.調理形態小分類=2 AND
        ' RM.食種区分=3 AND RM.代替番号=0 AND RM.料理番号=15 ", trailing space included.
        RyoJoken = "{0}調理形態大分類={1} AND {0}調理形態小分類={2} AND {0}食種区分={3} AND {0}代替番号={4} AND {0}料理番号={5} "
        RyoJoken = String.Format(RyoJoken, prm_strAsTblNm, _
                                 prm_srtRyoKey.ChoKtDai, _
                                 prm_srtRyoKey.ChoKtSho, _
                                 prm_srtRyoKey.ShokushuKbn, _
                                 prm_srtRyoKey.DaikgaeNo, _
                                 prm_srtRyoKey.RyoNo)
        fncGetBaseWhere = RyoJoken
    End Function

    ''' <summary>
    ''' レシピ情報を表示用メモリに設定
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub subSetRyoriMem(ByVal prm_dt As DataTable)

        Try
            ' Header fields come from the first row and detail fields from each row in order. The
            ' table must have at least one row, otherwise Rows(0) throws and the error is
            ' rewrapped. Values are assigned from Object, so each column must convert to its
            ' field's type.
            Me.pro_srtPrmkey.ryori.t_dai = prm_dt.Rows(0).Item("調理形態大分類")
            Me.pro_srtPrmkey.ryori.t_sho = prm_dt.Rows(0).Item("調理形態小分類")
            Me.pro_srtPrmkey.ryori.shokusyu_kbn = prm_dt.Rows(0).Item("食種区分")
            Me.pro_srtPrmkey.ryori.daigae_no = prm_dt.Rows(0).Item("代替番号")
            Me.pro_srtPrmkey.ryori.ryo_no = prm_dt.Rows(0).Item("料理番号")
            Me.pro_srtPrmkey.ryori.zai_kbn = prm_dt.Rows(0).Item("材料区分")
            Me.pro_srtPrmkey.ryori.ryo_kbn = prm_dt.Rows(0).Item("料理区分")
            Me.pro_srtPrmkey.ryori.ryo_kbn = prm_dt.Rows(0).Item("料理区分")
            Me.pro_srtPrmkey.ryori.name = prm_dt.Rows(0).Item("料理名")
            Me.pro_srtPrmkey.ryori.mei_cnt = prm_dt.Rows(0).Item("明細数")
            Me.pro_srtPrmkey.ryori.kana = prm_dt.Rows(0).Item("料理名かな")
            Me.pro_srtPrmkey.ryori.memo = prm_dt.Rows(0).Item("メモ")
            Me.pro_srtPrmkey.ryori.tyori_siji = prm_dt.Rows(0).Item("調理指示")
            ' shn gets one element per row.
            ReDim Me.pro_srtPrmkey.ryori.shn(prm_dt.Rows.Count - 1)

            For i As Integer = 0 To prm_dt.Rows.Count - 1
                With Me.pro_srtPrmkey.ryori.shn(i)
                    ' Each element's hitori array has two slots, filled from the columns ending in
                    ' 1 and 2.
                    ReDim .hitori(1)
                    .mei_no = prm_dt.Rows(i).Item("明細番号")
                    .koduke_no = prm_dt.Rows(i).Item("個付番号")
                    .koduke_flg = prm_dt.Rows(i).Item("個付フラグ")
                    .koduke_naiyo = prm_dt.Rows(i).Item("個付内容量")

                    .shnGun = prm_dt.Rows(i).Item("食品群")
                    .shnCode = prm_dt.Rows(i).Item("食品コード")
                    .shnEda = prm_dt.Rows(i).Item("食品枝番")
                    .h_tani = prm_dt.Rows(i).Item("一人分量単位")
                    .u_tani = prm_dt.Rows(i).Item("使用量単位")
                    .hitori(0).h_bun = prm_dt.Rows(i).Item("一人分量1")
                    .hitori(0).h_g = prm_dt.Rows(i).Item("一人分量ｇ1")
                    .hitori(1).h_bun = prm_dt.Rows(i).Item("一人分量2")
                    .hitori(1).h_g = prm_dt.Rows(i).Item("一人分量ｇ2")
                    .tanka = prm_dt.Rows(i).Item("単価")
                    .netu = prm_dt.Rows(i).Item("熱損耗フラグ")
                    .cut_cd = prm_dt.Rows(i).Item("切り方コード")

                End With

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 料理テーブル更新SQL作成処理
    ''' </summary>
    ''' <remarks>
    ''' ※引数のprm_strSqlは参照渡しなので注意
    ''' </remarks>
    Private Sub subGetRyoUpdSqlSerialDiff(ByVal prm_strWhere As String, _
                                          ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)
        Try
            Dim HenkanSql As String = ""

            '料理テーブル更新
            '------------------------------------------------------------------------
            'データ更新
            HenkanSql = "UPDATE M_料理 SET イメージファイル名 = ''" & Environment.NewLine
            HenkanSql &= "WHERE {0}"

            ' Same grow-then-store step as the other builders, so the caller's index ends on this
            ' statement.
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(HenkanSql, prm_strWhere)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 発注単位ガイド表示判定処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub subVisibleHacTaniLbl()
        Try
            Dim blnVisible As Boolean = False
            ' blnVisible becomes True only when both the unit and the order-unit override boxes
            ' are checked.
            If Me.uscChkUwagakiShnTani.Prp_Checked = True And Me.uscChkUwagakiShnHac.Prp_Checked = True Then
                blnVisible = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
#End Region


End Class
