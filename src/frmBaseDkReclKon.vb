''' <summary>
''' Reuses planned menus (T_献立予定 with its 料理 and 食品 child tables) from a source database opened as a
''' .calkon file, copying them into the current database. The copies can go to another facility,
''' branch and date range. Opening a file fills the source side and sets defaults for the
''' destination. Execution backs up the database file and runs one SQL batch from fncGetMakeInsSql,
''' with food-master statements first. It then recalculates usage and order quantities and builds
''' results menus for each destination day recorded in srtKonSaveDays. pri_UserInfo carries the
''' update user and time into every INSERT builder.
''' </summary>
Public Class frmBaseDkReclKon
    Inherits ComCalLib.frmBaseDkReclOrg

    Sub New()
        InitializeComponent()
        ' VB runs field initializers before the constructor body, so pri_strGmnNm already holds
        ' the screen title that every error message below uses.
        pro_strGmnNm = pri_strGmnNm
        ' Tells the inherited reuse form that this instance handles the kon save kind.
        pro_JikkouKind = clsEnum.e_save_kind.kon
    End Sub

    Private pri_strGmnNm As String = "献立再利用"
    ''' <summary>
    ''' Holds the ", user, timestamp" column fragment. subOverExec builds it once per run and the
    ''' INSERT builders append it. It is empty until an execution starts, so those builders are
    ''' meant to run only from inside subOverExec.
    ''' </summary>
    Private pri_UserInfo As String = ""
    ''' <summary>
    ''' True only while subOverOpenFileDialog is refilling the controls. The reuse-checkbox handler
    ''' reads it so it does not overwrite the destination fields halfway through that refill.
    ''' </summary>
    Private pri_blnOpenFileDialogExec As Boolean = False

    ''' <summary>
    ''' One entry per menu actually written. KonYmdFrom is the source 献立日 and KonYmdSaki is the
    ''' destination day it was copied to, both as yyyyMMdd text. The From side drives the
    ''' food-master queries and the Saki side drives the quantity recalculation.
    ''' </summary>
    Private Structure srtKonSaveDays
        Dim KonYmdFrom As String
        Dim KonYmdSaki As String
    End Structure

    ''' <summary>
    ''' Full key of one planned menu, in the same five columns that fncGetBaseWhere puts into its
    ''' WHERE clause.
    ''' </summary>
    Private Structure srtKonPKeyInfo
        Dim Sisetu As Integer
        Dim TimeKb As Integer
        Dim ShokushuKb As Integer
        Dim Eda As Integer
        Dim KonYmd As String
    End Structure

#Region "再利用オプション"

    ''' <summary>
    ''' When reuse is switched off, the destination mirrors the source: same dates, plus the
    ''' facility and branch from the saved conditions if the destination database has them. When
    ''' reuse is switched on, only the option group is enabled and the current destination values
    ''' stay as they are.
    ''' </summary>
    Private Sub uscReclChk_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscReclChk.evtCheckedChanged
        Try
            ' Drawing is suspended here and resumed in Finally, so the many control updates
            ' repaint once even when an error is shown.
            pro_clsCom.subRedraw(Me, True)
            If blnChecked Then
                grpRecl.Enabled = True
            Else
                grpRecl.Enabled = False

                ' 2015/11/16 ファイルを開く中はスルー
                If pri_blnOpenFileDialogExec Then
                    ' Leaving early keeps subOverOpenFileDialog in charge of the destination
                    ' fields while it is loading a file.
                    Exit Sub
                End If

                uscKonDtFTSaki.Prp_FromDate = uscKonDtFTMoto.Prp_FromDate
                uscKonDtFTSaki.Prp_ToDate = uscKonDtFTMoto.Prp_ToDate

                ' pro_strSaveJokenAry is Nothing until a file has been opened, so with no file
                ' only the dates are mirrored.
                If IsNothing(pro_strSaveJokenAry) = False Then
                    Dim DefSql As String = ""
                    ' Index 0 holds the source facility number. Integer.Parse throws on
                    ' non-numeric text, which lands in the Catch below and is shown to the user.
                    Dim intDefSisetu As Integer = Integer.Parse(pro_strSaveJokenAry(0))

                    DefSql = " 施設番号 = {0}"
                    DefSql = String.Format(DefSql, intDefSisetu)

                    ' Looks up the same facility number in the destination's facility list. A hit
                    ' selects its KEY1; a miss falls back to the first list entry.
                    Using l_dt As DataTable = _
                    pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_sisetu, "施設番号", DefSql, "", "", "")
                        If l_dt.Rows.Count > 0 Then
                            uscSisetuSaki.Prp_SelectedValue = l_dt.Rows(0)("KEY1")
                        Else
                            uscSisetuSaki.Prp_SelectedIndex = 0
                        End If
                    End Using

                    ' Index 2 holds the source branch number, resolved the same way against the
                    ' branch list.
                    Dim intDefEda As Integer = Integer.Parse(pro_strSaveJokenAry(2))

                    DefSql = " 献立枝番 = {0}"
                    DefSql = String.Format(DefSql, intDefEda)

                    Using l_dt As DataTable = _
                    pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_eda, "", DefSql, "", "", "")
                        If l_dt.Rows.Count > 0 Then
                            uscEdaSaki.Prp_SelectedValue = l_dt.Rows(0)("KEY1")
                        Else
                            uscEdaSaki.Prp_SelectedIndex = 0
                        End If
                    End Using
                End If
            End If
        Catch ex As clsShard.ThrowException
            ' This event handler shows the error here instead of rethrowing it the way the helper
            ' methods do.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            ' Any other exception is wrapped so it is shown in the same format, with this class
            ' and method as its origin.
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            clsEx.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            pro_clsCom.subRedraw(Me, False)

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Supplies the key the destination date picker needs for its list button. That key is the
    ''' current destination facility and branch, the clicked side's date as yyyyMMdd, and the kind.
    ''' The shared pro_srtPrmkey is changed in place and also handed back through prmkey.
    ''' </summary>
    Private Sub uscDateFromTo_EvtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscKonDtFTSaki.evtBtnClick
        pro_srtPrmkey.sisetu = uscSisetuSaki.Prp_SelectedValue
        pro_srtPrmkey.eda = uscEdaSaki.Prp_SelectedValue
        If fromTo = clsEnum.e_from_to.date_from Then
            pro_srtPrmkey.kon_day = uscKonDtFTSaki.Prp_FromDate.ToString("yyyyMMdd")
        Else
            pro_srtPrmkey.kon_day = uscKonDtFTSaki.Prp_ToDate.ToString("yyyyMMdd")
        End If
        ' The kind is fixed to yotei, matching the T_献立予定 rows this form copies.
        pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei

        prmkey = pro_srtPrmkey

    End Sub

    ''' <summary>
    ''' Applies a menu picked from the destination date list. select_inf(3) is taken as the branch,
    ''' and select_inf(4) is yyyyMMdd text that fncSetYmdSlash converts before it is assigned to the
    ''' picker.
    ''' </summary>
    Private Sub uscComOrgDateSet_EvtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) _
        Handles uscKonDtFTSaki.evtSelected

        uscEdaSaki.Prp_SelectedValue = prmkey.select_inf(3)
        Dim Datetime As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)

        If fromTo = clsEnum.e_from_to.date_from Then
            uscKonDtFTSaki.Prp_FromDate = Datetime
        Else
            uscKonDtFTSaki.Prp_ToDate = Datetime
        End If

    End Sub

    ''' <summary>
    ''' Both overwrite-food checkboxes route to subVisibleHacTaniLbl. Errors are wrapped and
    ''' rethrown rather than displayed.
    ''' </summary>
    Private Sub uscChkUwagakiShnTani_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnTani.evtCheckedChanged
        Try
            subVisibleHacTaniLbl()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub uscChkUwagakiShnHac_evtCheckedChanged(ByVal blnChecked As Boolean) Handles uscChkUwagakiShnHac.evtCheckedChanged
        Try
            subVisibleHacTaniLbl()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The base initialisation runs first. After it, every source and destination control is bound
    ''' to the shared pro_srtPrmkey.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()

            uscKonDtFTMoto.subSetInit(pro_srtPrmkey, "")
            ' The source date range comes from the opened file, so its list button is hidden.
            uscKonDtFTMoto.Prp_VisibleListBtn = False
            uscSisetuSaki.subSetInit(pro_srtPrmkey, "", "", "", "")
            uscEdaSaki.subSetInit(pro_srtPrmkey, "", "", "", "")
            uscKonDtFTSaki.subSetInit(pro_srtPrmkey, "")

            ' Blanks the third caption of the overwrite selector. fncGetMakeInsSql builds nothing
            ' when index 2 is selected.
            uscUwagaki.Prp_BtnTitle3 = ""

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a .calkon file and, on success, fills the source side from pro_strSaveJokenAry.
    ''' Indexes 0 and 1 are the facility number and name, 2 and 3 the branch number and name, and 4
    ''' and 5 the From and To dates in yyyyMMdd. It returns False only when
    ''' fncOverDbKindCheckGetComment rejects the file; a cancelled dialog and a normal load both
    ''' reach Return True.
    ''' </summary>
    Protected Overrides Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean
        Try
            If MyBase.subOverOpenFileDialog("献立 (*.calkon)|*.calkon") Then
                ' Set before any control is touched, so the reuse-checkbox handler skips its
                ' mirroring if the changes below fire it. Finally clears the flag again on every
                ' path.
                pri_blnOpenFileDialogExec = True
                Dim strDefWhere As String
                uscSisetuMoto.Prp_Text = ""
                uscEdaMoto.Prp_Text = ""
                ' Resetting the source date picker clears any range left from a previously opened
                ' file.
                uscKonDtFTMoto.subSetInit(pro_srtPrmkey, "")

                ' Unchecked and enabled is the default state for a newly opened file. It is
                ' overridden below when the source keys are missing from the destination.
                uscReclChk.Prp_Checked = False
                uscReclChk.Enabled = True

                ' When the database-kind check fails, the comment field is cleared and the load
                ' stops with False. Finally still resets the flag.
                If fncOverDbKindCheckGetComment() = False Then
                    ucpRecl.Prp_Text = ""
                    Return False
                End If

                strDefWhere = ""

                '学校・枝番が有る場合、Trueとなる
                Dim bolDfSisetuCmn As Boolean = False
                ' bolDfSisetuCmn and bolDfEdaCmn record whether the source facility and branch
                ' exist in the destination lists.
                Dim bolDfEdaCmn As Boolean = False
                ' The facility name from the file is only displayed; the lookup uses the number at
                ' index 0.
                uscSisetuMoto.Prp_Text = pro_strSaveJokenAry(1)
                Dim intSisMoto As Integer = Integer.Parse(pro_strSaveJokenAry(0))
                strDefWhere = " 施設番号 = {0}"
                strDefWhere = String.Format(strDefWhere, intSisMoto)

                ' A match selects the same facility as the destination and sets bolDfSisetuCmn;
                ' otherwise the first entry is selected.
                Using l_dt As DataTable = _
                        pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_sisetu, "施設番号", strDefWhere, "", "", "")
                    If l_dt.Rows.Count > 0 Then
                        uscSisetuSaki.Prp_SelectedValue = l_dt.Rows(0)("KEY1")
                        bolDfSisetuCmn = True
                    Else
                        uscSisetuSaki.Prp_SelectedIndex = 0
                    End If
                End Using

                uscEdaMoto.Prp_Text = pro_strSaveJokenAry(3)
                Dim intEdaMoto As Integer = Integer.Parse(pro_strSaveJokenAry(2))
                strDefWhere = " 献立枝番 = {0}"
                strDefWhere = String.Format(strDefWhere, intEdaMoto)

                Using l_dt As DataTable = _
                        pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_eda, "", strDefWhere, "", "", "")
                    If l_dt.Rows.Count > 0 Then
                        uscEdaSaki.Prp_SelectedValue = l_dt.Rows(0)("KEY1")
                        bolDfEdaCmn = True
                    Else
                        uscEdaSaki.Prp_SelectedIndex = 0
                    End If
                End Using

                ' 学校か枝番が共通にない場合
                If bolDfSisetuCmn = False OrElse bolDfEdaCmn = False Then
                    ' Missing keys force reuse to a changed destination. The checkbox is checked
                    ' and locked, so the user cannot switch back to mirroring values that do not
                    ' exist here.
                    uscReclChk.Prp_Checked = True
                    uscReclChk.Enabled = False
                    Dim strMsg As String = ""

                    ' Builds the list for the guide text. With both keys missing it becomes
                    ' "学校,枝番"; with one missing it is just that word.
                    If bolDfSisetuCmn = False Then
                        strMsg = "学校"
                    End If

                    If bolDfEdaCmn = False Then
                        If strMsg.Length > 0 Then strMsg = strMsg & ","
                        strMsg = strMsg & "枝番"
                    End If

                    subSetGuideLable("※再利用元の" & strMsg & "が再利用先に存在しない為、再利用先が変更の扱いになります")
                End If

                ' Both date pickers get the saved range from the file. Until the user edits it,
                ' the destination range equals the source range and fncGetMakeInsSql keeps the
                ' original dates.
                Dim strSaveDateFrom As String = pro_strSaveJokenAry(4)
                uscKonDtFTMoto.Prp_FromDate = pro_clsDate.fncSetYmdSlash(strSaveDateFrom, True)
                uscKonDtFTSaki.Prp_FromDate = uscKonDtFTMoto.Prp_FromDate

                Dim strSaveDateTo As String = pro_strSaveJokenAry(5)
                uscKonDtFTMoto.Prp_ToDate = pro_clsDate.fncSetYmdSlash(strSaveDateTo, True)
                uscKonDtFTSaki.Prp_ToDate = uscKonDtFTMoto.Prp_ToDate
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        Finally
            ' Cleared here rather than after the load, so an exception or the early return cannot
            ' leave the checkbox handler suppressed.
            pri_blnOpenFileDialogExec = False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Performs no checks. It returns True unless an exception is raised.
    ''' </summary>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        Dim bolReturn As Boolean = False
        Try
            bolReturn = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
        Return bolReturn
    End Function

    ''' <summary>
    ''' Runs the reuse in five steps: back up the database file, execute the SQL batch from
    ''' fncGetMakeInsSql, apply the food-master correction, recalculate usage and order quantities
    ''' for each recorded destination day, and create results menus. The backup is deleted only when
    ''' all of this completes. On an exception it is kept and the error is rethrown.
    ''' </summary>
    Protected Overrides Sub subOverExec()
        Dim backupFileNm As String = fncGetBackFileNm()
        Dim bolReturn As Boolean = False     'Set Returnマーク
        Try
            Dim strSaveDateFrom As String = pro_clsDb.fncGetUpdTime
            Dim strAryAdd As String = ",'{0}' [更新ユーザー名], '{1}' [更新日付] "
            ' The user name and update time are fixed once for the whole run. This fragment is
            ' later appended to templates that go through String.Format, so its braces are
            ' doubled. Otherwise a user name containing "{" would be read as a placeholder and the
            ' format call would fail.
            pri_UserInfo = String.Format(strAryAdd, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strSaveDateFrom).Replace("{", "{{").Replace("}", "}}")
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Controls stay disabled for the whole run and are re-enabled in Finally whatever the
            ' outcome.
            subCtrlAllDisabled()

            ' The copy is taken before any SQL runs, so it holds the pre-run state of the database
            ' file.
            subFileCopy(pro_DbFileNm, backupFileNm, True)

            Dim save_day() As srtKonSaveDays = Nothing
            ' fncGetMakeInsSql fills save_day with one entry per menu written. It stays Nothing
            ' when no menu was written.
            Dim strMakeInsSql() As String = fncGetMakeInsSql(pro_strRcyMotoDbConn, save_day)
            Dim intMakeInsSqlIdx As Integer = -1
            ' Day count used both to size the progress bar and to decide whether the recalculation
            ' steps run.
            Dim uwagakiSqlTotal As Integer = If(IsNothing(save_day), 0, save_day.Length)

            If IsNothing(strMakeInsSql) = False Then
                ' Example: 40 statements (UBound 39) and 5 days give a maximum of 39 + 10 + 10 =
                ' 59.
                uscProgress.subPrgrsBarSetMaxValue(UBound(strMakeInsSql) + (uwagakiSqlTotal * 2) + 10)
                pro_clsDb.fncDbExec(strMakeInsSql, pro_strDbConn, uscProgress, 1, 10)
            Else
                uscProgress.subPrgrsBarSetMaxValue(1)
            End If

            ' 食品マスタの更新SQL
            Dim strShnMasterUpdSql() As String = Nothing
            Dim intShnMasterUpdSqlIdx As Integer = -1

            ' Collects the food-master correction statements for the chosen unit and order options
            ' into strShnMasterUpdSql. Nothing runs when it stays Nothing.
            subGetShnMstHoseiSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, _
                                 strShnMasterUpdSql, intShnMasterUpdSqlIdx)

            ' 2015/11/26 食品のUpdate処理返還SQL実行
            If IsNothing(strShnMasterUpdSql) = False Then
                ' Runs only after the main batch has been executed.
                pro_clsDb.fncDbExec(strShnMasterUpdSql, "", Nothing, 1, 10)
            End If

            ' 再利用した献立日について使用量・発注量を更新
            If uwagakiSqlTotal > 0 Then

                Dim KonSaveDayAdd() As String = Nothing

                ' Gathers the destination days into a plain string array, the form the
                ' recalculation helpers take.
                For pm_intIdx As Integer = LBound(save_day) To UBound(save_day)
                    ReDim Preserve KonSaveDayAdd(pm_intIdx)

                    KonSaveDayAdd(pm_intIdx) = save_day(pm_intIdx).KonYmdSaki
                Next

                ' 数分
                Dim intCnt As Integer = 0
                'カウント＋カウント
                intCnt = intCnt + save_day.Length
                intCnt = intCnt + save_day.Length
                intCnt = intCnt + 1
                ' The second bar counts one step per day for usage, one per day for order
                ' quantity, plus one; 5 days give 11.
                subPrgrsBarStart("発注量の計算・実績献立の作成中", intCnt, 0)

                ' 利用料・発注量のUPD
                Dim intDbKindInsert As clsEnum.e_db_kind = clsEnum.e_db_kind.sqlcpt
                Dim intEdaSaki() As Integer
                ' Every element is the selected destination branch, so the array repeats one value
                ' once per day.
                ReDim intEdaSaki(save_day.Length - 1)
                For pm_intIdx As Integer = 0 To intEdaSaki.Length - 1
                    intEdaSaki(pm_intIdx) = uscEdaSaki.Prp_SelectedValue
                Next

                ' The same array variable and index are reused for each batch. Resetting them to
                ' Nothing and -1 starts a fresh list for the builders that append to it.
                strMakeInsSql = Nothing
                intMakeInsSqlIdx = -1

                For pm_idx As Integer = 0 To save_day.Length - 1
                    ' Usage quantities are updated first, with status edit, for each destination
                    ' day under the selected facility, time division and meal type.
                    pro_clsCom.subGetUseRyoUpdSql(intDbKindInsert, strMakeInsSql, intMakeInsSqlIdx, uscSisetuSaki.Prp_SelectedValue, CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), _
                                                  intEdaSaki(0), KonSaveDayAdd(pm_idx), clsEnum.e_konshn_sts.edit, True, "")

                    subPrgrsbarCountUp()
                Next

                ' Each batch runs only if its builder produced at least one statement.
                If IsNothing(strMakeInsSql) = False Then
                    pro_clsDb.fncDbExec(strMakeInsSql, "", Nothing, 1, 10)
                End If

                ' bolJissekiKbn is always True here, so the grouped order-quantity block below
                ' always runs.
                Dim bolJissekiKbn As Boolean = True

                If bolJissekiKbn = True Then

                    ' Each row of the group table supplies the facility, branch, date, and
                    ' order-group year and number passed to the order-quantity builder.
                    Using Dt As DataTable = pro_clsCom.fncGetKonGrpDt(uscSisetuSaki.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, intEdaSaki, KonSaveDayAdd, True)
                        strMakeInsSql = Nothing
                        intMakeInsSqlIdx = -1
                        For pm_idx As Integer = 0 To Dt.Rows.Count - 1
                            With Dt.Rows(pm_idx)
                                pro_clsCom.subGetHatyuRyoUpdSql(intDbKindInsert, strMakeInsSql, intMakeInsSqlIdx, .Item("施設番号"), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), .Item("献立枝番"), .Item("献立日"), pro_srtPrmkey, bolJissekiKbn, .Item("発注グループ年"), .Item("発注グループ番号"), Nothing, Nothing)
                            End With
                        Next

                        If IsNothing(strMakeInsSql) = False Then
                            pro_clsDb.fncDbExec(strMakeInsSql, "", Nothing, 1, 10)
                        End If
                    End Using
                End If
                ' 予定日分
                strMakeInsSql = Nothing
                intMakeInsSqlIdx = -1

                For pm_idx As Integer = 0 To save_day.Length - 1
                    ' Second pass over the plain destination days, with an empty group year and
                    ' group number 0.
                    pro_clsCom.subGetHatyuRyoUpdSql(intDbKindInsert, strMakeInsSql, intMakeInsSqlIdx, uscSisetuSaki.Prp_SelectedValue, CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), intEdaSaki(0), KonSaveDayAdd(pm_idx), pro_srtPrmkey, bolJissekiKbn, "", 0, Nothing, Nothing)

                    subPrgrsbarCountUp()
                Next

                If IsNothing(strMakeInsSql) = False Then
                    pro_clsDb.fncDbExec(strMakeInsSql, "", Nothing, 1, 10)
                End If

                strMakeInsSql = Nothing
                intMakeInsSqlIdx = -1
                ' Builds the results-menu statements for all destination days in a single call.
                pro_clsCom.subGetJskKonInsSql(strMakeInsSql, intMakeInsSqlIdx, uscSisetuSaki.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, intEdaSaki(0), KonSaveDayAdd)
                If IsNothing(strMakeInsSql) = False Then
                    pro_clsDb.fncDbExec(strMakeInsSql, "", Nothing, 1, 10)
                End If

                subPrgrsBarEnd()
            End If

            ' Reached only when every step succeeded. Finally uses it to decide whether the backup
            ' file can be removed.
            bolReturn = True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        Finally
            ' On failure the backup file is kept.
            If bolReturn Then
                'バックアップ削除
                subFileDel(backupFileNm)
            End If

            ' Re-enabling the controls and closing the progress bar happen on both success and
            ' failure.
            subCtrlAllEnabled()
            subPrgrsBarEnd()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 紐付け先の献立日に該当する献立が存在すればDEL-INS文を作成する
    ''' </summary>
    ''' <param name="prm_strDbConnFrom"></param>
    ''' <param name="prm_save_days"></param>
    ''' <remarks></remarks>
    Private Function fncGetMakeInsSql(ByVal prm_strDbConnFrom As String, ByRef prm_save_days() As srtKonSaveDays) As String()
        ' Builds the full reuse SQL batch. Each source T_献立予定 row is mapped to a destination date,
        ' kept if it falls inside the destination range, and turned into statements by the
        ' selected overwrite mode. Each menu written is recorded in prm_save_days. Food-master
        ' statements are then appended, and the array is rotated so they come first. Returns
        ' Nothing when no statement was produced.
        Dim srtKonKeyFrom As srtKonPKeyInfo
        Dim returnStr() As String = Nothing

        Try
            Dim strMakeInsSql() As String = Nothing
            Dim intMakeInsSqlIdx As Integer = -1
            Dim strKonPKeyAry() As String = Nothing
            Dim srtSaveDayIdx As Integer = -1

            ' dt_calen collects the calendar rows of every month in the destination range, so
            ' fncGetWeekKind can classify any candidate date.
            Dim dt_calen As New DataTable
            Dim dt_saki As DataTable = Nothing
            ' Number of calendar months the destination range touches. A difference of 2 months
            ' gives 3, so the From month and the next two are loaded.
            Dim allMonthCnt As Integer = pro_clsDate.fncGetDateDiff(uscKonDtFTSaki.Prp_FromDate.ToString("yyyyMMdd"), _
                                                     uscKonDtFTSaki.Prp_ToDate.ToString("yyyyMMdd"), clsEnum.e_date_term.month) + 1

            'カレンダーのカラムを定義
            dt_calen.Columns.Add("年月日", GetType(String))
            dt_calen.Columns.Add("日", GetType(String))
            dt_calen.Columns.Add("曜日名", GetType(String))
            dt_calen.Columns.Add("曜日種別", GetType(clsEnum.e_week_kind))

            ' Each pass loads one month into dt_calen. The next month is computed as From plus
            ' MonIdx months rather than by stepping wkDate, so every month is counted from the
            ' same start.
            Dim wkDate As String = uscKonDtFTSaki.Prp_FromDate.ToString("yyyyMM")
            For MonIdx As Integer = 1 To allMonthCnt
                'カレンダーから対象月のデータ取得
                dt_saki = pro_clsDate.fncGetCalenDt(wkDate, True, True)

                wkDate = DateAdd(DateInterval.Month, MonIdx, uscKonDtFTSaki.Prp_FromDate).ToString("yyyyMM")

                'dt_calen に dt_saki をマージする。
                For DtIdx As Integer = 0 To dt_saki.Rows.Count - 1
                    ' Only the first four columns are copied, in the order defined above.
                    dt_calen.Rows.Add(dt_saki.Rows(DtIdx).Item(0), dt_saki.Rows(DtIdx).Item(1), dt_saki.Rows(DtIdx).Item(2), dt_saki.Rows(DtIdx).Item(3))
                Next
            Next

            'KeyInfo 初期化
            With srtKonKeyFrom
                .Sisetu = 0
                .ShokushuKb = 0
                .Eda = 0
                .KonYmd = ""
            End With

            ' Dates are shifted only when the destination From differs from the source From;
            ' otherwise each menu keeps its own date.
            Dim bolDayShift As Boolean = Not (uscKonDtFTMoto.Prp_FromDate.ToString("yyyyMMdd") = uscKonDtFTSaki.Prp_FromDate.ToString("yyyyMMdd"))
            Dim dateWk As String = ""
            ' Ascending 献立日 order matters when shifting, because menus are laid onto consecutive
            ' weekdays in this order.
            Dim sqlWk As String = "SELECT * FROM T_献立予定 " & _
                   "ORDER BY 献立日 " & Environment.NewLine

            Using l_dt As DataTable = _
                    pro_clsDb.fncGetQueryData(sqlWk, prm_strDbConnFrom)

                ' Progress counts one step per source row plus one for the food-master phase.
                subPrgrsBarStart(pro_conProgBarMsgBef2, l_dt.Rows.Count + 1, 0)

                For ldtIdx As Integer = 0 To l_dt.Rows.Count - 1
                    ' 開始日を変更する場合は平日のみに割り当てる
                    If bolDayShift Then
                        ' When shifting, the first row starts at the destination From and each
                        ' later row at the day after the previous one. The loop below then skips
                        ' days whose calendar kind is not weekday. With a Friday start and
                        ' Saturday and Sunday marked non-weekday, three rows land on Friday,
                        ' Monday and Tuesday.
                        If ldtIdx = 0 Then
                            dateWk = uscKonDtFTSaki.Prp_FromDate.ToString("yyyyMMdd")
                        Else
                            dateWk = pro_clsDate.fncCnvDateTime(dateWk).AddDays(1).ToString("yyyyMMdd")
                        End If

                        ' yyyyMMdd text compares in date order, so this string test stops the
                        ' search once it passes the destination To date.
                        Do While dateWk <= uscKonDtFTSaki.Prp_ToDate.ToString("yyyyMMdd")
                            If pro_clsDate.fncGetWeekKind(dt_calen, dateWk) <> clsEnum.e_week_kind.weekday Then
                                dateWk = pro_clsDate.fncCnvDateTime(dateWk).AddDays(1).ToString("yyyyMMdd")
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        ' Without shifting, the destination day is the source 献立日 itself.
                        dateWk = CStr(l_dt.Rows(ldtIdx).Item("献立日"))
                    End If

                    ' Rows whose destination date falls outside the destination range are skipped
                    ' and not recorded. This includes shifted rows that ran past To.
                    If pro_clsDate.fncSetYmdSlash(dateWk, True) >= uscKonDtFTSaki.Prp_FromDate AndAlso _
                        pro_clsDate.fncSetYmdSlash(dateWk, True) <= uscKonDtFTSaki.Prp_ToDate Then
                        ' 2015/11/30 再利用元の献立になるオジェクト
                        With srtKonKeyFrom
                            ' srtKonKeyFrom keeps the key of the last row processed in range.
                            ' After the loop it is the key passed to subMakeDelInsSqlUwagaki.
                            .Sisetu = l_dt.Rows(ldtIdx).Item("施設番号")
                            .TimeKb = l_dt.Rows(ldtIdx).Item("時間区分")
                            .ShokushuKb = l_dt.Rows(ldtIdx).Item("食種区分")
                            .Eda = l_dt.Rows(ldtIdx).Item("献立枝番")
                            .KonYmd = l_dt.Rows(ldtIdx).Item("献立日")
                        End With
                        ' 2015/11/30 再利用先の献立になるオジェクト
                        Dim srtKonKeyTo As srtKonPKeyInfo
                        ' Destination key: the chosen facility and branch, the time division and
                        ' meal type from pro_srtPrmkey, and the mapped date.
                        With srtKonKeyTo
                            .Sisetu = uscSisetuSaki.Prp_SelectedValue
                            .TimeKb = pro_srtPrmkey.time_div
                            .ShokushuKb = pro_srtPrmkey.shokusyu_kbn
                            .Eda = uscEdaSaki.Prp_SelectedValue
                            .KonYmd = dateWk
                        End With

                        ' 2015/11/20 再利用先（＝T_献立予定）の対象を献立のキー毎取得
                        ReDim strKonPKeyAry(4)
                        ' strKonPKeyAry holds the destination key as text, in the same five-part
                        ' order.
                        strKonPKeyAry(0) = CStr(srtKonKeyTo.Sisetu)
                        strKonPKeyAry(1) = CStr(srtKonKeyTo.TimeKb)
                        strKonPKeyAry(2) = CStr(srtKonKeyTo.ShokushuKb)
                        strKonPKeyAry(3) = CStr(srtKonKeyTo.Eda)
                        strKonPKeyAry(4) = srtKonKeyTo.KonYmd

                        Dim kaki_fg As Boolean = False  ' 書き込んだらTrue
                        ' Overwrite mode 0 writes only where the destination menu is missing or
                        ' has no dishes. Mode 1 always replaces the menu. Mode 2 writes nothing,
                        ' so the day is not recorded.
                        Select Case uscUwagaki.Prp_BtnSelectedIdx
                            Case 0
                                kaki_fg = fncMakeInsOnlySql(prm_strDbConnFrom, srtKonKeyFrom, srtKonKeyTo, _
                                                            strKonPKeyAry, strMakeInsSql, intMakeInsSqlIdx)

                            Case 1
                                subMakeDelInsSql(prm_strDbConnFrom, srtKonKeyFrom, srtKonKeyTo, _
                                                 strKonPKeyAry, strMakeInsSql, intMakeInsSqlIdx)
                                ' subMakeDelInsSql returns no result, so mode 1 marks the day as
                                ' written here. Without this the day would not reach prm_save_days
                                ' and its quantities would not be recalculated.
                                kaki_fg = True  ' 書込み済にしておかないと日付が取れない
                            Case 2

                        End Select

                        ' ReDim Preserve grows the array by one element per written menu.
                        If kaki_fg Then
                            srtSaveDayIdx = srtSaveDayIdx + 1
                            ReDim Preserve prm_save_days(srtSaveDayIdx)

                            ' The source date is read from the row and the destination date from
                            ' dateWk.
                            prm_save_days(srtSaveDayIdx).KonYmdFrom = l_dt.Rows(ldtIdx).Item("献立日")
                            prm_save_days(srtSaveDayIdx).KonYmdSaki = dateWk

                        End If
                    End If

                    subPrgrsbarCountUp()
                Next

            End Using

            ' Index of the first food-master statement; everything below it in strMakeInsSql is
            ' menu SQL. With 5 menu statements, intSaveIdx is 5.
            Dim intSaveIdx As Integer = intMakeInsSqlIdx + 1

            '食品マスタの差分
            If IsNothing(prm_save_days) = False Then
                ' Food-master statements are added only if some menu was written. Mode 0 adds
                ' masters for foods that are missing; mode 1 replaces masters for the foods used.
                Select Case uscUwagakiShn.Prp_BtnSelectedIdx
                    Case 0
                        ' With menu overwrite mode 1 the food query has no date filter. With mode
                        ' 0 it runs once per recorded source day.
                        Dim sqlWk2 As String = ""

                        ' 2015/07/20
                        ' 食品が存在しなかった場合
                        ' 複合食品が存在していれば、その構成食品も存在しない場合、複合食品も追加されない事象に対処
                        If uscUwagaki.Prp_BtnSelectedIdx = 1 Then
                            ' ＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
                            ' T_献立予定食品と紐付く食品マスタを取得
                            '
                            '　複合食品の場合はM_食品の食品キーに変換して取得
                            ' 抽出条件は処理日に関係なく全て対象
                            ' ＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
                            sqlWk2 = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " & _
                                     "INNER JOIN T_献立予定食品 KS ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & _
                                     "UNION ALL " & _
                                     "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " & _
                                     "  INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番 " & _
                                     "  FROM M_複合食品 F INNER JOIN T_献立予定食品 K ON K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番 = F.食品枝番) KS ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番 " & _
                                     "ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "

                            '「献立日」反映無し
                            subMakeDelInsSqlMitouroku(prm_strDbConnFrom, strMakeInsSql, intMakeInsSqlIdx, sqlWk2, True)

                        ElseIf uscUwagaki.Prp_BtnSelectedIdx = 0 Then

                            ' 保有構成食品数分配列
                            Dim shnGunAry() As srtShnKeyInfo = Nothing
                            ' shnGunAry accumulates distinct food keys over all days. intShnCnt is
                            ' its last index and is -1 while the array is empty.
                            Dim intShnCnt As Integer = -1

                            ' １）未登録のみの場合
                            For inyPm As Integer = LBound(prm_save_days) To UBound(prm_save_days)
                                ' すでに拾った食品と同一の場合、拾わない。
                                ' ＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
                                ' T_献立予定食品と紐付く食品マスタを取得
                                '　全体をM_食品とし、複合の場合は食品キーでM_食品に変換する
                                ' 抽出条件は処理日毎に行う
                                ' ＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
                                sqlWk2 = "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " & _
                                         "INNER JOIN T_献立予定食品 KS ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番 = SH.食品枝番 AND KS.献立日='{0}' " & _
                                         "UNION ALL " & _
                                         "SELECT DISTINCT SH.食品群, SH.食品コード, SH.食品枝番 FROM M_食品 AS SH " & _
                                         "  INNER JOIN (SELECT 構成食品群,構成食品コード,構成食品枝番 " & _
                                         "  FROM M_複合食品 F INNER JOIN T_献立予定食品 K ON K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番 = F.食品枝番 AND K.献立日='{0}' ) KS ON KS.構成食品群=SH.食品群 AND KS.構成食品コード=SH.食品コード AND KS.構成食品枝番 = SH.食品枝番 " & _
                                         "ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "

                                ' The source date fills both {0} placeholders, so the query lists
                                ' the day's direct foods and the constituent foods of its
                                ' composite foods.
                                sqlWk2 = String.Format(sqlWk2, pro_clsDb.fncStzSql(prm_save_days(inyPm).KonYmdFrom))

                                ' These queries run against the source database.
                                Using l_dt As DataTable = _
                                        pro_clsDb.fncGetQueryData(sqlWk2, prm_strDbConnFrom)
                                    If l_dt.Rows.Count > 0 Then
                                        For ldtFkuLpIdx As Integer = 0 To l_dt.Rows.Count - 1
                                            Dim bolSetFlg As Boolean = False

                                            ' Linear search against the keys already collected. A
                                            ' match means the food came back for an earlier day or
                                            ' from the other half of the UNION ALL.
                                            If IsNothing(shnGunAry) = False Then
                                                For shnGunIdx As Integer = LBound(shnGunAry) To UBound(shnGunAry)
                                                    If l_dt.Rows(ldtFkuLpIdx).Item(0) = shnGunAry(shnGunIdx).shnGun _
                                                   AndAlso l_dt.Rows(ldtFkuLpIdx).Item(1) = shnGunAry(shnGunIdx).shnCode _
                                                   AndAlso l_dt.Rows(ldtFkuLpIdx).Item(2) = shnGunAry(shnGunIdx).shnEda Then
                                                        bolSetFlg = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            ' New keys are appended, growing the array by one
                                            ' element.
                                            If bolSetFlg = False Then
                                                intShnCnt = intShnCnt + 1
                                                ReDim Preserve shnGunAry(intShnCnt)
                                                shnGunAry(intShnCnt).shnGun = l_dt.Rows(ldtFkuLpIdx).Item(0)
                                                shnGunAry(intShnCnt).shnCode = l_dt.Rows(ldtFkuLpIdx).Item(1)
                                                shnGunAry(intShnCnt).shnEda = l_dt.Rows(ldtFkuLpIdx).Item(2)
                                            End If
                                        Next
                                    End If
                                End Using
                            Next
                            ' Nothing is built when no food was found for any day.
                            If IsNothing(shnGunAry) = False Then
                                '「献立日」反映無し
                                subMakeDelInsSqlMitouroku(prm_strDbConnFrom, strMakeInsSql, intMakeInsSqlIdx, shnGunAry, True)
                            End If
                        End If

                        ' The master-update statements for the unit and order checkboxes follow
                        ' the master inserts in both modes.
                        subGetShnMstUpdSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, strMakeInsSql, intMakeInsSqlIdx)
                    ' Mode 1 takes facility, time division, meal type and branch from the last
                    ' in-range source row, and the dates from the recorded source days.
                    Case 1
                        ' 食品マスタの差分を登録するが、登録済のものを上書きする
                        subMakeDelInsSqlUwagaki(prm_strDbConnFrom, _
                                                srtKonKeyFrom, prm_save_days, _
                                                strMakeInsSql, intMakeInsSqlIdx)
                        subGetShnMstUpdSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, strMakeInsSql, intMakeInsSqlIdx)
                End Select
            End If

            subPrgrsbarCountUp()

            ' 食品マスタのSQLを献立のSQLより先に並べる
            If intMakeInsSqlIdx >= 0 Then
                ' The result has the same length but is rotated: statements from intSaveIdx
                ' onwards move to the front and the menu statements follow. Example: 5 menu and 3
                ' food statements (length 8) put food at 0 to 2 and menu at 3 to 7.
                ReDim returnStr(intMakeInsSqlIdx)
                For strg_idx As Integer = intSaveIdx To strMakeInsSql.Length - 1
                    returnStr(strg_idx - intSaveIdx) = strMakeInsSql(strg_idx)
                Next
                ' intMoveIdx is the number of food statements, which is also the first free slot
                ' after them; here 8 - 5 = 3.
                Dim intMoveIdx As Integer = strMakeInsSql.Length - intSaveIdx
                For smt_idx As Integer = 0 To intSaveIdx - 1
                    returnStr(intMoveIdx + smt_idx) = strMakeInsSql(smt_idx)
                Next
            Else
                ' With no statements at all the result is Nothing, which subOverExec checks before
                ' executing.
                returnStr = Nothing
            End If

            subPrgrsBarEnd()

            ' A new bar with the standard message replaces the one used while building.
            subPrgrsBarStart(pro_conProgBarMsg, 0, 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

        Return returnStr

    End Function

    ''' <summary>
    ''' Builds the five-column key condition, and the optional prefix qualifies each column. With
    ''' "KS." and key 1, 2, 3, 0, the result starts "KS.施設番号 = 1 AND KS.時間区分 = 2 AND KS.食種区分 = 3 AND
    ''' KS.献立枝番 = 0". The date passes through fncStzSql and is quoted; the other parts are integers.
    ''' </summary>
    Private Function fncGetBaseWhere(ByVal prm_srtKonKey As srtKonPKeyInfo, Optional ByVal prm_strAsTblNm As String = "") As String
        Dim returnStr As String = ""

        returnStr = "{0}施設番号 = {1} AND {0}時間区分 = {2} AND {0}食種区分 = {3} AND {0}献立枝番 = {4} AND {0}献立日 = '{5}' "

        returnStr = String.Format(returnStr, prm_strAsTblNm, _
                                  prm_srtKonKey.Sisetu, _
                                  prm_srtKonKey.TimeKb, _
                                  prm_srtKonKey.ShokushuKb, _
                                  prm_srtKonKey.Eda, _
                                  pro_clsDb.fncStzSql(prm_srtKonKey.KonYmd))

        Return returnStr
    End Function

    ''' <summary>
    ''' Numbers are written with the invariant culture, so the decimal separator in the SQL text is
    ''' always "." whatever the machine's regional settings.
    ''' </summary>
    Private Function fncSqlNum(ByVal prm_objVal As Object) As String
        Return Convert.ToDecimal(prm_objVal).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    '''  再利用元と先の条件を元献立の日付で分ける版
    ''' </summary>
    ''' <param name="prm_strDbConnFrom"></param>
    ''' <param name="prm_srtKonKeyFrom"></param>
    ''' <param name="prm_srtKonKeyTo"></param>
    ''' <param name="prm_strKonPKeyToAry"></param>
    ''' <param name="prm_strSql"></param>
    ''' <param name="prm_intSqlIdx"></param>
    ''' <remarks></remarks>
    Private Sub subMakeDelInsSql(ByVal prm_strDbConnFrom As String, _
                            ByVal prm_srtKonKeyFrom As srtKonPKeyInfo, _
                            ByVal prm_srtKonKeyTo As srtKonPKeyInfo, _
                            ByVal prm_strKonPKeyToAry() As String, _
                            ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)
        ' Replace mode for one menu: the destination's foods, dishes and menu are removed and the
        ' source rows are inserted under the destination key. The food table is handled first,
        ' then dishes, then the menu.
        Try
            Dim strKonPKeyWhere As String
            Dim strKonPKeyToWhere As String
            Dim strDelSql As String
            Dim strAnyKonWhere As String        ' 任意のWhere文

            ' The source condition carries a leading WHERE because the insert builders place it
            ' straight after their table name. The destination condition is used after an existing
            ' WHERE.
            strKonPKeyWhere = "WHERE " & fncGetBaseWhere(prm_srtKonKeyFrom)
            strKonPKeyToWhere = fncGetBaseWhere(prm_srtKonKeyTo)

            strAnyKonWhere = strKonPKeyWhere

            ' 削除するテーブル名
            Dim strDelKonTblNm As String = ""
            strDelSql = "DELETE FROM {0} WHERE {1} "

            strDelKonTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konyti_shn)).TblName

            ' 2015/11/25 移動先に存在し、移動元に存在しない場合のデータ保持する為の処理
            ' UPDATE文で食品テーブルを論理削除する
            prm_intSqlIdx = prm_intSqlIdx + 1
            ' Destination foods with 発注登録区分 pickup are kept as logically deleted rows. Their 連番 is
            ' raised by 10000, moving them away from the 連番 values the copied rows bring from the
            ' source.
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format( _
            "UPDATE {0} SET ステータス={1}, 連番=連番+10000 WHERE {2} ", _
            strDelKonTblNm, Integer.Parse(clsEnum.e_konshn_sts.del), strKonPKeyToWhere)
            prm_strSql(prm_intSqlIdx) += "AND 発注登録区分 = " & Integer.Parse(clsEnum.e_hac_toroku_kbn.pickup)

            ' 論理削除以外のデータを物理削除する
            prm_intSqlIdx = prm_intSqlIdx + 1
            ' This delete must run after the UPDATE above. It removes every row not in delete
            ' status, so the rows just marked survive.
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelKonTblNm, strKonPKeyToWhere)
            prm_strSql(prm_intSqlIdx) += String.Format("AND ステータス<>{0}", Integer.Parse(clsEnum.e_konshn_sts.del))   ' DEL以外

            ' Source food rows are inserted straight after the destination rows are cleared.
            subGetInsSqlKonShn(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strAnyKonWhere)
            ' 料理テーブルをDEL-INS
            strDelKonTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konyti_ryo)).TblName
            prm_intSqlIdx = prm_intSqlIdx + 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelKonTblNm, strKonPKeyToWhere)

            subGetInsSqlKonRyo(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strAnyKonWhere)

            ' 献立を追加するSQL文
            strDelKonTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.t_konyti)).TblName
            prm_intSqlIdx = prm_intSqlIdx + 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = String.Format(strDelSql, strDelKonTblNm, strKonPKeyToWhere)

            ' The menu row is inserted last, using the source condition that includes WHERE.
            subGetInsSqlKon(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strKonPKeyWhere)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 再利用先の献立データがない場合、採用されるInsertSql
    ''' </summary>
    ''' <param name="prm_srtKonKeyFrom"></param>
    ''' <param name="prm_srtKonKeyTo"></param>
    ''' <param name="prm_strKonPKeyToAry"></param>
    ''' <param name="prm_strSql"></param>
    ''' <param name="prm_intSqlIdx"></param>
    ''' <remarks></remarks>
    Private Function fncMakeInsOnlySql(ByVal prm_strDbConnFrom As String, ByVal prm_srtKonKeyFrom As srtKonPKeyInfo, _
        ByVal prm_srtKonKeyTo As srtKonPKeyInfo, _
        ByVal prm_strKonPKeyToAry() As String, _
        ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer) As Boolean

        ' Insert-only mode. It returns True and appends statements only when the destination has
        ' no menu row, or has one with 料理数 0. An existing menu with dishes is left unchanged and
        ' the function returns False.
        fncMakeInsOnlySql = False
        Try
            Dim strKonPKeyWhere As String
            Dim strKonPKeyToWhere As String
            Dim strAnyKonWhere As String        ' 任意のWhere文

            ' The destination condition checks whether a menu exists; the source condition selects
            ' what to copy.
            strKonPKeyWhere = "WHERE " & fncGetBaseWhere(prm_srtKonKeyFrom)
            strKonPKeyToWhere = fncGetBaseWhere(prm_srtKonKeyTo)

            ' 削除するSQL文
            Dim strDelKonTblNm As String = "DELETE FROM {0} WHERE {1} "

            strAnyKonWhere = strKonPKeyWhere

            Dim bolDelFlg As Boolean = False    '削除を行ったかフラグ
            ' 2015/11/19 データがない場合は紐づけを行う
            ' 2015/11/19 料理数 の合計が０の場合も紐づけを行う
            Dim bolSaveDaysSkip As Boolean = False

            ' 2015/12/04
            ' 食品マスタの追加だけされても困るため
            ' 料理数が無く、レコードだけがある場合については全てのテーブルを無条件に置き換える
            Using l_dt As DataTable = _
                    pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_kon1, "", strKonPKeyToWhere, "", "", "")
                ' No row means there is nothing to replace. A row with 料理数 0 counts as empty, but
                ' its T_献立予定 row must be deleted before the insert.
                If l_dt.Rows.Count = 0 Then
                    bolSaveDaysSkip = True
                ElseIf l_dt.Rows(0)("料理数") = 0 Then
                    bolSaveDaysSkip = True
                    bolDelFlg = True
                End If

            End Using

            ' Here the insert order is menu, dishes, then foods.
            If bolSaveDaysSkip Then
                fncMakeInsOnlySql = True

                If bolDelFlg Then
                    ' 献立テーブルをDELETEとする
                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)
                    ' Only the T_献立予定 row is deleted here.
                    prm_strSql(prm_intSqlIdx) = String.Format(strDelKonTblNm, "T_献立予定", strKonPKeyToWhere)
                End If

                ' 献立を追加するSQL文
                subGetInsSqlKon(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strKonPKeyWhere)

                ' 料理を追加するSQL文
                subGetInsSqlKonRyo(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strAnyKonWhere)

                ' 食品を追加するSQL文
                subGetInsSqlKonShn(prm_strDbConnFrom, prm_srtKonKeyTo, prm_strSql, prm_intSqlIdx, strAnyKonWhere)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 再利用元の献立で使用している食品マスタ・複合食品・食品成分のDEL-INS SQL文の生成
    ''' </summary>
    ''' <param name="prm_strDbConnFrom"></param>
    ''' <param name="prm_srtKonKeyFrom"></param>
    ''' <param name="prm_strSaveDays"></param>
    ''' <param name="prm_strSql"></param>
    ''' <param name="prm_intSqlIdx"></param>
    ''' <remarks></remarks>
    Private Sub subMakeDelInsSqlUwagaki(ByVal prm_strDbConnFrom As String, ByVal prm_srtKonKeyFrom As srtKonPKeyInfo, _
                                            ByVal prm_strSaveDays() As srtKonSaveDays, _
                                            ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)
        ' Overwrite-master mode. For all foods used by the source menus on the recorded days, it
        ' replaces their M_食品, M_複合食品 and M_食品成分 rows with the source versions, then saves the
        ' food keys to a work table. Each table gets a delete batch from subGetDelSqlSelKey
        ' followed by an insert batch from fncGetInsSqlAnyTbl.
        Try

            Dim strTmpKonPKeyWhere As String = ""
            Dim strKonPKeyWhere As String       ' 再利用元献立の条件

            ' 元の献立キー情報での条件
            strTmpKonPKeyWhere = " 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} "
            ' Source key without the date; the dates go into an IN list built below.
            strTmpKonPKeyWhere = String.Format(strTmpKonPKeyWhere, prm_srtKonKeyFrom.Sisetu, _
                                                prm_srtKonKeyFrom.TimeKb, _
                                                prm_srtKonKeyFrom.ShokushuKb, _
                                                prm_srtKonKeyFrom.Eda)

            ' Appends every recorded source day: two days give " AND 献立日 IN ('a' , 'b')". The
            ' caller passes only a non-Nothing array, so the list always has at least one entry.
            For i_idx As Integer = LBound(prm_strSaveDays) To UBound(prm_strSaveDays)
                If i_idx = LBound(prm_strSaveDays) Then
                    strTmpKonPKeyWhere = strTmpKonPKeyWhere & " AND 献立日 IN ("
                Else
                    strTmpKonPKeyWhere = strTmpKonPKeyWhere & " , "
                End If
                strTmpKonPKeyWhere = strTmpKonPKeyWhere & "'" & pro_clsDb.fncStzSql(prm_strSaveDays(i_idx).KonYmdFrom) & "'"
            Next
            strTmpKonPKeyWhere = strTmpKonPKeyWhere & ")"

            strKonPKeyWhere = strTmpKonPKeyWhere

            Dim strInsWhere As String = ""      ' 追加対象の抽出条件
            Dim strTblNm As String = ""
            Dim strDelSql As String = "DELETE FROM {0} {1} "

            ' 献立補助情報の食品群、食品コード、食品枝番で結合する条件
            ' 複合食品テーブル抽出に使用
            Dim strShnKonSeiWhere As String = ""
            ' Join template in which {0} is the alias of the table being filtered and {1} is the
            ' source-menu condition.
            strShnKonSeiWhere = "INNER JOIN (SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立予定食品 "
            strShnKonSeiWhere = strShnKonSeiWhere & "           WHERE ({1}) ) KS "
            strShnKonSeiWhere = strShnKonSeiWhere & "ON KS.食品群={0}.食品群 AND KS.食品コード={0}.食品コード AND KS.食品枝番={0}.食品枝番 "

            ' 食品テーブル抽出に使用する条件
            Dim strShnWhere As String = ""
            strShnWhere = "INNER JOIN ("
            strShnWhere = strShnWhere & "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
            strShnWhere = strShnWhere & "    FROM T_献立予定食品 "
            strShnWhere = strShnWhere & "    WHERE ({1}) "
            strShnWhere = strShnWhere & ") KS "
            strShnWhere = strShnWhere & "ON  {0}.食品群 = KS.食品群  "
            strShnWhere = strShnWhere & "AND {0}.食品コード = KS.食品コード "
            strShnWhere = strShnWhere & "AND {0}.食品枝番 = KS.食品枝番 "

            '-------------------------------------------
            ' ★　食品テーブルの削除Ins用sql文の生成
            '-------------------------------------------
            strTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn)).TblName

            ' 献立で使用している食品のキーを抽出
            Dim strShnKey As String = ""
            ' Keys of the foods the source menus use directly; this drives the composite-food
            ' delete.
            strShnKey = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立予定食品 KS WHERE {0} "
            strShnKey = String.Format(strShnKey, strTmpKonPKeyWhere)

            ' 献立で使用している食品と複合食品の構成食品のキーを抽出
            Dim strShnFukugo As String = ""
            ' Keys of the foods used directly plus the constituent foods of composite foods used.
            ' This drives the M_食品 delete, so constituents are covered too.
            strShnFukugo = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM T_献立予定食品 KS WHERE {0} "
            strShnFukugo = strShnFukugo & "UNION ALL "
            strShnFukugo = strShnFukugo & "SELECT DISTINCT 構成食品群,構成食品コード,構成食品枝番 FROM M_複合食品 F "
            strShnFukugo = strShnFukugo & "INNER JOIN T_献立予定食品 K "
            strShnFukugo = strShnFukugo & "   ON (K.食品群=F.食品群 AND K.食品コード=F.食品コード AND K.食品枝番=F.食品枝番 AND {0} )"
            strShnFukugo = String.Format(strShnFukugo, strKonPKeyWhere)

            ' ★M_食品の行単位DEL- INS Sql文
            subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn, strShnFukugo, prm_strSql, prm_intSqlIdx)

            ' Join conditions for M_食品 and M_複合食品, combined by fncGetShnFukuJoinSql. The same text
            ' is later saved to the work table.
            Dim strShnMst As String = String.Format(strShnWhere, "M_食品", strKonPKeyWhere)
            Dim strShnFukuMst As String = String.Format(strShnWhere, "M_複合食品", strKonPKeyWhere)
            Dim strShn As String = fncGetShnFukuJoinSql(strShnMst, strShnFukuMst)

            ' Inserts M_食品 rows read from the source connection into pro_strDbConn, using the
            ' combined join.
            fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, clsEnum.e_tblId.m_shn, prm_strSql, prm_intSqlIdx, strShn, False, "")

            '-------------------------------------------
            ' ★　M_複合食品Sql
            '-------------------------------------------
            strTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn_fukugo)).TblName
            ' ★M_複合食品の行単位DEL- INS Sql文
            subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_fukugo, strShnKey, prm_strSql, prm_intSqlIdx)

            ' Composite-food rows are inserted for the foods the source menus use, joined through
            ' alias A.
            strInsWhere = String.Format(strShnKonSeiWhere, "A", strTmpKonPKeyWhere)
            fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, clsEnum.e_tblId.m_shn_fukugo, prm_strSql, prm_intSqlIdx, strInsWhere, False, "")

            '-------------------------------------------
            ' ★　M_食品成分Sql文生成
            '-------------------------------------------
            strTblNm = pro_srtTblAry(fncGetTblAryIdx(clsEnum.e_tblId.m_shn_sei)).TblName
            ' 食品成分テーブル（M_食品成分）のSelect文の抽出条件（Where）を生成
            Dim strShnSeiK As String = ""
            ' Component keys of all foods used, directly or as constituents of composite foods.
            ' They are wrapped in W so that DISTINCT applies across both halves of the UNION ALL.
            strShnSeiK = "SELECT DISTINCT 食品成分群, 食品成分コード, 食品成分枝番 "
            strShnSeiK = strShnSeiK & "FROM (  "
            strShnSeiK = strShnSeiK & "     SELECT  食品成分群, 食品成分コード, 食品成分枝番 FROM M_食品 "
            strShnSeiK = strShnSeiK & "     INNER JOIN T_献立予定食品 S ON S.食品群 = M_食品.食品群 AND S.食品コード = M_食品.食品コード AND S.食品枝番 = M_食品.食品枝番 "
            strShnSeiK = strShnSeiK & "     WHERE ({0}) "
            strShnSeiK = strShnSeiK & "     UNION ALL "
            strShnSeiK = strShnSeiK & "     SELECT SH.食品成分群, SH.食品成分コード, SH.食品成分枝番 FROM M_複合食品 "
            strShnSeiK = strShnSeiK & "     INNER JOIN T_献立予定食品 S ON S.食品群 = M_複合食品.食品群 AND S.食品コード = M_複合食品.食品コード AND S.食品枝番 = M_複合食品.食品枝番 "
            strShnSeiK = strShnSeiK & "     INNER JOIN M_食品 SH ON SH.食品群 = M_複合食品.構成食品群 AND SH.食品コード = M_複合食品.構成食品コード AND SH.食品枝番 = M_複合食品.構成食品枝番 "
            strShnSeiK = strShnSeiK & "     WHERE ({0})"
            strShnSeiK = strShnSeiK & "     ) W "
            strShnSeiK = String.Format(strShnSeiK, strKonPKeyWhere.Replace("KS.", "S."))

            ' ★M_食品成分の行単位DEL-INS Sql文
            subGetDelSqlSelKey(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_sei, strShnSeiK, prm_strSql, prm_intSqlIdx)

            ' 食品成分の結合抽出条件を生成
            Dim strShnSeiKmuKonToDistinct As String = ""
            ' Reuses the component-key query as a join on alias A for the insert.
            strShnSeiKmuKonToDistinct = "INNER JOIN (" & strShnSeiK & "  ) SH "
            strShnSeiKmuKonToDistinct = strShnSeiKmuKonToDistinct & "ON A.食品成分群 = SH.食品成分群 AND A.食品成分コード = SH.食品成分コード AND A.食品成分枝番 = SH.食品成分枝番 "

            strInsWhere = String.Format(strShnSeiKmuKonToDistinct, strKonPKeyWhere)

            ' ★M_食品成分の行単位DEL- INS Sql文
            fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, clsEnum.e_tblId.m_shn_sei, prm_strSql, prm_intSqlIdx, strInsWhere, False, "")

            ' 食品のキーをワークテーブルにセーブ
            strKonPKeyWhere = strShn
            ' strKonPKeyWhere is reused to carry the food join text for the work-table save.
            subInsShnWkTblKeyInf(prm_strDbConnFrom, strKonPKeyWhere)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one INSERT per source menu row selected by prm_strMotoWhere. Each INSERT writes the
    ''' destination key, the source 料理数, the image file, 実施フラグ and pri_UserInfo. prm_strMotoWhere
    ''' must start with WHERE or be empty.
    ''' </summary>
    Private Sub subGetInsSqlKon(ByVal prm_strDbConnFrom As String, _
        ByVal prm_srtKonKeyTo As srtKonPKeyInfo, _
         ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer, _
Optional ByVal prm_strMotoWhere As String = "")
        Try
            Dim strKeyComment As String

            Dim strKonInsBef As String
            Dim strKonInsSql As String

            ' The destination key becomes literal SELECT columns, each aliased with its target
            ' column name.
            strKeyComment = "{0} [施設番号],{1} [時間区分],{2} [食種区分],{3} [献立枝番],'{4}' [献立日] "
            strKeyComment = String.Format(strKeyComment, _
                                            prm_srtKonKeyTo.Sisetu, _
                                             prm_srtKonKeyTo.TimeKb, _
                                             prm_srtKonKeyTo.ShokushuKb, _
                                             prm_srtKonKeyTo.Eda, _
                                             pro_clsDb.fncStzSql(prm_srtKonKeyTo.KonYmd))

            ' 献立を追加するSQL文
            strKonInsBef = "INSERT INTO T_献立予定 "
            ' The INSERT has no column list, so the SELECT must list values in T_献立予定's column
            ' order; pri_UserInfo supplies the last two.
            strKonInsBef = strKonInsBef & "SELECT " & strKeyComment
            strKonInsBef = strKonInsBef & ", {0}  [料理数]" & Environment.NewLine
            strKonInsBef = strKonInsBef & ",'{1}' [イメージファイル]" & Environment.NewLine
            strKonInsBef = strKonInsBef & ", {2}  [実施フラグ]" & Environment.NewLine
            ' pri_UserInfo already starts with a comma and has its braces doubled, so it passes
            ' through the String.Format below unchanged.
            strKonInsBef = strKonInsBef & pri_UserInfo

            ' イメージファイルは再利用元と再利用先のシリアルが同じ場合のみ保持する
            Dim aImage As String = ""
            Dim cImage As String = ""

            ' An empty prm_strMotoWhere would copy every T_献立予定 row of the source.
            strKonInsSql = "SELECT * FROM T_献立予定 {0}"

            strKonInsSql = String.Format(strKonInsSql, prm_strMotoWhere)

            Using l_dt As DataTable = _
                                pro_clsDb.fncGetQueryData(strKonInsSql, prm_strDbConnFrom)

                For row As Integer = 0 To l_dt.Rows.Count - 1
                    With l_dt.Rows(row)
                        ' The image file is copied only when this database's serial matches the
                        ' source's; otherwise it is blanked.
                        If pro_strMySerialNo = pro_strRcyMotoSerialNo Then
                            cImage = pro_clsDb.fncStzSql(.Item("イメージファイル"))
                        Else
                            cImage = ""
                        End If

                        ' CInt(CBool(...)) writes False as 0 and True as -1.
                        aImage = String.Format(strKonInsBef, _
                                    fncSqlNum(.Item("料理数")), _
                                    cImage, _
                                    CInt(CBool(.Item("実施フラグ"))))
                    End With

                    ' Each statement is appended at the next index, and prm_intSqlIdx ends as the
                    ' last filled index; every builder here follows this pattern.
                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)

                    prm_strSql(prm_intSqlIdx) = aImage
                Next

            End Using


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' Builds one INSERT per source dish row, keyed to the destination menu. It copies the number,
    ''' line count, cooking-style classes, names and instructions.
    ''' </summary>
    Private Sub subGetInsSqlKonRyo(ByVal prm_strDbConnFrom As String, _
 ByVal prm_srtKonKeyTo As srtKonPKeyInfo, _
 ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer, _
Optional ByVal prm_strMotoWhere As String = "")
        Try
            Dim strKeyComment As String
            Dim strKonInsBef As String
            Dim strKonInsSql As String

            ' 料理に付随するSQLの生成
            strKeyComment = "{0} [施設番号],{1} [時間区分],{2} [食種区分],{3} [献立枝番],'{4}' [献立日] "
            strKeyComment = String.Format(strKeyComment, _
                                      prm_srtKonKeyTo.Sisetu, _
                                     prm_srtKonKeyTo.TimeKb, _
                                     prm_srtKonKeyTo.ShokushuKb, _
                                     prm_srtKonKeyTo.Eda, _
                                     pro_clsDb.fncStzSql(prm_srtKonKeyTo.KonYmd))

            strKonInsBef = "INSERT INTO T_献立予定料理 "
            strKonInsBef = strKonInsBef & "SELECT " & strKeyComment
            strKonInsBef = strKonInsBef & ", {0}  [料理番号]"
            strKonInsBef = strKonInsBef & ", {1}  [明細数]"
            strKonInsBef = strKonInsBef & ", {2}  [調理形態大分類], {3}  [調理形態小分類]"
            strKonInsBef = strKonInsBef & ",'{4}' [料理名],'{5}' [料理名かな]"
            strKonInsBef = strKonInsBef & ",'{6}' [調理指示]"
            strKonInsBef = strKonInsBef & pri_UserInfo

            Dim strLyouriKininsBef As String = ""

            strKonInsSql = "SELECT * FROM T_献立予定料理 {0}"

            strKonInsSql = String.Format(strKonInsSql, prm_strMotoWhere)

            Using l_dt As DataTable = _
                                pro_clsDb.fncGetQueryData(strKonInsSql, prm_strDbConnFrom)

                For row As Integer = 0 To l_dt.Rows.Count - 1
                    With l_dt.Rows(row)
                        ' Text columns pass through fncStzSql before being quoted; numeric columns
                        ' go through fncSqlNum.
                        strLyouriKininsBef = String.Format(strKonInsBef, _
                                    fncSqlNum(.Item("料理番号")), _
                                    fncSqlNum(.Item("明細数")), _
                                    fncSqlNum(.Item("調理形態大分類")), fncSqlNum(.Item("調理形態小分類")), _
                                    pro_clsDb.fncStzSql(CStr(.Item("料理名"))), pro_clsDb.fncStzSql(CStr(.Item("料理名かな"))), _
                                    pro_clsDb.fncStzSql(CStr(.Item("調理指示"))))
                    End With

                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)
                    prm_strSql(prm_intSqlIdx) = strLyouriKininsBef

                Next


            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' Builds one INSERT per source food row in status sire_zou or edit. Each row is carried in a
    ''' derived table KS and LEFT JOINed to M_食品, so the unit price and vendor can come from the
    ''' destination master. Order, delivery and grouping columns start empty or zero, and the status
    ''' is set to edit.
    ''' </summary>
    Private Sub subGetInsSqlKonShn(ByVal prm_strDbConnFrom As String, _
 ByVal prm_srtKonKeyTo As srtKonPKeyInfo, _
  ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer, _
ByVal prm_strMotoWhere As String)
        Try
            Dim strKeyComment As String
            Dim strKonInsBef As String
            Dim strKonInsSql As String

            ' 食品に付随するSQLの生成
            strKeyComment = "{0} [施設番号],{1} [時間区分],{2} [食種区分],{3} [献立枝番],'{4}' [献立日] "
            strKeyComment = String.Format(strKeyComment, _
                                      prm_srtKonKeyTo.Sisetu, _
                                     prm_srtKonKeyTo.TimeKb, _
                                     prm_srtKonKeyTo.ShokushuKb, _
                                     prm_srtKonKeyTo.Eda, _
                                     pro_clsDb.fncStzSql(prm_srtKonKeyTo.KonYmd))

            ' Empty keeps the source unit price; otherwise a CASE expression takes its place.
            Dim strTankaCheck As String = ""

            ' 単価の再利用Check
            If uscChkUwagakiKonTanka.Prp_Checked = True Then
                ' チェックが入っていれば再利用元の値
            Else
                ' チェックが入っていなければ食品マスタの単価
                strTankaCheck = "CASE WHEN 個付番号=0 AND 個付フラグ=0 THEN "
                ' For rows with 個付番号 0 and 個付フラグ 0, the price is the master's 単価 for the 使用量単位: 0
                ' and 1 both take 単価1, 2 takes 単価2. It is 0 if the food is not in M_食品. Other rows
                ' keep the source 使用量単価 carried in KS.
                strTankaCheck = strTankaCheck & "           CASE WHEN SH.食品群 IS NULL THEN 0 "
                strTankaCheck = strTankaCheck & "                ELSE CASE WHEN 使用量単位=0 THEN 単価1 "
                strTankaCheck = strTankaCheck & "                          WHEN 使用量単位=1 THEN 単価1 "
                strTankaCheck = strTankaCheck & "                          WHEN 使用量単位=2 THEN 単価2 "
                strTankaCheck = strTankaCheck & "                          WHEN 使用量単位=3 THEN 単価3 "
                strTankaCheck = strTankaCheck & "                          WHEN 使用量単位=4 THEN 単価4 END END "
                strTankaCheck = strTankaCheck & "      ELSE 使用量単価 "
                strTankaCheck = strTankaCheck & " END "
            End If

            ' Empty keeps the source vendor code. Otherwise the destination master's 発注業者コード is
            ' used, or 0 when the food is missing from M_食品.
            Dim strGyosyu As String = ""
            ' 業者コードの再利用Check
            If uscChkUwagakiKonGyo.Prp_Checked = True Then
                ' チェック入っていれば再利用元の値
            Else
                ' チェックが入っていなければ発注業者コード決め打ち
                strGyosyu = "CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注業者コード END "
            End If

            ' 食品を追加するSQL文
            strKonInsBef = "INSERT INTO T_献立予定食品 "
            strKonInsBef = strKonInsBef & "SELECT " & strKeyComment
            strKonInsBef = strKonInsBef & ", 連番, 個付番号, 料理番号, 個付フラグ, 個付内容量 "
            strKonInsBef = strKonInsBef & ", KS.食品群, KS.食品コード, KS.食品枝番 "
            strKonInsBef = strKonInsBef & ", 一人分量単位, 使用量単位 "
            strKonInsBef = strKonInsBef & ", 一人分量1, 一人分量g1, 使用量1 "
            strKonInsBef = strKonInsBef & ", 一人分量2, 一人分量g2, 使用量2 "
            ' {21} and {22} receive either the CASE text or a literal from the source row.
            strKonInsBef = strKonInsBef & ",{21} [使用量単価] "
            strKonInsBef = strKonInsBef & ", {17} [熱損耗フラグ], {18}  [切り方コード]"
            ' 2015/10/21 納品日・時刻を初期化
            strKonInsBef = strKonInsBef & ",'' [納品日], '' [納品時刻] "
            ' 発注量0、発注量単位0、発注量単価0
            strKonInsBef = strKonInsBef & ",0 [発注量], 0 [発注量単位], 0 [発注量単価] "
            strKonInsBef = strKonInsBef & ",{22} [発注業者コード] "
            strKonInsBef = strKonInsBef & ",0 [編集発注量], 0 [産地コード], '' [備考], 0 [一括合算], '' [発注グループ年], 0 [発注グループ番号] "
            strKonInsBef = strKonInsBef & ",0 [発注登録区分], 0 [購入実績フラグ] "
            strKonInsBef = strKonInsBef & ", {19} [ステータス], {20} [料理内表示番号] "
            strKonInsBef = strKonInsBef & pri_UserInfo
            ' The derived table KS holds one row of source values as literals. The CAST gives
            ' 使用量単価 a DECIMAL(8,2) type for the CASE fallback.
            strKonInsBef = strKonInsBef & " FROM (SELECT {0} [連番], {1} [個付番号], {2} [料理番号], {3} [個付フラグ], {4} [個付内容量] "
            strKonInsBef = strKonInsBef & "            , {5} [食品群],{6} [食品コード], '{7}' [食品枝番] "
            strKonInsBef = strKonInsBef & "            , {8} [一人分量単位], {9} [使用量単位] "
            strKonInsBef = strKonInsBef & "            , {10}  [一人分量1], {11} [一人分量g1], {12} [使用量1] "
            strKonInsBef = strKonInsBef & "            , {13}  [一人分量2], {14} [一人分量g2], {15} [使用量2], CAST({16} AS DECIMAL(8,2)) [使用量単価]) KS "
            ' The LEFT JOIN keeps the row when the food is not in the destination master. The SH
            ' columns are then NULL, which the CASE expressions test for.
            strKonInsBef = strKonInsBef & " LEFT JOIN M_食品 SH ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 "

            Dim strUriageRyouInsBef As String = ""

            strKonInsSql = "SELECT * FROM T_献立予定食品 {0}"
            ' Appends a status filter with AND, so prm_strMotoWhere must already contain WHERE.
            strKonInsSql = String.Format(strKonInsSql, prm_strMotoWhere & String.Format(" AND ステータス IN ({0},{1})", Integer.Parse(clsEnum.e_konshn_sts.sire_zou), Integer.Parse(clsEnum.e_konshn_sts.edit)))

            Using l_dt As DataTable = _
                                pro_clsDb.fncGetQueryData(strKonInsSql, prm_strDbConnFrom)

                For row As Integer = 0 To l_dt.Rows.Count - 1
                    With l_dt.Rows(row)

                        ' For each row, an empty template choice is replaced by that row's literal
                        ' value.
                        Dim strTankaUpd As String = strTankaCheck
                        If strTankaCheck = "" Then
                            strTankaUpd = fncSqlNum(.Item("使用量単価"))
                        End If
                        Dim strGyosyuUpd As String = strGyosyu
                        If strGyosyu = "" Then
                            strGyosyuUpd = fncSqlNum(.Item("発注業者コード"))
                        End If
                        ' Placeholder order follows the template: {0} to {16} are the KS values,
                        ' {17} to {20} the flags, cut code, status and display number, and {21} to
                        ' {22} the price and vendor.
                        strUriageRyouInsBef = String.Format(strKonInsBef, _
                                        fncSqlNum(.Item("連番")), _
                                        fncSqlNum(.Item("個付番号")), _
                                        fncSqlNum(.Item("料理番号")), _
                                        CInt(CBool(.Item("個付フラグ"))), _
                                        fncSqlNum(.Item("個付内容量")), _
                                        fncSqlNum(.Item("食品群")), _
                                        fncSqlNum(.Item("食品コード")), _
                                        pro_clsDb.fncStzSql(CStr(.Item("食品枝番"))), _
                                        fncSqlNum(.Item("一人分量単位")), _
                                        fncSqlNum(.Item("使用量単位")), _
                                        fncSqlNum(.Item("一人分量1")), fncSqlNum(.Item("一人分量g1")), fncSqlNum(.Item("使用量1")), _
                                        fncSqlNum(.Item("一人分量2")), fncSqlNum(.Item("一人分量g2")), fncSqlNum(.Item("使用量2")), _
                                        fncSqlNum(.Item("使用量単価")), _
                                        CInt(CBool(.Item("熱損耗フラグ"))), _
                                        fncSqlNum(.Item("切り方コード")), _
                                        Integer.Parse(clsEnum.e_konshn_sts.edit), _
                                        fncSqlNum(.Item("料理内表示番号")), _
                                        strTankaUpd, _
                                        strGyosyuUpd)
                    End With

                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)
                    prm_strSql(prm_intSqlIdx) = strUriageRyouInsBef
                Next

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' The guide message is visible only while reuse is checked.
    ''' </summary>
    Private Sub subSetGuideLable(ByVal prm_msg As String)
        Try
            lblGuide.Visible = uscReclChk.Prp_Checked
            lblGuide.Text = prm_msg

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try


    End Sub

    Private Sub subVisibleHacTaniLbl()
        Try
            Dim bolFg As Boolean = False
            If uscChkUwagakiShnTani.Prp_Checked = True And uscChkUwagakiShnHac.Prp_Checked = True Then
                bolFg = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub


End Class
