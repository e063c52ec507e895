' Lets the user copy a saved menu draft (献立原案) from a chosen source file into the current
' database, under a destination year-month and branch number (献立枝番). subOverOpenFileDialog loads
' the source and fills pro_strSaveJokenAry: index 0 is the branch, 1 the comment and 2 the
' year-month. It then fills the source controls and defaults the destination to the source.
' subOverExec backs up the database file, builds one SQL batch in fncGetMakeInsSql and runs it,
' then runs unit-adjustment SQL. The file must be opened before execution, because the key
' building parses pro_strSaveJokenAry(0) and reads both date controls. The radio choices
' uscUwagakiGen and uscUwagakiShn pick between add-missing-only and overwrite, for menus and for
' the food master.
Partial Public Class frmBaseDkReclGen
    Inherits frmBaseDkReclOrg

#Region "クラス定数定義"

    ''' <summary>
    ''' Screen title. The constructor copies it into pro_strGmnNm, and every error dialog on this
    ''' form shows it as its caption.
    ''' </summary>
    Private pri_strGmnNm As String = "献立原案再利用"

#End Region

#Region "Instance 作成"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Both assignments come right after InitializeComponent and before any base initialisation
        ' reads them. They tell the shared base form which screen this is and that it runs in the
        ' draft (gen) save kind.
        Me.pro_strGmnNm = Me.pri_strGmnNm
        Me.pro_JikkouKind = clsEnum.e_save_kind.gen
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#End Region

#Region "開発者による作成プロシージャ"

