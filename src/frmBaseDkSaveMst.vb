' Builds the save screen for the miscellaneous master tables. Eleven check-box controls choose
' which masters are saved. The screen fills the hooks inherited from frmBaseDkSaveOrg: an init
' step that ticks every box, a pre-run check that at least one is ticked, and an INSERT builder.
' The builder first emits the version-table and system-master SQL, then adds SQL, a journal/log
' entry and a count line for each ticked master. Each method adds its class and method name to a
' clsShard.ThrowException and rethrows, except the click handler, which ends the chain by showing
' the error.
Option Strict On
Option Explicit On

''' <summary>
''' Uses only the base screen's members and its own check-box controls, so a new master must be
''' added in three places: the bulk setter, the validation condition and the SQL builder.
''' </summary>
Public Class frmBaseDkSaveMst
    Inherits frmBaseDkSaveOrg

    ''' <summary>
    ''' Caption copied into pro_strGmnNm by the constructor; every message box and error display on
    ''' this screen uses that title.
    ''' </summary>
    Private pri_strGmnNm As String = "その他マスタ保存"

#Region "フォームロード"
    ''' <summary>
    ''' The screen name and run kind are set only after InitializeComponent, so both are in place
    ''' before any of the overridden hooks run.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '画面名、実行種別の設定
        pro_strGmnNm = pri_strGmnNm
        ' This run kind is later passed to subGetInsSqlVerTbl as the kind recorded on the
        ' version-table row.
        pro_JikkouKind = clsEnum.e_save_kind.mst
    End Sub

#End Region

#Region "変数"


#End Region

#Region "プロパティ"


#End Region

#Region "コントロールイベント"
    ''' <summary>
    ''' One handler serves both the tick-all and untick-all buttons; the sender decides which state
    ''' every master box receives.
    ''' </summary>
    Private Sub btnChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkOff.Click, btnChkOn.Click
        Try
            Dim blnChkd As Boolean
            ' Equals gives True only when the clicked button is btnChkOn, so btnChkOff yields
            ' False and clears all boxes.
            blnChkd = btnChkOn.Equals(sender)

            ' As an event handler this is the top of the call chain, so errors are shown to the
            ' user here instead of being rethrown.
            Call subSetChkBoxChecked(blnChkd)

        Catch exShd As clsShard.ThrowException
            '例外が発生した時の処理
            exShd.subErrMsgDisp(exShd.strClassName, exShd.strMethodName _
                                 , pro_strGmnNm _
                                 , exShd.Message _
                                 , MessageBoxIcon.Error _
                                 , exShd.strBiko)

        Catch ex As Exception
            ' An unexpected exception has no recorded route yet, so it is wrapped with this class
            ' and method name before being displayed, with "なし" as the remark.
            Dim exShdNoSet As clsShard.ThrowException
            exShdNoSet = New clsShard.ThrowException(ex.Message, ex _
                                                    , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                                    , Reflection.MethodBase.GetCurrentMethod.Name _
                                                    , "")

            ' The route passed here is this handler itself, because the wrapped exception started
            ' here.
            exShdNoSet.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                     , Reflection.MethodBase.GetCurrentMethod.Name _
                                     , pro_strGmnNm _
                                     , ex.Message _
                                     , MessageBoxIcon.Error _
                                     , "なし")
        End Try
    End Sub

#End Region

#Region "メソッド"
    ''' <summary>
    ''' 初期化前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        ' The base initialisation runs first. Then every master box is ticked by default, and
        ' "のマスタ" is appended to whatever folder-name text is present at that point. Running this
        ' step twice would append the suffix twice.
        Try
            '継承元処理実行
            MyBase.subOvrInitBefore()

            'マスタチェックボックスの設定
            Call subSetChkBoxChecked(True)

            'フォルダ名の設定
            uscFolderName.Prp_Text &= "のマスタ"

        Catch exShd As clsShard.ThrowException
            ' A ThrowException from deeper code keeps its origin; this call only adds this method
            ' to its route, and the bare Throw keeps the original stack.
            exShd.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                              , Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is converted to a ThrowException so the caller's handlers see a
            ' single exception type carrying class and method names.
            Throw New clsShard.ThrowException(ex.Message, ex _
                                             , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                             , Reflection.MethodBase.GetCurrentMethod.Name _
                                             , "")
        End Try
    End Sub

    ''' <summary>
    ''' バリデートチェック
    ''' </summary>
    ''' <returns>True: エラー無し
    ''' 　　　　 False:エラー有り</returns>
    ''' <remarks></remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        ' Returns False only when all eleven boxes are unticked. With even one box ticked the If
        ' is skipped and execution reaches the final Return True.
        Try
            'いずれかのマスタにチェックがついてなければエラー
            If uscHoliday.Prp_Checked = False _
            AndAlso uscKijunti.Prp_Checked = False _
            AndAlso uscShokuryoKsi.Prp_Checked = False _
            AndAlso uscShnGun.Prp_Checked = False _
            AndAlso uscGyosya.Prp_Checked = False _
            AndAlso uscKirikata.Prp_Checked = False _
            AndAlso uscSanchi.Prp_Checked = False _
            AndAlso uscAlergy.Prp_Checked = False _
            AndAlso uscKoduke.Prp_Checked = False _
            AndAlso uscShuho.Prp_Checked = False _
            AndAlso uscSiharai.Prp_Checked = False Then
                '保存対象のマスタを選択して下さい。
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "保存対象のマスタを選択して下さい。" _
                                             , MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                ' The warning is shown before returning False, so the caller only needs to stop
                ' the run and need not show its own message.
                Return False
            End If


        Catch exShd As clsShard.ThrowException
            '例外キャッチ時、発生源に追加してスロー
            exShd.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                              , Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            '想定外例外

            Throw New clsShard.ThrowException(ex.Message, ex _
                                             , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                             , Reflection.MethodBase.GetCurrentMethod.Name _
                                             , "")
        End Try
        ' Reached when at least one master is ticked; an exception never gets here, because both
        ' Catch blocks rethrow.
        Return True
    End Function

    ''' <summary>
    ''' チェックボックスの設定
    ''' </summary>
    ''' <param name="prm_blnChecked"></param>
    ''' <remarks></remarks>
    Private Sub subSetChkBoxChecked(ByVal prm_blnChecked As Boolean)
        ' Sets all eleven master boxes to the same value; the init step and both buttons use it.
        ' It must list the same controls as the validation and SQL-building code.
        Try
            'チェックボックスの設定
            uscHoliday.Prp_Checked = prm_blnChecked
            uscKijunti.Prp_Checked = prm_blnChecked
            uscShokuryoKsi.Prp_Checked = prm_blnChecked
            uscShnGun.Prp_Checked = prm_blnChecked
            uscGyosya.Prp_Checked = prm_blnChecked
            uscKirikata.Prp_Checked = prm_blnChecked
            uscSanchi.Prp_Checked = prm_blnChecked
            uscAlergy.Prp_Checked = prm_blnChecked
            uscKoduke.Prp_Checked = prm_blnChecked
            uscShuho.Prp_Checked = prm_blnChecked
            uscSiharai.Prp_Checked = prm_blnChecked

        Catch exShd As clsShard.ThrowException
            '例外キャッチ時、発生源に追加してスロー
            exShd.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                              , Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            '想定外例外

            Throw New clsShard.ThrowException(ex.Message, ex _
                                             , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                             , Reflection.MethodBase.GetCurrentMethod.Name _
                                             , "")
        End Try
    End Sub

    ''' <summary>
    ''' 保存用INSERT SQL作成
    ''' </summary>
    ''' <param name="prm_strDbConnTo">INSERT先DBコネクションパス</param>
    ''' <returns>作成したSQL</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()
        ' Stays Nothing unless at least one ticked master yields rows, so the caller can receive
        ' Nothing even though version and system SQL were built.
        Dim strRetSql() As String = Nothing

        ' intResCnt holds the row count of the current master, and intSqlTotalCnt sums the counts
        ' of all ticked masters.
        Dim intSqlTotalCnt, intResCnt As Integer
        Dim strWorkSql() As String
        Dim intWorkSqlCount As Integer

        Try
            ' The work array and its counter start empty and at -1 and are handed to every helper
            ' call in turn. The returned array is whatever they hold after the last call.
            strWorkSql = Nothing
            intWorkSqlCount = -1

            'バージョンテーブルのINSERT
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.ver, strWorkSql, intWorkSqlCount _
                                    , pro_JikkouKind, uscComment.Prp_Text, "")

            'システムマスタのINSERT
            Call subGetInsSqlSystemMst(prm_strDbConnTo, strWorkSql, intWorkSqlCount)

            ' Only master rows are counted. The version-table and system-master SQL built above do
            ' not add to intSqlTotalCnt.
            intResCnt = 0
            intSqlTotalCnt = 0

            'マスタのSQL
            '休日マスタ
            If uscHoliday.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_holiday _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                ' Each ticked master adds one indented line to the save message, e.g. 12 holiday
                ' rows add a newline, four spaces and "・休日マスタ [12] 件".
                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・休日マスタ [" & intResCnt & "] 件" 'm_holiday

                ' Every master block follows the same order: build its INSERTs, record the count,
                ' add to the total, then append its journal/log SQL. That entry is added even when
                ' the count is 0.
                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_holiday, strWorkSql, intWorkSqlCount, 0, "", "")

            End If

            '栄養価基準値マスタ
            If uscKijunti.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_kijunti _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                ' Same pattern as the holiday master. The label text here is the only thing that
                ' tells the user which count belongs to which table.
                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・栄養価基準値マスタ [" & intResCnt & "] 件"


                ' The running total decides at the end whether any SQL is returned at all.
                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_kijunti, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '食品構成マスタ
            If uscShokuryoKsi.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_skn_ksi _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                ' Each block passes its own table id both to the row builder and to the
                ' journal/log call, so the two must stay paired when blocks are added or copied.
                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・食品構成マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_skn_ksi, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '食品群マスタ
            If uscShnGun.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_shn_gun _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・食品群マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_gun, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '業者マスタ
            If uscGyosya.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_gyo _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                   & "・業者マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_gyo, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '切り方マスタ
            If uscKirikata.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_cut _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・切り方マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_cut, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '産地マスタ
            If uscSanchi.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_santi _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・産地マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_santi, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            'アレルギー項目マスタ
            If uscAlergy.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_ary_km _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・アレルギー項目マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_ary_km, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '個付単位マスタ
            If uscKoduke.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_koduke_tani _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・個付単位マスタ [" & intResCnt & "] 件"


                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_koduke_tani, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '週報分類マスタ
            If uscShuho.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_shuho _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・週報分類マスタ [" & intResCnt & "] 件"

                ' The weekly and payment classification blocks follow the same four steps; only
                ' the table id and label differ.
                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_shuho, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '支払分類マスタ
            If uscSiharai.Prp_Checked = True Then
                'SQL作成
                intResCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo _
                                                     , clsEnum.e_tblId.m_siharai _
                                                     , strWorkSql, intWorkSqlCount, "", False, "")

                pro_strSaveCntMsg &= System.Environment.NewLine & Space(4) _
                                    & "・支払分類マスタ [" & intResCnt & "] 件"

                intSqlTotalCnt += intResCnt

                'ジャーナル、ログのSQLセット
                Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_siharai, strWorkSql, intWorkSqlCount, 0, "", "")
            End If

            '処理件数
            pro_strSaveCntMsg = System.Environment.NewLine & "処理件数　：" & pro_strSaveCntMsg
            If intSqlTotalCnt <> 0 Then
                'データがある場合
                strRetSql = strWorkSql
            End If

        Catch exShd As clsShard.ThrowException
            '例外キャッチ時、発生源に追加してスロー
            exShd.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                , Reflection.MethodBase.GetCurrentMethod.Name)
            ' The route gets this method added, as in the other hooks, so the caller sees where
            ' the SQL build failed.
            Throw

        Catch ex As Exception
            '想定外例外

            Throw New clsShard.ThrowException(ex.Message, ex _
                                                , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() _
                                                , Reflection.MethodBase.GetCurrentMethod.Name _
                                                , "")
        End Try

        ' Returns either the full accumulated SQL array or Nothing. A partially built array is
        ' never returned, because any exception leaves the method before this line.
        Return strRetSql
    End Function

#End Region

End Class
