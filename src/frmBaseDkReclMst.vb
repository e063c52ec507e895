' Lets the user pick master tables from a source .calmst file and copy them into the current
' database. After a file is chosen, subOverOpenFileDialog calls subSetChkBoxEnabled. That method
' reads the source's M_バージョン table and enables and pre-checks only the eleven master checkboxes
' whose table numbers appear there; subSetChkBoxClear resets them all first. On execution,
' subOverExecBeforeChk requires at least one box to be checked. subOverExec then backs up the
' target file, builds one combined SQL array through fncGetMakeInsSql and fncInsSql, runs it, and
' deletes the backup only when every step finished. The selected uscUwagaki option decides whether
' delete statements are placed before the inserts.
Option Explicit On
Option Strict On

Public Class frmBaseDkReclMst
    Inherits frmBaseDkReclOrg

    '**************************************
    '   変数定義
    '**************************************

    Private pri_strGmnNm As String = "その他マスタ再利用"             ' 画面名称

    ''' <summary>
    ''' Sets the screen name used as the title of every message this form shows, and marks the run
    ''' kind as mst for the base class.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm

        ' pro_JikkouKind is set after InitializeComponent, so designer-created controls already
        ' exist when the base class reads it.
        pro_JikkouKind = clsEnum.e_save_kind.mst

    End Sub


    ''' <summary>
    ''' Both buttons share this handler and differ only by sender. Only boxes that are currently
    ''' enabled change, so masters missing from the source file stay unchecked even after "check
    ''' on".
    ''' </summary>
    Private Sub btnChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkOn.Click, btnChkOff.Click
        Try
            ' True only when the click came from btnChkOn. A click on btnChkOff gives False and
            ' clears every enabled box.
            Dim blnEnabled As Boolean = btnChkOn.Equals(sender)

            '休日マスタ
            If uscHoliday.Enabled Then uscHoliday.Prp_Checked = blnEnabled
            '栄養価基準値マスタ
            If uscKijunti.Enabled Then uscKijunti.Prp_Checked = blnEnabled
            '食品構成マスタ
            If uscShokuryoKsi.Enabled Then uscShokuryoKsi.Prp_Checked = blnEnabled
            '食品群マスタ
            If uscShnGun.Enabled Then uscShnGun.Prp_Checked = blnEnabled
            '業者マスタ
            If uscGyosya.Enabled Then uscGyosya.Prp_Checked = blnEnabled
            '切り方マスタ
            If uscKirikata.Enabled Then uscKirikata.Prp_Checked = blnEnabled
            '産地マスタ
            If uscSanchi.Enabled Then uscSanchi.Prp_Checked = blnEnabled
            'アレルギー項目マスタ
            If uscAlergy.Enabled Then uscAlergy.Prp_Checked = blnEnabled
            '個付単位マスタ
            If uscKoduke.Enabled Then uscKoduke.Prp_Checked = blnEnabled
            '週報分類マスタ
            If uscShuho.Enabled Then uscShuho.Prp_Checked = blnEnabled
            '支払分類マスタ
            If uscSiharai.Enabled Then uscSiharai.Prp_Checked = blnEnabled


        Catch ex As clsShard.ThrowException
            ' As an event handler this is the top of the call chain, so errors are shown to the
            ' user here and not rethrown.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch thrExcept As Exception
            ' Any other exception is wrapped with this class and method name so it can be shown in
            ' the same message format. "なし" is passed as the remark text.
            Dim ex As New clsShard.ThrowException(thrExcept.Message, _
                      thrExcept, _
                      Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                      Reflection.MethodBase.GetCurrentMethod().Name, "")
            ex.subErrMsgDisp( _
             Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, _
             thrExcept.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    '''*******************************************************************************
    '''　処理名：業務固有の初期処理（直前）                                     <summary>
    ''' 　機能：
    ''' 　説明：画面固有の初期化処理
    '''       コントロールの初期化など
    '''</summary>
    '''*******************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        Try
            ' The base initialisation runs first, then all master checkboxes and both toggle
            ' buttons start disabled and unchecked until a source file has been read.
            MyBase.subOvrInitBefore()

            'チェックボックスを非活性にする
            subSetChkBoxClear()
        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            ' Adds this method to the exception's route and rethrows, so the caller's handler
            ' receives the full path.
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''********************************************************************************
    '''　処理名：オーバーライド用ファイル選択処理                               <summary>
    ''' 　機能：再利用元ファイルを選択するダイアログを開く
    ''' 　説明：基底クラスでフィルタ指定を行うことができないためオーバーライド
    ''' 　　　：引数にフィルタをセット後、基底クラスの処理へ
    '''３）　再利用元から、そのマスタメニューで登録可能なマスタタイトルを取得
    ''' 　　　：なっちゃておっけーのマスタしかチェック可能にしない
    ''' 　　：メニュー開始時とファイル選択時に呼ぶように修正   20140107
    '''</summary>
    ''' <param name="prm_filter"></param>
    ''' <returns></returns> 
    ''********************************************************************************
    Protected Overrides Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean
        ' The prm_filter argument is ignored; the base dialog always gets the fixed .calmst
        ' filter. The result is True when the dialog was not confirmed and when the file passed
        ' the kind check. It is False only on the early exit below, which returns the function's
        ' default value.
        Try
            ' The summary is cleared before the file is checked, so a stale list from a previous
            ' file never remains beside a new selection.
            If MyBase.subOverOpenFileDialog("その他マスタ (*.calmst)|*.calmst") Then

                'ベースとなる文字列を空にする
                uscSaveObj.Text = ""

                ' When the chosen file fails the kind check, the selected path is blanked and
                ' every box is left disabled and unchecked.
                If Not (fncOverDbKindCheckGetComment()) Then
                    'ファイル選択ダイアログの初期化
                    ucpRecl.Prp_Text = ""

                    'チェックボックスを非活性にする
                    subSetChkBoxEnabled(True)

                    ' Leaves without assigning a return value, so the caller receives False.
                    Exit Function
                End If

                'チェックボックスの活性状態を設定する
                subSetChkBoxEnabled(False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
        ' Reached after a confirmed and accepted file, and also when the base dialog returned
        ' False.
        Return True
    End Function

    ''' <summary>
    ''' マスタオプションのスターター。
    ''' </summary>
    ''' <param name="prm_blnAllOff"></param>
    ''' <remarks></remarks>
    Private Sub subSetChkBoxEnabled(Optional ByVal prm_blnAllOff As Boolean = False)
        ' prm_blnAllOff = True only resets the form. False also rebuilds the enabled boxes and the
        ' uscSaveObj summary from the source database in pro_strRcyMotoDbFullNm.
        Try
            ' The reset happens every time, so a master found in an earlier file cannot stay
            ' enabled after a file that lacks it is chosen.
            subSetChkBoxClear()
            ' Returns before uscSaveObj.Text is set, so the summary keeps whatever the caller left
            ' there.
            If prm_blnAllOff Then Exit Sub

            Dim strSaveObj As String = ""
            Dim strTblNm As String = ""

            'ファイルが読み込めた後の処理
            If fncDbFileExistsCheck(pro_strRcyMotoDbFullNm, False, "") Then
                ' Guards against an empty path even after the existence check. With no path, no
                ' query runs and the summary ends up empty.
                If pro_strRcyMotoDbFullNm.Length > 0 Then

                    Dim strSwk As String = ""
                    ' Selects every registered table in the source except the version table
                    ' itself. {0} receives the numeric value of e_tblId.ver. CStr on an enum in VB
                    ' yields the number, not the member name.
                    strSwk = "SELECT * FROM M_バージョン" & Environment.NewLine
                    strSwk &= "WHERE テーブル番号 <> {0}"
                    strSwk = String.Format(strSwk, Integer.Parse(CStr(clsEnum.e_tblId.ver)))

                    ' Runs against the source connection pro_strRcyMotoDbConn, not the target, and
                    ' disposes the DataTable when the loop ends.
                    Using dt As DataTable = pro_clsDb.fncGetQueryData(strSwk, pro_strRcyMotoDbConn, clsEnum.e_db_kind.any)

                        ' The loop runs zero times when the table is empty. In that case no box is
                        ' enabled and both toggle buttons stay disabled.
                        For i As Integer = 0 To dt.Rows.Count - 1
                            ' A null or non-numeric テーブル番号 makes Integer.Parse throw, which
                            ' surfaces as a wrapped ThrowException. Each match enables and
                            ' pre-checks its box, so every master present in the source is
                            ' selected by default.
                            Select Case Integer.Parse(CStr(dt.Rows(i).Item("テーブル番号")))
                                Case clsEnum.e_tblId.m_holiday
                                    strTblNm = "休日マスタ"
                                    uscHoliday.Enabled = True
                                    uscHoliday.Prp_Checked = True

                                Case clsEnum.e_tblId.m_kijunti
                                    strTblNm = "栄養価基準値マスタ"
                                    uscKijunti.Enabled = True
                                    uscKijunti.Prp_Checked = True

                                Case clsEnum.e_tblId.m_skn_ksi
                                    strTblNm = "食品構成マスタ"
                                    uscShokuryoKsi.Enabled = True
                                    uscShokuryoKsi.Prp_Checked = True

                                Case clsEnum.e_tblId.m_shn_gun
                                    strTblNm = "食品群マスタ"
                                    uscShnGun.Enabled = True
                                    uscShnGun.Prp_Checked = True

                                Case clsEnum.e_tblId.m_gyo
                                    strTblNm = "業者マスタ"
                                    uscGyosya.Enabled = True
                                    uscGyosya.Prp_Checked = True

                                Case clsEnum.e_tblId.m_cut
                                    strTblNm = "切り方マスタ"
                                    uscKirikata.Enabled = True
                                    uscKirikata.Prp_Checked = True

                                Case clsEnum.e_tblId.m_santi
                                    strTblNm = "産地マスタ"
                                    uscSanchi.Enabled = True
                                    uscSanchi.Prp_Checked = True

                                Case clsEnum.e_tblId.m_ary_km
                                    strTblNm = "アレルギー項目マスタ"
                                    uscAlergy.Enabled = True
                                    uscAlergy.Prp_Checked = True

                                Case clsEnum.e_tblId.m_koduke_tani
                                    strTblNm = "個付単位マスタ"
                                    uscKoduke.Enabled = True
                                    uscKoduke.Prp_Checked = True

                                Case clsEnum.e_tblId.m_shuho
                                    strTblNm = "週報分類マスタ"
                                    uscShuho.Enabled = True
                                    uscShuho.Prp_Checked = True

                                Case clsEnum.e_tblId.m_siharai
                                    strTblNm = "支払分類マスタ"
                                    uscSiharai.Enabled = True
                                    uscSiharai.Prp_Checked = True

                                ' Unknown table numbers are skipped. The empty name keeps them out
                                ' of the summary and also clears the previous row's name, which
                                ' would otherwise be appended again.
                                Case Else
                                    strTblNm = ""

                            End Select

                            ' Joins names with "、" and adds no separator before the first one. For
                            ' example, rows for the holiday and supplier tables give
                            ' "休日マスタ、業者マスタ"; a repeated table number appears twice.
                            If strTblNm.Length > 0 Then strSaveObj &= (If(strSaveObj.Length > 0, "、", "")) & strTblNm

                        Next
                    End Using
                End If
            End If

            ' The toggle buttons are enabled only when at least one known master was found, so
            ' they never act on an all-disabled set.
            If strSaveObj.Length > 0 Then
                btnChkOn.Enabled = True
                btnChkOff.Enabled = True
            End If

            ' Shows the list of reusable masters, or empty text when the file was missing or held
            ' none of them.
            uscSaveObj.Text = strSaveObj
        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Everything is disabled first and then unchecked. This leaves every box disabled, unchecked
    ''' and unusable until subSetChkBoxEnabled enables it again.
    ''' </summary>
    Private Sub subSetChkBoxClear()
        Try
            '生成できないチェックボックスを非活性にする
            uscHoliday.Enabled = False
            uscKijunti.Enabled = False
            uscShokuryoKsi.Enabled = False
            uscShnGun.Enabled = False
            uscGyosya.Enabled = False
            uscKirikata.Enabled = False
            uscSanchi.Enabled = False
            uscAlergy.Enabled = False
            uscKoduke.Enabled = False
            uscShuho.Enabled = False
            uscSiharai.Enabled = False

            ' The toggle buttons are switched off here too, so they stay in step with the boxes.
            btnChkOn.Enabled = False
            btnChkOff.Enabled = False

            '入っているチェックをとる
            uscHoliday.Prp_Checked = False
            ' The boxes are unchecked as well as disabled. Otherwise a hidden checked state could
            ' still reach fncGetMakeInsSql, which reads Prp_Checked without looking at Enabled.
            uscKijunti.Prp_Checked = False
            uscShokuryoKsi.Prp_Checked = False
            uscShnGun.Prp_Checked = False
            uscGyosya.Prp_Checked = False
            uscKirikata.Prp_Checked = False
            uscSanchi.Prp_Checked = False
            uscAlergy.Prp_Checked = False
            uscKoduke.Prp_Checked = False
            uscShuho.Prp_Checked = False
            uscSiharai.Prp_Checked = False

        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '''*******************************************************************************
    ''' <summary>
    ''' 処理名：オーバーライド用実行前処理チェック処理
    ''' 機能：オーバーライド用実行前処理チェックを行う
    ''' 戻り：True：OK　False：以降処理中止
    ''' </summary>
    '''*******************************************************************************
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        Try
            ' Presetting False makes the Exit Function below return False, which the base class
            ' treats as a signal to stop the run.
            subOverExecBeforeChk = False
            ' The run is blocked only when all eleven boxes are unchecked. A single checked master
            ' is enough to continue.
            If Not uscHoliday.Prp_Checked AndAlso Not uscKijunti.Prp_Checked AndAlso Not uscShokuryoKsi.Prp_Checked AndAlso Not _
                uscShnGun.Prp_Checked AndAlso Not uscGyosya.Prp_Checked AndAlso Not uscKirikata.Prp_Checked AndAlso Not uscSanchi.Prp_Checked AndAlso Not _
                uscAlergy.Prp_Checked AndAlso Not uscKoduke.Prp_Checked AndAlso Not _
                uscShuho.Prp_Checked AndAlso Not uscSiharai.Prp_Checked Then
                ' Warns the user to choose at least one destination master before anything is
                ' backed up or written.
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "再利用先のマスタを選択して下さい。", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                Exit Function
            End If

            ' True lets the base class go on to subOverExec.
            Return True
        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' 　処理名：オーバーライド用実行処理
    ''' 　機能：固有の実行処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Protected Overrides Sub subOverExec()
        ' The backup name is taken outside Try, so the Finally block can still delete that file.
        Dim strBackFileNm As String = fncGetBackFileNm()
        Dim blnExecute As Boolean = False
        Try
            ' The wait cursor, progress bar and disabled controls set up here are all undone in
            ' Finally, whether or not the run fails.
            Me.Cursor = Cursors.WaitCursor

            'プログレスバースタート
            subPrgrsBarStart(pro_conProgBarMsg, 0, 0)

            '全コントロール使用不可
            subCtrlAllDisabled()

            'ファイルバックアップ処理
            subFileCopy(pro_DbFileNm, strBackFileNm, True)

            'メイン処理
            Dim strSql() As String = fncGetMakeInsSql(pro_strRcyMotoDbConn)
            ' Nothing means no statements were generated. The bar is then given a maximum of 1 and
            ' advanced once, so it still completes.
            If Not IsNothing(strSql) Then
                'プログレスバーセット
                uscProgress.subPrgrsBarSetMaxValue(UBound(strSql))
                'DB更新処理
                pro_clsDb.fncDbExec(strSql, pro_strDbConn, uscProgress, 1, 10, clsEnum.e_db_kind.any)
            Else
                'プログレスバーセット
                uscProgress.subPrgrsBarSetMaxValue(1)
                ' Advances the bar once for the single step set just above.
                subPrgrsbarCountUp()
            End If

            ' Runs only when allergy items were reused and the first uscUwagaki option is
            ' selected, the same option that makes fncInsSql add deletes. It runs after the main
            ' statements have completed.
            If uscAlergy.Prp_Checked AndAlso uscUwagaki.Prp_BtnSelectedIdx = 0 Then
                Dim objCommon As New clsCommon
                Dim strSaveObj() As String = Nothing
                Dim intSaveObjIdx As Integer = -1
                ' strSaveObj starts as Nothing with index -1, the same empty-array convention
                ' fncGetMakeInsSql uses. The call fills both ByRef.
                objCommon.subGetArlDelSql(strSaveObj, intSaveObjIdx)
                ' Passes an empty connection string and no progress control, so this step does not
                ' move the progress bar.
                pro_clsDb.fncDbExec(strSaveObj, "", Nothing, 1, 10, clsEnum.e_db_kind.any)
            End If

            ' Set only after every statement has run. An exception skips it, so the backup copy is
            ' kept for recovery.
            blnExecute = True
        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' A successful run removes the backup. A failed run leaves the file made by
            ' subFileCopy in place.
            If blnExecute Then
                subFileDel(strBackFileNm)
            End If

            '全コントロール使用可能
            subCtrlAllEnabled()

            'プログレスバー終了
            subPrgrsBarEnd()

            ' Restored last, after the controls and progress bar have been reset.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Collects delete and insert statements for every checked master into one array, in a fixed
    ''' order from holidays to payment categories. The array is Nothing when nothing was appended.
    ''' </summary>
    Private Function fncGetMakeInsSql(ByVal prm_strDbConnFrom As String) As String()
        fncGetMakeInsSql = Nothing
        Try
            Dim strSql() As String = Nothing
            ' -1 means the shared array is empty. fncInsSql's callees receive strSql and this
            ' index ByRef and extend both as they add statements.
            Dim intSqlIdx As Integer = -1
            Dim intRecords As Integer = 0

            '休日マスタ
            If uscHoliday.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_holiday, strSql, intSqlIdx)
            '栄養価基準値
            If uscKijunti.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_kijunti, strSql, intSqlIdx)
            '食品構成マスタ
            If uscShokuryoKsi.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_skn_ksi, strSql, intSqlIdx)
            '食品群マスタ
            If uscShnGun.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_gun, strSql, intSqlIdx)
            '業者マスタ
            If uscGyosya.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_gyo, strSql, intSqlIdx)
            '切り方マスタ
            If uscKirikata.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_cut, strSql, intSqlIdx)
            '産地マスタ
            If uscSanchi.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_santi, strSql, intSqlIdx)
            'アレルギー項目マスタ
            If uscAlergy.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_ary_km, strSql, intSqlIdx)
            '個付単位マスタ
            If uscKoduke.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_koduke_tani, strSql, intSqlIdx)
            '週報分類マスタ
            If uscShuho.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_shuho, strSql, intSqlIdx)
            '支払分類マスタ
            If uscSiharai.Prp_Checked Then intRecords = fncInsSql(prm_strDbConnFrom, clsEnum.e_tblId.m_siharai, strSql, intSqlIdx)

            ' When no box is checked, strSql is still Nothing here, and subOverExec then takes its
            ' no-statements branch.
            fncGetMakeInsSql = strSql
        Catch ex As clsShard.ThrowException
            '共通例外がスローされた場合
            '>>>スレッドは終了する
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch thrExcept As Exception
            '予期せぬ例外がスローされた場合
            '>>>新規にスローされた例外を割り込ませる
            Throw New clsShard.ThrowException(thrExcept.Message, _
                                              thrExcept, _
                                              Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Appends one master's statements to the shared array, reading data from prm_strDbConnFrom and
    ''' targeting pro_strDbConn. It returns whatever fncGetInsSqlAnyTbl returns.
    ''' </summary>
    Private Function fncInsSql(ByVal prm_strDbConnFrom As String, _
                               ByVal prm_file_id As clsEnum.e_tblId, _
                               ByRef prm_strSql() As String, _
                               ByRef prm_intSqlIdx As Integer) As Integer
        ' Starts at 0. Both branches below overwrite it with the insert builder's result.
        fncInsSql = 0

        ' With the first uscUwagaki option selected, deletes for this table are placed before its
        ' inserts, so they execute first in the combined array.
        If uscUwagaki.Prp_BtnSelectedIdx = 0 Then
            ' The version table id is passed alongside the master's id. The exact use of that id
            ' is decided inside subGetDelSqlAnyTbl.
            subGetDelSqlAnyTbl(prm_strDbConnFrom, prm_file_id, prm_strSql, prm_intSqlIdx, "", clsEnum.e_tblId.ver)
            fncInsSql = fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, prm_file_id, prm_strSql, prm_intSqlIdx, "", False, "")
        Else
            ' Any other option adds inserts only, with the boolean argument set to True instead of
            ' the False used after the deletes.
            fncInsSql = fncGetInsSqlAnyTbl(prm_strDbConnFrom, pro_strDbConn, prm_file_id, prm_strSql, prm_intSqlIdx, "", True, "")
        End If
    End Function

End Class