#Region "再利用先チェック　イベント"
    ''' <summary>
    ''' 再利用先チェック　イベント
    ''' </summary>
    ''' <param name="blnChecked"></param>
    ''' <remarks></remarks>
    Private Sub uscReclChk_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscReclChk.evtCheckedChanged

        ' Redrawing is suspended for the whole handler and resumed in Finally, so the batch of
        ' control changes is painted once. Errors end here and are shown, because an event handler
        ' has no caller to rethrow to.
        Try

            '再描画
            Me.pro_clsCom.subRedraw(Me, True)

            ' A checked box only opens the destination group for editing. An unchecked box also
            ' throws away any destination edits and restores the defaults that
            ' subOverOpenFileDialog set.
            If blnChecked Then
                grpRecl.Enabled = True
            Else
                grpRecl.Enabled = False
                ' The destination month falls back to the source month, the same default the file
                ' dialog sets.
                uscDateSaki.Prp_FromDate = uscDateMoto.Prp_FromDate
                ' pro_strSaveJokenAry is Nothing until a file has been opened, so before that only
                ' the group is disabled.
                If Not IsNothing(Me.pro_strSaveJokenAry) Then
                    ' Integer.Parse throws if the stored branch is not numeric. That error is
                    ' caught below and shown as a message.
                    Dim intEda As Integer = Integer.Parse(Me.pro_strSaveJokenAry(0))
                    Dim strWhere As String = " 献立枝番 = {0}"
                    strWhere = String.Format(strWhere, intEda)
                    ' Looks the source branch up in the destination's n_eda data. When found, its
                    ' KEY1 is selected; otherwise the first entry is selected, which is the same
                    ' rule subOverOpenFileDialog applies.
                    Using dttbl As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_eda, , strWhere)
                        If dttbl.Rows.Count > 0 Then
                            uscEdaSaki.Prp_SelectedValue = dttbl.Rows(0).Item("KEY1")
                        Else
                            uscEdaSaki.Prp_SelectedIndex = 0
                        End If
                    End Using

                End If
            End If
        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            ' The ThrowException has already collected its class, method and remark, so it is
            ' displayed as it is, with this screen's name.
            evc.subErrMsgDisp(evc.strClassName, evc.strMethodName, Me.pro_strGmnNm, evc.Message, MessageBoxIcon.Error, evc.strBiko)

        Catch ex As Exception
            ' Any other exception is wrapped with this handler's class and method names so that it
            ' can be shown in the same dialog format.
            Dim exShd As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            exShd.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm _
                         , ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            '再描画
            Me.pro_clsCom.subRedraw(Me, False)
            ' The cursor is reset here as well, so that a wait cursor set by code reached from
            ' this handler does not outlive it.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#Region "再利用先　年月　イベント"
    ''' <summary>
    ''' 再利用先　年月　イベント
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscDateSaki_EvtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDateSaki.evtBtnClick

        '念のため選択する前に検索項目を格納しておく
        pro_srtPrmkey.kon_day = uscDateSaki.Prp_FromDate.ToString("yyyyMM01")
        ' The destination month is normalised to the first of the month as yyyyMM01. It is stored
        ' with the selected branch in the shared pro_srtPrmkey before the picker opens.
        pro_srtPrmkey.eda = uscEdaSaki.Prp_SelectedValue
        ' prmkey is ByRef, so the picker control receives the shared key filled just above.
        prmkey = pro_srtPrmkey

    End Sub
    ''' <summary>
    ''' 再利用先　年月　イベント
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscDateSaki_EvtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDateSaki.evtSelected

        ' The picker result carries the branch in select_inf(4) and the date in select_inf(1). The
        ' branch is applied first, then the date is converted to slash form before being assigned
        ' to the From or To side.
        uscEdaSaki.Prp_SelectedValue = prmkey.select_inf(4)
        '年月のからスラッシュを作成しセット
        Dim strYmdSlash As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1), True)
        ' fromTo says which side of the date control raised the selection. Only the From side is
        ' read later by fncGetMakeInsSql.
        If fromTo = clsEnum.e_from_to.date_from Then
            uscDateSaki.Prp_FromDate = strYmdSlash
        Else
            uscDateSaki.Prp_ToDate = strYmdSlash
        End If

    End Sub

#End Region

#Region "食品再利用チェック　イベント"
    ''' <summary>
    ''' 単位設定再利用チェック　イベント
    ''' </summary>
    ''' <param name="blnChecked"></param>
    ''' <remarks></remarks>
    Private Sub uscChkUwagakiShnTani_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnTani.evtCheckedChanged

        ' This handler and the ordering-checkbox handler both delegate to subVisibleHacTaniLbl, so
        ' the two checkboxes are evaluated together. Errors are tagged with this method via
        ' subAddKeiro and rethrown.
        Try
            '発注単位ラベル表示幅調整
            Me.subVisibleHacTaniLbl()

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' 発注設定再利用チェック　イベント
    ''' </summary>
    ''' <param name="blnChecked"></param>
    ''' <remarks></remarks>
    Private Sub uscChkUwagakiShnHac_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnHac.evtCheckedChanged

        ' Same delegation as the unit-checkbox handler, so a change to either checkbox runs the
        ' same evaluation of both.
        Try
            '発注単位ラベル表示幅調整
            Me.subVisibleHacTaniLbl()

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
#End Region

#Region "基本初期処理を行うProtectedメソッド"

    ''' <summary>
    ''' オーバーライド基本初期処理前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        ' Runs the base pre-initialisation first, then sets up the controls specific to this
        ' screen. Errors are tagged with this method and rethrown for the caller to display.
        Try

            '基本初期処理前処理
            MyBase.subOvrInitBefore()

            ' The source date, the destination branch and the destination date are all primed from
            ' the shared pro_srtPrmkey. Both dates start at today until a file is opened.
            MyClass.uscDateMoto.subSetInit(Me.pro_srtPrmkey, Date.Now.ToString("yyyyMMdd"))

            ' Primes the destination branch list from the same shared key. Its value is later
            ' overwritten by the source branch or by the first entry.
            MyClass.uscEdaSaki.subSetInit(Me.pro_srtPrmkey)

            '年月のコントロール初期化
            uscDateSaki.subSetInit(pro_srtPrmkey, Date.Now.ToString("yyyyMMdd"))

            '再利用先が変更の扱い
            lblReclChkGuide.Visible = False

            '発注単位ラベル表示False
            lblGuideHacTani.Visible = False


        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

#End Region

#Region "オープンファイルダイアログ表示処理後処理Protectedメソッド"
    ''' <summary>
    ''' The prm_filter argument is not used; the base dialog always receives the .calgen filter.
    ''' Returns False only when fncOverDbKindCheckGetComment rejects the file. A cancelled dialog
    ''' falls through to the final Return True.
    ''' </summary>
    Protected Overrides Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean

        ' Every source control is reset before the new file's values are applied, so nothing from
        ' a previously opened file is left behind.
        Try

            'ファイルの指定がOKだったら
            If MyBase.subOverOpenFileDialog("献立原案 (*.calgen)|*.calgen") = True Then

                ''======================================
                '再利用元　コントロールクリア
                '======================================
                MyClass.uscEdaMoto.Prp_Text = System.String.Empty

                '年月
                MyClass.uscDateMoto.subSetInit(Me.pro_srtPrmkey, System.String.Empty)
                '再利用先が変更の扱い
                lblReclChkGuide.Visible = False

                '再利用先チェックボックス
                MyClass.uscReclChk.Prp_Checked = False
                ' The checkbox is re-enabled on each load, because a previous file may have left
                ' it disabled by the branch check below.
                MyClass.uscReclChk.Enabled = True

                '読込DBの献立枝番決定
                If Not (Me.fncOverDbKindCheckGetComment) Then
                    ' When the DB kind or comment check fails, the ucpRecl text is cleared and the
                    ' caller gets False. Every step that reads pro_strSaveJokenAry is skipped.
                    MyClass.ucpRecl.Prp_Text = ""
                    Return False
                End If

                'コメント表示
                MyClass.uscEdaMoto.Prp_Text = pro_strSaveJokenAry(1)

                '献立枝番セット
                Dim intEda As Integer = Integer.Parse(pro_strSaveJokenAry(0))
                ' Builds a WHERE clause on the source branch number. Example: a stored "3" parses
                ' to 3, giving " 献立枝番 = 3".
                Dim strWhere As String = " 献立枝番 = {0}"
                strWhere = String.Format(strWhere, intEda)

                ' If the source branch exists in the current database it becomes the destination
                ' default. If not, the first branch is chosen, and the reuse box is forced on and
                ' locked, with the guide label shown, so the user must confirm a destination.
                Using dt_dt_n_eda As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_eda, , strWhere)
                    '存在チェック
                    If dt_dt_n_eda.Rows.Count > 0 Then
                        uscEdaSaki.Prp_SelectedValue = dt_dt_n_eda.Rows(0).Item("KEY1")
                    Else
                        '再利用先チェックボックス
                        uscEdaSaki.Prp_SelectedIndex = 0
                        uscReclChk.Prp_Checked = True
                        uscReclChk.Enabled = False
                        '再利用先が変更の扱い
                        lblReclChkGuide.Visible = True
                    End If
                End Using

                '年月
                Dim strYmSet As String = pro_strSaveJokenAry(2) & "01"
                ' pro_strSaveJokenAry(2) holds yyyyMM. Appending "01" makes a yyyyMMdd string that
                ' fncSetYmdSlash turns into slash form. The destination month then copies the
                ' source month.
                MyClass.uscDateMoto.Prp_FromDate = pro_clsDate.fncSetYmdSlash(strYmSet, True)
                MyClass.uscDateSaki.Prp_FromDate = MyClass.uscDateMoto.Prp_FromDate

            End If

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

        Return True

    End Function
