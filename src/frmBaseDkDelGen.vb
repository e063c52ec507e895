''' <summary>
''' Deletes the stored menu records for one month and one branch number picked on the form, with
''' either a prompt for each record or a single prompt for all of them. subOvrInitBefore sets up the
''' button, the branch combo and the date control. The date-dialog events pass keys to and from the
''' calendar dialog through prmkey. On execute, subOverExecMain runs subOverExecBeforeChk and then
''' subOverExec, which reads the matching rows and issues four DELETE statements per menu number.
''' pro_srtPrmkey is shared state: it carries each row's key to the confirmation screen and that
''' screen's result back, and it is cleared once execution ends.
''' </summary>
Public Class frmBaseDkDelGen

    '------------------------------------------------------------------------------------
    ' プロパティ定義
    '------------------------------------------------------------------------------------
    Dim pri_strGmnNm As String = "献立原案削除"

    '------------------------------------------------------------------------------------
    ' 定数定義
    '------------------------------------------------------------------------------------
    Protected Const pro_conProgBarMsg = "データを削除中です"

    '------------------------------------------------------------------------------------
    ' メソッド定義
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' コンストラクト
    '''     デフォルトコンストラクタを隠蔽して、コンストラクタを明示的に定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.pro_strGmnNm = pri_strGmnNm

    End Sub

    ''' <summary>
    ''' 「献立年月」Dialogボタンクリック時のイベント処理
    ''' </summary>
    ''' <param name="fromTo">[IN] 開始日付ボタン(カレンダーボタン)押下時 = 1
    '''                          終了日付ボタン(カレンダーボタン)押下時 = 2</param>
    ''' <param name="prmkey">[IN/OUT]パラメタークラスデータ</param>
    ''' <remarks></remarks>
    Private Sub uscDate_evtBtnClick(ByVal fromTo As ComCalLib.clsEnum.e_from_to, ByRef prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscDate.evtBtnClick

        ' Errors are shown to the user here instead of being rethrown, because nothing above this
        ' handler would catch them.
        Try

            ' Fills the dialog's key before it opens, from a fixed "0", the current From date as
            ' yyyyMMdd and the currently selected branch number, so the dialog starts from what
            ' the form shows.
            prmkey.subSetKey("0", Nothing, uscDate.Prp_FromDate.ToString("yyyyMMdd"), Nothing, , uscEdaCmb.Prp_SelectedValue)

        Catch ex As clsShard.ThrowException
            ' The exception already carries its class, method and remark, so they are shown as
            ' they are.
            ex.subErrMsgDisp(ex.strClassName,
                 ex.strMethodName,
                 pro_strGmnNm,
                 ex.Message,
                 MessageBoxIcon.Error,
                 ex.strBiko)
        Catch ex As Exception
            ' Any other exception is wrapped so it can use the same display routine, with this
            ' handler as its origin.
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                           System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                           System.Reflection.MethodBase.GetCurrentMethod().Name,
                                           "")
            ' "なし" is passed as the remark because a wrapped exception has no remark of its own.
            clsTHex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                System.Reflection.MethodBase.GetCurrentMethod().Name,
                pro_strGmnNm,
                ex.Message,
                MessageBoxIcon.Error,
                "なし")

        Finally
            '---------------------------------------------
            ' アイコンを元に戻す
            '---------------------------------------------
            Me.Cursor = Cursors.Default

        End Try


    End Sub

    ''' <summary>
    ''' 「献立年月」Dialog選択後イベント処理
    ''' </summary>
    ''' <param name="fromTo">[IN] 開始日付ボタン(カレンダーボタン)押下時 = 1
    '''                          終了日付ボタン(カレンダーボタン)押下時 = 2</param>
    ''' <param name="prmkey">[IN/OUT]パラメタークラスデータ</param>
    ''' <remarks>献立年月を、開始日付終了日付にセット
    '''          献立枝番を、ComboBoxにセット</remarks>
    Private Sub uscDate_evtSelected(ByVal fromTo As ComCalLib.clsEnum.e_from_to, ByVal prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscDate.evtSelected

        ' Errors are displayed here for the same reason as in the button-click handler.
        Try

            ' Appending "01" turns the chosen year-month into the first day of that month, so
            ' 202404 becomes 20240401 before it is formatted and put in the From date.
            Dim strYmd As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1) & "01", True)
            uscDate.Prp_FromDate = strYmd
            ' Slot 4 of the dialog's selection holds the branch number, and it becomes the combo
            ' selection that subOverExec later uses as 献立枝番.
            uscEdaCmb.Prp_SelectedValue = prmkey.select_inf(4)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                 ex.strMethodName,
                 pro_strGmnNm,
                 ex.Message,
                 MessageBoxIcon.Error,
                 ex.strBiko)
        Catch ex As Exception
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                           System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                           System.Reflection.MethodBase.GetCurrentMethod().Name,
                                           "")
            clsTHex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                System.Reflection.MethodBase.GetCurrentMethod().Name,
                pro_strGmnNm,
                ex.Message,
                MessageBoxIcon.Error,
                "なし")

        Finally
            '---------------------------------------------
            ' アイコンを元に戻す
            '---------------------------------------------
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' 画面初期処理
    '''     各項目の初期表示
    '''     DB控えデータ作成
    ''' </summary>
    ''' <remarks>各画面個別処理が存在しないため、Overrides</remarks>
    Protected Overrides Sub subOvrInitBefore()

        ' Initialisation errors are not displayed here; they are passed up to the caller with this
        ' method added to their path.
        Try
            ' The base setup runs first, so that pro_srtPrmkey and pro_clsCom exist before the
            ' controls below use them.
            MyBase.subOvrInitBefore()

            'ボタン作成
            pro_clsCom.subSetIconBtn(btnExec, My.Resources.del, 3)

            '枝番コンボボックス作成
            uscEdaCmb.subSetInit(pro_srtPrmkey, "", "", "", "")

            '献立年月日付作成
            uscDate.subSetInit(pro_srtPrmkey, Date.Now.ToString("yyyyMMdd"))

        Catch ex As clsShard.ThrowException
            ' Adds this class and method to the exception's call path, then rethrows it unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw

        Catch ex As Exception
            ' Errors that are not ThrowException are wrapped, so the caller always receives one
            ' exception type with its origin recorded.
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                       "")
            Throw clsTHex
        End Try

    End Sub

    ''' <summary>
    ''' 実行ボタンクリック時のメイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOverExecMain()

        ' Entry point for the execute button: the check runs first, and only a passing check leads
        ' to the delete routine.
        Try

            'マウスカーソルをビジー状態に
            '       ※呼び出し元の「実行ボタン」を押下した時にビジー化
            '       （クリックした直後にプログレスバーが表示されるように）

            '"非"ビジー状態にしておかないと、AVとして鳴り止まないため、
            '入力チェックブレイク時などにMe.Cursor = Cursors.Defaultを実行しておく事!!

            '実行前チェック
            If (Me.subOverExecBeforeChk() = False) Then
                ' Leaving the Try skips the delete, but the Finally still runs and clears the
                ' parameter key.
                Exit Try
            End If

            '処理実行
            Call subOverExec()

        Catch ex As clsShard.ThrowException
            ' The call path grows at each level, so the message finally shown lists every method
            ' the error passed through.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw

        Catch ex As Exception
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                       "")
            Throw clsTHex

        Finally
            ' subOverExec leaves the last row's key in pro_srtPrmkey, so it is reset here on every
            ' exit, whether the run succeeded, failed or was stopped by the check.
            pro_srtPrmkey.subSetPrmKey(Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' 実行ボタンクリック時のメッセージ実行前チェック処理
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Protected Overridable Function subOverExecBeforeChk() As Boolean

        ' Derived forms can override this to block execution by returning False; this version adds
        ' no condition.
        Try


            ' Always passes.
            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw

        Catch ex As Exception
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                       "")
            Throw clsTHex
        End Try

    End Function


    ''' <summary>
    ''' 実行ボタンクリック時のメッセージ実行処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOverExec()

        ' Reads the menus that match the form's filter, then deletes them one menu number at a
        ' time, with per-row confirmation or one bulk confirmation depending on the radio choice.
        Try

            ' Receives the confirmation screen's result, which comes back through
            ' pro_srtPrmkey.prm_ary_key(0).
            Dim k_kakunin As clsEnum.e_dk_kakunin

            Dim ArySql() As String = Nothing '発行するSQL
            ' Starts at -1 so that the first increment gives index 0; after the four statements
            ' idx is 3 and the array holds 4 entries.
            Dim idx As Integer = -1              '発行するSQLの数(0件 = 0)
            Dim strKonKey As String = ""
            Dim strSel As String
            Dim dt As DataTable

            ' A filter template in which 献立原案番号 is fixed at 0 and only 献立年月 is quoted. With
            ' 2024-04, time 1, meal type 2 and branch 3, it becomes "献立原案番号 = 0 AND 献立年月 =
            ' '202404' AND 時間区分 = 1 AND 食種区分 = 2 AND 献立枝番 = 3 ".
            strSel = "献立原案番号 = {0} "
            strSel &= "AND 献立年月 = '{1}' "
            strSel &= "AND 時間区分 = {2} "
            strSel &= "AND 食種区分 = {3} "
            strSel &= "AND 献立枝番 = {4} "

            ' ---------------------
            ' 献立基本テーブル読み込み
            ' ---------------------
            strSel = String.Format(strSel,
                                   0,
                                   uscDate.Prp_FromDate.ToString("yyyyMM"),
                                   pro_srtPrmkey.time_div,
                                   pro_srtPrmkey.shokusyu_kbn,
                                   uscEdaCmb.Prp_SelectedValue)
            ' Reads every record that matches the filter; each row supplies the 献立番号 that singles
            ' out one menu for deletion.
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_gen1,
                                         "", _
                                         strSel, _
                                         "")

            '型式が違う場合を考慮
            Try
                ' With no matching rows the user is told there is no data and the method returns;
                ' both Finally blocks still dispose the table and re-enable the controls.
                If dt.Rows.Count = 0 Then
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, _
                                                 pro_strGmnNm, _
                                                 "", _
                                                 MessageBoxButtons.YesNo, _
                                                 MessageBoxIcon.Error, _
                                                 MessageBoxDefaultButton.Button1)
                    ' The outer Finally also calls subPrgrsBarEnd here, even though the progress
                    ' bar was never started.
                    Exit Sub
                End If

                ' Index 1 means bulk deletion, so the user confirms the full row count once, for
                ' example "削除対象件数は5件です" for five rows.
                If uscRdoDel.Prp_rdoSelectedIdx = 1 Then
                    '「一括削除」が指定された場合
                    If clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, String.Format("削除対象件数は{0}件です。よろしいですか？", dt.Rows.Count), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                        ' Answering No stops before any row is deleted.
                        Exit Sub
                    End If
                End If

                'メッセージボックスが消えてからビジー状態にする
                Me.Cursor = Cursors.WaitCursor
                ' ---------------
                ' プログレスバー
                ' ---------------
                '進捗状況更新(初期)
                Call subPrgrsBarStart(pro_conProgBarMsg,
                                      dt.Rows.Count,
                                      0)
                ' Controls stay disabled for the whole loop and are re-enabled only by the outer
                ' Finally, on every exit path.
                Call subCtrlAllDisabled()

                Dim booContinue As Boolean = True
                Dim i As Integer
                For i = 0 To dt.Rows.Count - 1

                    ' strSel ends with a space, so appending the menu number yields a key that
                    ' matches exactly one menu, for example "... AND 献立枝番 = 3 AND 献立番号 = 12 ".
                    strKonKey = strSel & String.Format("AND 献立番号 = {0} ", dt.Rows(i).Item("献立番号"))

                    '次画面パラメータセット
                    pro_srtPrmkey.subSetPrmKey(strKonKey)

                    '初期化
                    booContinue = True

                    ' Index 0 means confirm each row: the confirmation screen opens with the
                    ' current row's key and writes its answer back into pro_srtPrmkey.
                    If uscRdoDel.Prp_rdoSelectedIdx = 0 Then
                        '「個々に確認する」が指定された場合のみ
                        '// 原案献立確認画面　表示 // 
                        Call pro_clsCom.subShowNextForm(Me,
                                                            "frmDkKakunin",
                                                            pro_srtPrmkey,
                                                            False,
                                                            True,
                                                            True,
                                                            True)

                        '戻り引数が「削除」の場合、引き続き処理実行
                        k_kakunin = CType(pro_srtPrmkey.prm_ary_key(0), Integer)

                        ' delete_on continues with the deletion. delete_notexec skips this row
                        ' only, so neither the deletion nor the progress count-up happens for it.
                        ' cancel leaves the method, and rows already deleted in earlier passes
                        ' stay deleted. Any other value leaves booContinue True, so the row is
                        ' deleted.
                        Select Case (k_kakunin)

                            '説明：
                            '   「除　外」ボタン押下、
                            '       または、原案献立一覧（メインメニュー）の「ｷｬﾝｾﾙ」ボタンを押下した場合、実行しない

                            Case clsEnum.e_dk_kakunin.delete_on
                                '// 処理続行 // 

                                'マウスカーソルをビジー状態に
                                '       ※呼び出し元の「削除」ボタンを押下した時にビジー化
                                '       （クリックした直後にプログレスバーが表示されるように）
                                Me.Cursor = Cursors.WaitCursor

                            Case clsEnum.e_dk_kakunin.delete_notexec
                                '// 除外ボタン押下 // 
                                'この献立は上書きしない

                                'この献立に対するトランザクションはなし
                                '処理自体中止（第一主材料ヘ）

                                booContinue = False

                            Case clsEnum.e_dk_kakunin.cancel
                                'CANCELボタン押下

                                Exit Sub

                        End Select

                    End If

                    ' Resetting the array for each row ensures that only this menu's four
                    ' statements are sent to the database.
                    idx = -1
                    ArySql = Nothing

                    ' In bulk mode booContinue is never cleared, so every row read is deleted.
                    If booContinue = True Then
                        'トランザクションに基づく、テーブル構造ー件ずつに対する処理
                        '（献立NOをキーとして抽出するため ※ソート順は献立NOの昇順でなければ思い通りにいかない）

                        ' ==============================
                        ' DELETE T_献立基本
                        ' ==============================
                        idx = idx + 1
                        ReDim Preserve ArySql(idx)
                        ' Each of the four statements reuses the same per-menu key, so all four
                        ' tables lose exactly the rows of this menu number.
                        ArySql(idx) = "DELETE FROM T_献立基本     WHERE " & strKonKey

                        ' ==============================
                        ' DELETE T_献立基本料理
                        ' ==============================
                        idx = idx + 1
                        ReDim Preserve ArySql(idx)
                        ArySql(idx) = "DELETE FROM T_献立基本料理 WHERE " & strKonKey

                        ' ==============================
                        ' DELETE T_献立基本食品
                        ' ==============================
                        idx = idx + 1
                        ReDim Preserve ArySql(idx)
                        ArySql(idx) = "DELETE FROM T_献立基本食品 WHERE " & strKonKey

                        ' ==============================
                        ' DELETE T_献立基本メモ
                        ' ==============================
                        idx = idx + 1
                        ReDim Preserve ArySql(idx)
                        ArySql(idx) = "DELETE FROM T_献立基本メモ WHERE " & strKonKey

                        ' The four statements are executed per menu, so a failure partway through
                        ' the loop leaves the earlier menus deleted.
                        pro_clsDb.fncDbExec(ArySql)

                        ' ---------------
                        ' プログレスバー
                        ' ---------------
                        Call subPrgrsbarCountUp()

                    End If

                Next

            Finally
                '後始末
                If Not (Nothing Is dt) Then
                    ' Runs on normal completion, on Exit Sub and on exceptions, so the table read
                    ' at the start is always released.
                    dt.Dispose()
                End If

            End Try

            'プログレスバー終了
            Call subPrgrsBarEnd()

            '終了メッセージ表示
            Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_finish,
                                         pro_strGmnNm,
                                         "",
                                         MessageBoxButtons.YesNo,
                                         MessageBoxIcon.Error,
                                         MessageBoxDefaultButton.Button1)

        Catch ex As clsShard.ThrowException
            ' Errors from the delete loop get this method added to their path and then propagate;
            ' the outer Finally still restores the form.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw

        Catch ex As Exception
            ' Wraps other exceptions with this method as their origin, matching the other methods.
            Dim clsTHex As New clsShard.ThrowException(ex.Message, ex,
                                                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                       "")
            Throw clsTHex

        Finally
            '後始末
            'プログレスバー終了
            Call subPrgrsBarEnd()

            'ボタン、テキストボックス使用可能に
            Call subCtrlAllEnabled()

            'マウスカーソルをビジー状態に
            Me.Cursor = Cursors.Default

        End Try

    End Sub

End Class