#End Region

#Region "実行前存在チェック処理後処理Protectedメソッド"

    ''' <summary>
    ''' オーバーライド　実行前存在チェック処理 その他処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        '戻り値を初期化
        Dim blnRes As Boolean = False

        ' The check always succeeds; the method returns True unless an exception is raised.
        Try
            '戻り値セット
            blnRes = True

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

        Return blnRes
    End Function

#End Region

#Region "実行時処理を行うProtectedメソッド"

    Protected Overrides Sub subOverExec()

        Dim blnCmtExec As Boolean = False
        ' The backup name is fetched before Try so that Finally can refer to it whatever fails
        ' later.
        Dim strBackFileNm As String = fncGetBackFileNm()

        ' Order matters: controls are locked and the database file is copied before any SQL runs.
        ' The backup is deleted only after both SQL runs finish. If an error occurs, the copy
        ' stays on disk.
        Try

            '処理開始
            Me.Cursor = Cursors.WaitCursor
            'プログレスをスタートさせる
            subPrgrsBarStart(pro_conProgBarMsg)

            '関連コントロールを使用不可にする
            subCtrlAllDisabled()

            'DBファイルをコピー
            subFileCopy(Me.pro_DbFileNm, strBackFileNm, True)

            '再利用するSQLの作成
            Dim strSqlAry() As String = fncGetMakeInsSql(pro_strRcyMotoDbConn)

            ' fncGetMakeInsSql returns Nothing when it produced no statements. The progress bar is
            ' then given a maximum of 1 and advanced once, so it still completes.
            If Not IsNothing(strSqlAry) Then
                ' The maximum is UBound, one less than the statement count. For example, ten
                ' statements give a maximum of 9.
                uscProgress.subPrgrsBarSetMaxValue(UBound(strSqlAry))
                Me.pro_clsDb.fncDbExec(strSqlAry, Me.pro_strDbConn, uscProgress)
            Else
                uscProgress.subPrgrsBarSetMaxValue(1)
                Me.subPrgrsbarCountUp()
            End If
            ''単位調整SQLの作成
            Dim strChoseiSql() As String = Nothing
            Dim intChoseiSqlIdx As Integer = -1

            ' The adjustment SQL is built after the main batch has run, from the states of the
            ' unit and ordering checkboxes. It runs as a second, separate call.
            Call subGetShnMstHoseiSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked _
                                      , strChoseiSql, intChoseiSqlIdx)
            If IsNothing(strChoseiSql) = False Then
                '単位調整SQLの実行
                pro_clsDb.fncDbExec(strChoseiSql, "", Nothing)
            End If

            ' Set only after both SQL runs succeed. Finally uses it to decide whether the backup
            ' copy can be discarded.
            blnCmtExec = True

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            If blnCmtExec Then
                'DBファイルを除去
                subFileDel(strBackFileNm)
            End If
            ' Controls, the progress bar and the cursor are restored on success and failure alike.
            Me.subCtrlAllEnabled()
            Me.subPrgrsBarEnd()
            Me.Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#End Region

#Region "固有メソッド"

    ''' <summary>
    ''' 再利用するSQLの作成
    ''' </summary>
    ''' <param name="prm_strDbConnFrom"></param>
    ''' <returns>実行するSQL</returns>
    ''' <remarks></remarks>
    Private Function fncGetMakeInsSql(ByVal prm_strDbConnFrom As String) As String()

        ' Stays Nothing if neither branch below adds a statement, which the caller treats as an
        ' empty run.
        Dim strRtnSqlAry() As String = Nothing

        Try
            Dim strSqlAry() As String = Nothing
            Dim intSqlIdx As Integer = -1

            ' srtGenPKeyInfo is a Structure, so From and To are independent values. They differ
            ' only in year-month and branch: the source takes them from the source control and
            ' saved file, the destination from the destination controls.
            Dim strGenPKeyFrom As srtGenPKeyInfo
            Dim strGenPKeyTo As srtGenPKeyInfo
            Dim strKonToPKeyAry() As String = Nothing
            Dim strAddWhere As String = ""

            '-----------------------
            '移行元キー作成
            '-----------------------
            strGenPKeyFrom.KonGenNo = Me.pro_srtPrmkey.kon_gen_no    '原案番号
            strGenPKeyFrom.KonYm = uscDateMoto.Prp_FromDate.ToString("yyyyMM")
            strGenPKeyFrom.TimeKb = Me.pro_srtPrmkey.time_div
            strGenPKeyFrom.ShokushuKb = Me.pro_srtPrmkey.shokusyu_kbn
            strGenPKeyFrom.Eda = Integer.Parse(pro_strSaveJokenAry(0))

            '-----------------------
            '移行先キー作成
            '-----------------------
            strGenPKeyTo.KonGenNo = Me.pro_srtPrmkey.kon_gen_no     '原案番号
            strGenPKeyTo.KonYm = uscDateSaki.Prp_FromDate.ToString("yyyyMM")
            strGenPKeyTo.TimeKb = Me.pro_srtPrmkey.time_div
            strGenPKeyTo.ShokushuKb = Me.pro_srtPrmkey.shokusyu_kbn
            strGenPKeyTo.Eda = uscEdaSaki.Prp_SelectedValue

            '-----------------------------------------------------------
            '新しい献立キーの配列作成
            '-----------------------------------------------------------
            ReDim strKonToPKeyAry(4)
            strKonToPKeyAry(0) = strGenPKeyTo.KonGenNo
            strKonToPKeyAry(1) = strGenPKeyTo.KonYm
            strKonToPKeyAry(2) = strGenPKeyTo.TimeKb
            strKonToPKeyAry(3) = strGenPKeyTo.ShokushuKb
            strKonToPKeyAry(4) = strGenPKeyTo.Eda

            ' Index 0 copies only menus absent at the destination. Index 1 deletes and reinserts
            ' the destination key. Any other index builds no menu SQL, although the base update
            ' and food-master SQL may still follow.
            Select Case uscUwagakiGen.Prp_BtnSelectedIdx
                Case 0 '未登録の原案のみを追加する
                    ' Adds a sixth slot (index 5), so that subMakeInsOnlySql can store each copied
                    ' menu number there before building its INSERTs. The five key slots become
                    ' six.
                    ReDim Preserve strKonToPKeyAry(UBound(strKonToPKeyAry) + 1)
                    ' strAddWhere comes back either empty or as "AND 献立番号 IN(...)" listing the
                    ' menu numbers that were added.
                    Call subMakeInsOnlySql(prm_strDbConnFrom, strGenPKeyFrom, strGenPKeyTo, strKonToPKeyAry, strSqlAry, intSqlIdx, strAddWhere)
                Case 1 '登録済の原案を上書きする
                    Call subMakeDelInsSql(prm_strDbConnFrom, strGenPKeyFrom, strGenPKeyTo, strKonToPKeyAry, strSqlAry, intSqlIdx)
            End Select

            ' '献立基本基礎のみ'DELETE/INSERTをする
            If (pro_strMySerialNo = pro_strRcyMotoSerialNo AndAlso strGenPKeyFrom.KonYm = strGenPKeyTo.KonYm) _
                OrElse (uscUwagakiGen.Prp_BtnSelectedIdx = 0 AndAlso strAddWhere.Length = 0) Then
                '同じ環境で同じ年月であれば献立基本基礎更新発生期日は移行しない
            Else
                ' Reached unless the copy stays within the same serial number and month, or
                ' add-only mode added no menu. It clears the eight 反映年月日 columns of T_献立基本 at the
                ' destination key, so reflected dates are not carried over.
                Dim strUpdKonBase As String = ""
                strUpdKonBase = "UPDATE T_献立基本 SET 反映年月日1 = '',反映年月日2 = '',反映年月日3 = '',反映年月日4 = ''"
                strUpdKonBase &= "                    ,反映年月日5 = '',反映年月日6 = '',反映年月日7 = '',反映年月日8 = ''"
                strUpdKonBase &= "WHERE {0} {1}"
                ' strAddWhere is filled only when adding missing menus. If the overwrite option is
                ' chosen, it is empty and the update covers every T_献立基本
                ' row of the destination key.
                strUpdKonBase = String.Format(strUpdKonBase, fncGetBaseWhere(strGenPKeyTo), strAddWhere)
                ' Every builder appends in the same way: increment the shared index, grow the
                ' array with ReDim Preserve, then store the statement at the new index.
                intSqlIdx += 1
                ReDim Preserve strSqlAry(intSqlIdx)
                strSqlAry(intSqlIdx) = strUpdKonBase
            End If

            ' The food-master update statements, chosen by the two checkboxes, are appended last,
            ' after all menu and base-table statements.
            Call subGetShnMstUpdSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, strSqlAry, intSqlIdx)

            strRtnSqlAry = strSqlAry

        Catch evcx As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evcx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

        Return strRtnSqlAry

    End Function
    ''' <summary>
    ''' 追加するSQLの作成（DELETE/INSERTタイプ）
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">移行元DBコネクション文字列</param>
    ''' <param name="prm_srtGenKeyFrom">移行元キー構造体</param>
    ''' <param name="prm_srtGenKeyTo">移行先キー構造体（現在）</param>
    ''' <param name="prm_strGenPKeyToAry">移行先キー配列（現在）</param>
    ''' <param name="prm_strSql">SQL配列（ByRef）</param>
    ''' <param name="prm_intSqlIdx">SQL配列インデックス（ByRef）</param>
    ''' <remarks>移行元は存在する移行先は存在しない食品マスタの移行処理</remarks>
    Private Sub subMakeDelInsSql(ByVal prm_strDbConnFrom As String _
                                , ByVal prm_srtGenKeyFrom As srtGenPKeyInfo _
                                , ByVal prm_srtGenKeyTo As srtGenPKeyInfo _
                                , ByVal prm_strGenPKeyToAry() As String _
                                , ByRef prm_strSql() As String _
                                , ByRef prm_intSqlIdx As Integer _
                                )

        ' The source WHERE includes its WHERE keyword for the INSERT helpers. The destination
        ' clause omits it, because strDelSql supplies the keyword.
        Try

            '献立BaseWhereの作成

            'FROMのWHERE  ※コピー元の場合は不要
            Dim strKonKeyWhereBaseFrom As String = "WHERE " & fncGetBaseWhere(prm_srtGenKeyFrom)
            'TOのWHERE
            Dim strKonKeyWhereBaseTo As String = fncGetBaseWhere(prm_srtGenKeyTo)

            Dim strDelFrom As String = ""
            Dim strDelSql As String = "DELETE FROM {0} WHERE {1} "

            '----------------------
            '献立基本食品SQL'DELETE/INSERT
            '----------------------
            strDelFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konbase_shn)).TblName
            ' For each of the four menu tables, a DELETE of the destination key is queued directly
            ' before the INSERT that copies the source rows. The INSERTs use the destination key
            ' array. Tables run in the order foods, materials, base, memo.
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelFrom, strKonKeyWhereBaseTo)

            Call subGetInsSqlPkDiff(prm_strDbConnFrom, pro_strDbConn _
                                    , clsEnum.e_tblId.t_konbase_shn _
                                    , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strKonKeyWhereBaseFrom)

            '----------------------
            '献立材料基礎SQL'DELETE/INSERT
            '----------------------
            strDelFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konbase_ryo)).TblName
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelFrom, strKonKeyWhereBaseTo)

            Call subGetInsSqlPkDiff(prm_strDbConnFrom, pro_strDbConn _
                                    , clsEnum.e_tblId.t_konbase_ryo _
                                    , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strKonKeyWhereBaseFrom)

            '----------------------
            '献立基本SQL'DELETE/INSERT
            '----------------------
            strDelFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konbase)).TblName
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelFrom, strKonKeyWhereBaseTo)

            Call subGetInsSqlPkDiff(prm_strDbConnFrom, pro_strDbConn _
                                    , clsEnum.e_tblId.t_konbase _
                                    , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strKonKeyWhereBaseFrom)

            '----------------------
            '献立基本メモSQL'DELETE/INSERT
            '----------------------
            strDelFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konbase_memo)).TblName
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelFrom, strKonKeyWhereBaseTo)

            Call subGetInsSqlPkDiff(prm_strDbConnFrom, pro_strDbConn _
                                    , clsEnum.e_tblId.t_konbase_memo _
                                    , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strKonKeyWhereBaseFrom)
            ' The food-master step depends on uscUwagakiShn. Index 0 adds foods missing at the
            ' destination; index 1 deletes and reinserts the foods used by the whole source key.
            Dim strSelSql As String

            ' With the missing-foods option, the query is filtered by the source key. It lists every food
            ' referenced by the T_献立基本食品 rows of that key, plus the component foods of compound foods. DISTINCT
            ' applies to each half of the UNION ALL separately, so a key can appear twice.
            Select Case uscUwagakiShn.Prp_BtnSelectedIdx
                Case 0 '未登録の食品のみを追加する
                    strSelSql = ""
                    strSelSql = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH" _
                              & " INNER JOIN T_献立基本食品 KS ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & strKonKeyWhereBaseFrom _
                              & " UNION ALL" _
                              & " SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " _
                              & "  INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番 " _
                              & "  FROM M_複合食品 F INNER JOIN T_献立基本食品 K ON K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番 = F.食品枝番 " & strKonKeyWhereBaseFrom & ") KS" _
                              & " ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番" _
                              & " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "

                    Call subMakeDelInsSqlMitouroku(prm_strDbConnFrom, prm_strSql, prm_intSqlIdx, strSelSql, True)
                Case 1 '登録済の食品を上書きする
                    ' No menu number is passed, so prm_intKonNo stays -1 and the overwrite covers
                    ' every menu of the source key.
                    Call subMakeDelInsSqlUwagaki(prm_strDbConnFrom, prm_srtGenKeyFrom, prm_srtGenKeyTo, prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx)

            End Select

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' 追加するSQLの作成
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">移行元DBコネクション文字列</param>
    ''' <param name="prm_srtGenKeyFrom">移行元キー構造体</param>
    ''' <param name="prm_srtGenKeyTo">移行先キー構造体（現在）</param>
    ''' <param name="prm_strGenPKeyToAry">移行先キー配列（現在）</param>
    ''' <param name="prm_strSql">SQL配列（ByRef）</param>
    ''' <param name="prm_intSqlIdx">SQL配列インデックス（ByRef）</param>
    ''' <remarks></remarks>
    Private Sub subMakeInsOnlySql(ByVal prm_strDbConnFrom As String _
                                  , ByVal prm_srtGenKeyFrom As srtGenPKeyInfo _
                                  , ByVal prm_srtGenKeyTo As srtGenPKeyInfo _
                                  , ByVal prm_strGenPKeyToAry() As String _
                                  , ByRef prm_strSql() As String _
                                  , ByRef prm_intSqlIdx As Integer _
                                  , ByRef prm_strWhereKonNo As String _
                                  )

        ' Works one source menu at a time. A menu is copied only when its 献立番号 is absent from the
        ' destination key. Menus already present are left as they are.
        Try

            Dim intKonNo As Integer

            '献立BaseWhereの作成
            Dim strKonKeyWhereBaseFrom As String = "WHERE " & fncGetBaseWhere(prm_srtGenKeyFrom)
            Dim strKonKeyWhereBaseTo As String = fncGetBaseWhere(prm_srtGenKeyTo)

            Dim strWhere As String = ""
            Dim strSql As String = ""

            '================================================================
            '基本献立の献立番号を取得と存在チェック
            '================================================================
            Dim strSqlKon As String = "SELECT * FROM T_献立基本 {0}" & Environment.NewLine
            ' Reads the source menus from the source database, filtered by the full source key.
            strSqlKon = String.Format(strSqlKon, strKonKeyWhereBaseFrom)

            Using dtblKon As DataTable = pro_clsDb.fncGetQueryData(strSqlKon, prm_strDbConnFrom)
                ' Example: if source menus 3 and 7 are missing at the destination, the list grows
                ' to "AND 献立番号 IN(3" and then "AND 献立番号 IN(3,7".
                For intIdx As Integer = 0 To dtblKon.Rows.Count - 1
                    '献立番号
                    intKonNo = dtblKon.Rows(intIdx).Item("献立番号")
                    '献立番号キーの存在とり
                    strWhere = strKonKeyWhereBaseTo & " AND 献立番号 = {0}"
                    strWhere = String.Format(strWhere, intKonNo)
                    ' The existence check reads the current database's k_gen1 data, using the
                    ' destination key plus this menu number.
                    Dim dtblChkKon1 As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_gen1, , strWhere)
                    If dtblChkKon1.Rows.Count = 0 Then      '存在しない場合

                        'SQLに追加する献立番号をセット
                        prm_strGenPKeyToAry(5) = intKonNo.ToString
                        '追加する献立番号をセット
                        If prm_strWhereKonNo.Length = 0 Then
                            prm_strWhereKonNo = "AND 献立番号 IN(" & intKonNo.ToString
                        Else
                            prm_strWhereKonNo &= "," & intKonNo.ToString
                        End If

                        'WHERE文に献立番号を追加
                        strWhere = strKonKeyWhereBaseFrom & " AND 献立番号 = {0}"
                        strWhere = String.Format(strWhere, intKonNo)

                        'SQL作成移行元キーはコピー元からのキー,移行先キーは移行先キーで新しい献立キーの配列
                        Call subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn _
                                                , clsEnum.e_tblId.t_konbase_shn _
                                                , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strWhere)

                        '献立材料基礎テーブル
                        Call subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn _
                                                , clsEnum.e_tblId.t_konbase_ryo _
                                                , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strWhere)

                        '献立基本テーブル
                        Call subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn _
                                                , clsEnum.e_tblId.t_konbase _
                                                , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strWhere)


                        '献立基本メモテーブル
                        Call subGetInsSqlPkDiff(prm_strDbConnFrom, Me.pro_strDbConn _
                                                , clsEnum.e_tblId.t_konbase_memo _
                                                , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, strWhere)

                        ' In overwrite food mode, the foods are replaced per added menu,
                        ' restricted by that menu number. In add-missing mode they are handled
                        ' once after the loop.
                        If uscUwagakiShn.Prp_BtnSelectedIdx = 1 Then

                            '献立食品テーブルは移行元にデータが存在するか？
                            Call subMakeDelInsSqlUwagaki(prm_strDbConnFrom, prm_srtGenKeyFrom, prm_srtGenKeyTo _
                                                         , prm_strGenPKeyToAry, prm_strSql, prm_intSqlIdx, intKonNo)
                        End If
                    End If
                Next
                ' Closes the IN list only if at least one menu was added. For the example above,
                ' the result is "AND 献立番号 IN(3,7)"; when nothing was added it stays empty.
                prm_strWhereKonNo &= If(prm_strWhereKonNo.Length = 0, "", ")")
            End Using

            '食品マスタ（未登録の食品のみを追加する）
            If uscUwagakiShn.Prp_BtnSelectedIdx = 0 AndAlso prm_strWhereKonNo.Length > 0 Then
                ' The food query is run only when a menu was added. It is filtered by both the
                ' source key and the IN list, so only foods used by the copied menus are
                ' considered.
                strSql = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 SH INNER JOIN T_献立基本食品 KT ON SH.食品群=KT.食品群 " _
                        & "AND SH.食品コード=KT.食品コード AND SH.食品枝番=KT.食品枝番 " _
                        & strKonKeyWhereBaseFrom _
                        & prm_strWhereKonNo _
                        & "UNION ALL " _
                        & "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " _
                        & "INNER JOIN " _
                        & "  (SELECT 構成食品群,構成食品コード,構成食品枝番 " _
                        & "  FROM M_複合食品 F INNER JOIN T_献立基本食品 K ON K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番 = F.食品枝番 " _
                        & strKonKeyWhereBaseFrom _
                        & prm_strWhereKonNo _
                        & ") KT ON KT.構成食品群=SH.食品群 AND KT.構成食品コード=SH.食品コード AND KT.構成食品枝番 = SH.食品枝番 " _
                        & "ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "

                Call subMakeDelInsSqlMitouroku(prm_strDbConnFrom, prm_strSql, prm_intSqlIdx, strSql, True)
            End If

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' 追加するSQLの作成(再利用先原案に無く再利用元原案にある食品単位)
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">移行元DBコネクション文字列</param>
    ''' <param name="prm_srtGenKeyFrom">移行元キー構造体</param>
    ''' <param name="prm_srtGenKeyTo">移行先キー構造体（現在）</param>
    ''' <param name="prm_strKonPKeyToAry"></param>
    ''' <param name="prm_strSql">SQL配列（ByRef）</param>
    ''' <param name="prm_intSqlIdx">SQL配列インデックス(ByRef）</param>
    ''' <param name="prm_intKonNo"></param>
    ''' <remarks></remarks>
    Private Sub subMakeDelInsSqlUwagaki(ByVal prm_strDbConnFrom As String _
                                  , ByVal prm_srtGenKeyFrom As srtGenPKeyInfo _
                                  , ByVal prm_srtGenKeyTo As srtGenPKeyInfo _
                                  , ByVal prm_strKonPKeyToAry() As String _
                                  , ByRef prm_strSql() As String _
                                  , ByRef prm_intSqlIdx As Integer _
                                  , Optional ByVal prm_intKonNo As Integer = -1 _
                                  )

        ' prm_intKonNo = -1 means the whole key; any other value restricts every query to that
        ' menu.
        Try

            '献立BaseWhereの作成
            Dim strKonKeyWhereBaseFrom As String = fncGetBaseWhere(prm_srtGenKeyFrom)
            Dim strKonKeyWhereBaseTo As String = fncGetBaseWhere(prm_srtGenKeyTo)

            ' Example: menu 12 appends " AND 献立番号 = 12" to the key condition. These clauses omit
            ' WHERE, because the templates below supply it.
            Dim strWhere As String = strKonKeyWhereBaseFrom & If(prm_intKonNo = -1, "", " AND 献立番号 = " & prm_intKonNo)
            Dim strWhereTo As String = strKonKeyWhereBaseTo & If(prm_intKonNo = -1, "", " AND 献立番号 = " & prm_intKonNo)
            Dim strSql As String = ""
            Dim strFrom As String = ""
            '食品素材関連削除
            Dim strDelSql As String = "DELETE FROM {0} {1} "
            Dim strDtblSel As String
            Dim strSel3 As String

            Dim strShnKeySel As String
            Dim strShnKeySelTo As String

            '-----------------
            ' 献立食品のジョインSQLの作成
            '-----------------
            strShnKeySel = ""
            ' Both join templates take a table alias in {0} and a key condition in {1}. They limit
            ' a table to the distinct foods used by the matching T_献立基本食品 rows.
            strShnKeySel = "INNER JOIN (SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立基本食品 "
            strShnKeySel &= "           WHERE ({1}) ) KS "
            strShnKeySel &= "ON KS.食品群={0}.食品群 AND KS.食品コード={0}.食品コード AND KS.食品枝番={0}.食品枝番 "

            strShnKeySelTo = ""
            strShnKeySelTo = "INNER JOIN ("
            strShnKeySelTo &= "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
            strShnKeySelTo &= "    FROM T_献立基本食品 "
            strShnKeySelTo &= "    WHERE ({1}) "
            strShnKeySelTo &= ") KS "
            strShnKeySelTo &= "ON  {0}.食品群 = KS.食品群  "
            strShnKeySelTo &= "AND {0}.食品コード = KS.食品コード "
            strShnKeySelTo &= "AND {0}.食品枝番 = KS.食品枝番 "

            '======================================
            '再利用先のM_食品基礎のみ削除
            '======================================
            ''==================================
            '再利用先のSQL作成SELECT
            ''======================================
            strFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn)).TblName
            strDtblSel = ""
            ' Lists only the foods used directly by the menus. It is used below for the
            ' composite-food rows, which are keyed by the parent food.
            strDtblSel = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立基本食品 KS WHERE {0} "
            strDtblSel = String.Format(strDtblSel, strWhere)
            strSel3 = ""
            ' Lists the direct foods plus the component foods of composite ones. It is used for
            ' the M_食品 deletion keys, so components are replaced together with their parents.
            strSel3 = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立基本食品 KS WHERE {0} "
            strSel3 &= "UNION ALL "
            strSel3 &= "SELECT DISTINCT 構成食品群,構成食品コード,構成食品枝番 FROM M_複合食品 F "
            strSel3 &= "INNER JOIN T_献立基本食品 K "
            strSel3 &= "   ON (K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番=F.食品枝番 AND {0} )"
            strSel3 = String.Format(strSel3, strWhere)

            'DELETEキー洗い出し
            Call subGetDelSqlSelKey(prm_strDbConnFrom _
                                    , clsEnum.e_tblId.m_shn _
                                    , strSel3 _
                                    , prm_strSql _
                                    , prm_intSqlIdx)
            Dim strRyoFrom As String

            Dim strFrom1 As String
            Dim strFrom2 As String
            Dim strSelFukugouJoin As String
            strFrom1 = String.Format(strShnKeySelTo, "M_食品", strWhere)
            strFrom2 = String.Format(strShnKeySelTo, "M_複合食品", strWhere)
            ' The rows to insert into M_食品 come from the join of M_食品 and M_複合食品 built by
            ' fncGetShnFukuJoinSql. The same SQL is reused at the end for the unit-adjustment work
            ' table.
            strSelFukugouJoin = fncGetShnFukuJoinSql(strFrom1, strFrom2)

            Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, clsEnum.e_tblId.m_shn _
                                , prm_strSql, prm_intSqlIdx, strSelFukugouJoin, False)

            ''======================================
            '再利用先のM_食品複合削除
            ''======================================
            strFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn_fukugo)).TblName
            Call subGetDelSqlSelKey(prm_strDbConnFrom _
                                    , clsEnum.e_tblId.m_shn_fukugo _
                                    , strDtblSel _
                                    , prm_strSql _
                                    , prm_intSqlIdx)

            ' The join refers to alias A, so the rows being copied must be selected under alias A.
            strSql = String.Format(strShnKeySel, "A", strWhere)


            Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn _
                                   , clsEnum.e_tblId.m_shn_fukugo _
                                   , prm_strSql, prm_intSqlIdx, strSql, False)

            ''======================================
            '再利用先のM_食品成分削除
            ''======================================
            strFrom = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn_sei)).TblName
            strSel3 = ""

            ' Collects the nutrient keys (食品成分) of the direct foods and of the composite
            ' components, each from the matching M_食品 row, then applies DISTINCT over the combined
            ' set.
            strSel3 = "SELECT DISTINCT 食品成分群, 食品成分コード, 食品成分枝番 "
            strSel3 &= "FROM (  "
            strSel3 &= "     SELECT  食品成分群, 食品成分コード, 食品成分枝番 FROM M_食品 "
            strSel3 &= "     INNER JOIN T_献立基本食品 S " _
                        & "ON S.食品群 = M_食品.食品群 " _
                        & "AND S.食品コード = M_食品.食品コード " _
                        & "AND S.食品枝番 = M_食品.食品枝番 "
            strSel3 &= "     WHERE ({0}) "
            strSel3 &= "     UNION ALL "
            strSel3 &= "     SELECT SH.食品成分群, SH.食品成分コード, SH.食品成分枝番 FROM M_複合食品 "
            strSel3 &= "     INNER JOIN T_献立基本食品 S " _
                   & "ON S.食品群 = M_複合食品.食品群 " _
                   & "AND S.食品コード = M_複合食品.食品コード " _
                   & "AND S.食品枝番 = M_複合食品.食品枝番 "
            strSel3 &= "     INNER JOIN M_食品 SH ON SH.食品群 = M_複合食品.構成食品群 " _
                   & "AND SH.食品コード = M_複合食品.構成食品コード " _
                   & "AND SH.食品枝番 = M_複合食品.構成食品枝番 "
            strSel3 &= "     WHERE ({0}) "
            strSel3 &= "     ) W "
            strSel3 = String.Format(strSel3, strWhere)

            '食品成分DELETEキー洗い出し
            Call subGetDelSqlSelKey(prm_strDbConnFrom _
                                    , clsEnum.e_tblId.m_shn_sei _
                                    , strSel3 _
                                    , prm_strSql _
                                    , prm_intSqlIdx)

            ' The nutrient key set is wrapped as a join on alias A. Nutrient rows are inserted
            ' only for keys the menus' foods reference.
            strRyoFrom = "INNER JOIN (" & strSel3 & "  ) SH "
            strRyoFrom &= "ON A.食品成分群 = SH.食品成分群 AND A.食品成分コード = SH.食品成分コード AND A.食品成分枝番 = SH.食品成分枝番  "

            strSql = String.Format(strRyoFrom, strKonKeyWhereBaseFrom)

            'INSERTキー洗い出し
            Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn _
                                   , clsEnum.e_tblId.m_shn_sei _
                                   , prm_strSql, prm_intSqlIdx, strSql, False)
            ''''単位調整対象食品テーブルの作成
            subInsShnWkTblKeyInf(prm_strDbConnFrom, strSelFukugouJoin)

        Catch evcx As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evcx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 献立キーのWhere句を作成する
    ''' </summary>
    ''' <param name="prm_srtKonKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetBaseWhere(ByVal prm_srtKonKey As srtGenPKeyInfo, Optional ByVal prm_strAsTblNm As String = "") As String

        ' Example: key 1, time 2, meal type 3, branch 5 with no prefix gives "献立原案番号=1 AND
        ' 献立年月='yyyyMM' AND 時間区分=2 AND 食種区分=3 AND 献立枝番=5 ". Only the year-month is quoted. A
        ' non-empty prm_strAsTblNm is put in front of each column.
        Dim strWhereBase As String = ""

        strWhereBase = "{0}献立原案番号={1} AND {0}献立年月='{2}' AND {0}時間区分={3} AND {0}食種区分={4} AND {0}献立枝番={5} "
        strWhereBase = String.Format(strWhereBase, prm_strAsTblNm, prm_srtKonKey.KonGenNo, prm_srtKonKey.KonYm, prm_srtKonKey.TimeKb _
                                                  , prm_srtKonKey.ShokushuKb, prm_srtKonKey.Eda)
        Return strWhereBase

    End Function

    ''' <summary>
    ''' 発注単位ラベル表示幅調整
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subVisibleHacTaniLbl()

        ' Combines the unit and ordering checkbox states with a non-short-circuit And. It is
        ' called from both checkboxes' change handlers.
        Try
            Dim blnChk As Boolean = False
            '発注単位再利用がチェック
            If Me.uscChkUwagakiShnTani.Prp_Checked And Me.uscChkUwagakiShnHac.Prp_Checked Then
                blnChk = True
            End If

        Catch evc As clsShard.ThrowException               '任意のエラーメッセージを表示するためにシステム側でスロー（コントロール発生）したエラー 
            evc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 原案キー構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtGenPKeyInfo
        '原案キー
        Dim KonGenNo As Integer         '原案番号
        ''' <summary>
        ''' Held as a yyyyMM string, filled from the date controls by ToString("yyyyMM"), and quoted
        ''' in fncGetBaseWhere.
        ''' </summary>
        Dim KonYm As String             '献立年月
        Dim TimeKb As Integer           '時間区分
        Dim ShokushuKb As Integer       '食種区分
        Dim Eda As Integer              '枝番
    End Structure

#End Region

End Class
