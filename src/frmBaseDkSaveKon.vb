''' <summary>
''' Builds the SQL that saves menu data into a separate database, limited to the facility, branch
''' number and date range chosen on the form. The date control's button event fills the shared key
''' pro_srtPrmkey from the combos and passes it back; its selection event writes the chosen row back
''' into the combos and dates. subOverExecBeforeChk stops the run when no menu rows match, and
''' fncOverGetMakeInsSql then collects insert statements for system, version, menu and food-master
''' tables. Both methods filter through fncGetBaseWhere, so they see the same facility, time
''' division, meal type, branch and date conditions.
''' </summary>
Public Class frmBaseDkSaveKon
    Private pri_strGmnNm As String = "献立保存"    '子フォームのタイトル名
    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' Hands the title and the menu save kind to the base form, which reads them through these
        ' properties.
        pro_strGmnNm = pri_strGmnNm
        pro_JikkouKind = clsEnum.e_save_kind.kon
    End Sub
    ''' <summary>
    ''' Fills the shared key from the current combos and either the from or the to date, depending
    ''' on which button raised the event, and returns it through the ByRef prmkey. The menu kind is
    ''' always set to the planned kind here.
    ''' </summary>
    Private Sub uscDateFromTo_EvtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.EvtBtnClick
        '日付検索ボタンクリックイベント

        'キー情報設定
        pro_srtPrmkey.sisetu = CStr(uscSisetuCmb.Prp_SelectedValue)       '選択した施設
        pro_srtPrmkey.eda = CStr(uscEdaCmb.Prp_SelectedValue)        '選択した枝番

        ' Only the date for the pressed side goes into kon_day; the other side of the range is
        ' left unchanged.
        If fromTo = clsEnum.e_from_to.date_from Then
            pro_srtPrmkey.kon_day = uscDate.Prp_FromDate.ToString("yyyyMMdd")
        Else
            pro_srtPrmkey.kon_day = uscDate.Prp_ToDate.ToString("yyyyMMdd")
        End If
        pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei
        prmkey = pro_srtPrmkey


    End Sub
    ''' <summary>
    ''' Copies a chosen row back onto the form: select_inf(0) is the facility, (3) the branch number
    ''' and (4) the date. The date is first run through fncSetYmdSlash so that CDate receives a
    ''' slashed form.
    ''' </summary>
    Private Sub uscDateFromTo_EvtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.EvtSelected
        '日付検索ボタン選択イベント
        Dim strDate As String

        '選択日付をコンボにセット

        'コンボー選択時～
        uscSisetuCmb.Prp_SelectedValue = CInt(prmkey.select_inf(0))
        uscEdaCmb.Prp_SelectedValue = CInt(prmkey.select_inf(3))

        strDate = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
        If fromTo = clsEnum.e_from_to.date_from Then
            uscDate.Prp_FromDate = CDate(strDate)
        Else
            uscDate.Prp_ToDate = CDate(strDate)
        End If

    End Sub

    ''' <summary>
    ''' Runs the base setup first, then initialises the facility, branch and date controls from the
    ''' same shared key, so all three start from one set of conditions.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Dim cu_ThrowEx As clsShard.ThrowException
        Dim ex As Exception

        '-------------------------------------------------------------
        '機能：初期処理（ボタン、テキストボタンセット前に実行）
        '引数：
        '戻値：なし
        '備考：
        '-------------------------------------------------------------


        Try
            MyBase.subOvrInitBefore()

            '施設コンボ－初期設定
            uscSisetuCmb.subSetInit(pro_srtPrmkey, "", "", "", "")

            '枝番初期設定
            uscEdaCmb.subSetInit(pro_srtPrmkey, "", "", "", "")

            '日付初期設定
            uscDate.subSetInit(pro_srtPrmkey, "")

            '保存先フォルダ名を修正
            uscFolderName.Prp_Text &= "の献立"

        Catch cu_ThrowEx
            ' Adds this class and method to the route carried by the application exception and
            ' rethrows it unchanged.
            cu_ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex
            ' Any other exception is wrapped in the application exception, keeping the original as
            ' the inner exception and recording where it happened.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False, after showing the no-data message, when no menu rows match the base
    ''' conditions. Returning inside the Using still disposes the table.
    ''' </summary>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        '-------------------------------------------------------------
        '機能：実行ボタン押下時の処理　対象データチェック等（実行ボタン押下時処理）
        '引数：なし
        '戻値：False=処理中断　True=正常終了
        '備考：
        '-------------------------------------------------------------
        Dim cu_ThrowEx As clsShard.ThrowException
        Dim ex As Exception
        Dim cmdwhere As String

        Try
            '条件をセット
            cmdwhere = fncGetBaseWhere()

            'データを取得
            Using Tbl_Kon As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_kon1, "", cmdwhere, "", "", "", clsEnum.e_db_kind.data)

                '献立データがある？
                If Tbl_Kon.Rows.Count = 0 Then
                    '対象データなし
                    clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                    Return False
                End If
            End Using

        Catch cu_ThrowEx
            cu_ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns only the conditions, without the WHERE keyword. The optional prefix goes in front of
    ''' every column; for example "KS." turns the first condition into "KS.施設番号 = " followed by the
    ''' selected facility value.
    ''' </summary>
    Private Function fncGetBaseWhere(Optional ByVal prm_strAsTblNm As String = "") As String
        '-------------------------------------------------------------
        '機能：条件として、施設、時間区分、食種区分、献立枝番、献立日
        '       を共通にするため作成したWhere句の作成関数
        '引数：
        '戻値：where句
        '備考：
        '-------------------------------------------------------------
        Dim strWhere As String = ""

        ' {0} is the column prefix, {1}-{4} the numeric keys and {5}/{6} the quoted date bounds.
        ' Each line ends with a newline so later text can be appended directly.
        strWhere = "{0}施設番号 = {1} " & Environment.NewLine
        strWhere &= "AND {0}時間区分 = {2} " & Environment.NewLine
        strWhere &= "AND {0}食種区分 = {3} " & Environment.NewLine
        strWhere &= "AND {0}献立枝番 = {4} " & Environment.NewLine
        strWhere &= "AND {0}献立日 BETWEEN '{5}' AND '{6}' " & Environment.NewLine
        strWhere = String.Format(strWhere, prm_strAsTblNm, _
                                 uscSisetuCmb.Prp_SelectedValue, _
                                 pro_srtPrmkey.time_div, _
                                 pro_srtPrmkey.shokusyu_kbn, _
                                 uscEdaCmb.Prp_SelectedValue, _
                                 uscDate.Prp_FromDate.ToString("yyyyMMdd"), _
                                 uscDate.Prp_ToDate.ToString("yyyMMdd"))

        Return strWhere

    End Function
    ''' <summary>
    ''' Returns Nothing when none of the data-table queries produced a row, even though the system
    ''' and version statements were already requested.
    ''' </summary>
    Protected Overrides Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()

        Dim strWhere As String = ""
        Dim ret_sqlstr As String() = Nothing
        Dim iCntResult As Integer, iCntAllTotal As Integer, i As Integer
        Dim strVerExecCondition As String

        Dim StrA_MK_tbl As String
        Dim StrJoin_WK_WhereKM As String
        Dim StrJoin_WK_WhereMK As String

        Dim strInsArray_MK_Tables_Joins As String

        Try

            ' fncGetBaseWhere has no WHERE keyword, so it is added here for the per-table queries.
            strWhere = "WHERE " & fncGetBaseWhere()
            strVerExecCondition = ""
            ' Tab-separated record of the run conditions (facility code and name, branch code and
            ' name, from and to dates), stored with the version data together with the user's
            ' comment.
            strVerExecCondition = CStr(uscSisetuCmb.Prp_SelectedValue) & vbTab & _
                                  uscSisetuCmb.fncGetSelectedText() & vbTab & _
                                  CStr(uscEdaCmb.Prp_SelectedValue) & vbTab & _
                                  uscEdaCmb.fncGetSelectedText() & vbTab & _
                                  uscDate.Prp_FromDate.ToString("yyyyMMdd") & vbTab & _
                                  uscDate.Prp_ToDate.ToString("yyyyMMdd")


            '登録クエリーのみ取得
            ret_sqlstr = Nothing
            ' ret_sqlstr and this counter are handed to every helper below, and ret_sqlstr is what
            ' the method finally returns.
            iCntAllTotal = -1

            'システムキーマスタ
            subGetInsSqlSystemMst(prm_strDbConnTo, ret_sqlstr, iCntAllTotal)

            'バージョンデータ
            subGetInsSqlVerTbl(clsEnum.e_tblId.ver, ret_sqlstr, iCntAllTotal, pro_JikkouKind, uscComment.Prp_Text, strVerExecCondition)

            '＜献立情報＞
            '献立予定表
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konyti, ret_sqlstr, iCntAllTotal, 0, "", "")
            '献立管理情報
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_kon_memo, ret_sqlstr, iCntAllTotal, 0, "", "")
            '献立量
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konyti_ryo, ret_sqlstr, iCntAllTotal, 0, "", "")
            '献立食品
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konyti_shn, ret_sqlstr, iCntAllTotal, 0, "", "")

            '食品マスタ
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn, ret_sqlstr, iCntAllTotal, 0, "", "")
            ' Only the version entry carries the save kind, comment and condition text; the other
            ' tables pass 0 and empty strings.
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_fukugo, ret_sqlstr, iCntAllTotal, 0, "", "")
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_sei, ret_sqlstr, iCntAllTotal, 0, "", "")
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_ary_shn, ret_sqlstr, iCntAllTotal, 0, "", "")

            ' i adds up the counts from every data query below and decides whether anything is
            ' returned at the end.
            iCntResult = 0
            i = 0

            '献立予定表
            '献立表に料理数が１以上ある献立明細だけを登録する。（料理数０は出力されないから。）
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konyti, ret_sqlstr, iCntAllTotal, strWhere & " AND 料理数 > 0", False, "")
            ' Only the planned-menu count is added to the save message; the other tables' counts
            ' go only into i.
            pro_strSaveCntMsg &= Environment.NewLine & "処理件数　：[" & iCntResult & "] 件"    'iCntResult : 処理件数
            i += iCntResult

            '＜献立情報＞
            '献立管理情報
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_kon_memo, ret_sqlstr, iCntAllTotal, strWhere, False, "")
            i += iCntResult

            '献立量
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konyti_ryo, ret_sqlstr, iCntAllTotal, strWhere, False, "")
            i += iCntResult

            '献立食品
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konyti_shn, ret_sqlstr, iCntAllTotal, strWhere, False, "")
            i += iCntResult

            '＜食品マスタ＞
            StrA_MK_tbl = ""
            ' Join template that keeps only food rows used by the saved menus: a DISTINCT list of
            ' food group, code and branch number from the menu-food table, filtered by the base
            ' conditions with the KS. prefix. {0} is filled in later with the outer table name or
            ' alias.
            StrA_MK_tbl = "INNER JOIN (" 'INNER JOINをつけておく。
            StrA_MK_tbl = StrA_MK_tbl & "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
            StrA_MK_tbl = StrA_MK_tbl & "    FROM T_献立予定食品 KS "
            StrA_MK_tbl = StrA_MK_tbl & "    WHERE " & fncGetBaseWhere("KS.")
            StrA_MK_tbl = StrA_MK_tbl & ") SH "
            StrA_MK_tbl = StrA_MK_tbl & "ON  {0}.食品群 = SH.食品群  "
            StrA_MK_tbl = StrA_MK_tbl & "AND {0}.食品コード = SH.食品コード "
            StrA_MK_tbl = StrA_MK_tbl & "AND {0}.食品枝番 = SH.食品枝番 "

            '複合食品
            StrJoin_WK_WhereKM = String.Format(StrA_MK_tbl, "A")
            StrJoin_WK_WhereMK = StrJoin_WK_WhereKM
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_fukugo, ret_sqlstr, iCntAllTotal, StrJoin_WK_WhereMK, False, "")
            i += iCntResult

            ' Two filled copies, one for the food table and one for the composite-food table, go
            ' to the join builders used by the next three queries.
            StrJoin_WK_WhereKM = String.Format(StrA_MK_tbl, "M_食品")
            StrJoin_WK_WhereMK = String.Format(StrA_MK_tbl, "M_複合食品")

            '食品マスタ
            strInsArray_MK_Tables_Joins = fncGetArlJoinSql(StrJoin_WK_WhereKM, StrJoin_WK_WhereMK)
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn, ret_sqlstr, iCntAllTotal, strInsArray_MK_Tables_Joins, False, "")
            i += iCntResult

            '食品成分
            strInsArray_MK_Tables_Joins = fncGetSeibunJoinSql(StrJoin_WK_WhereKM, StrJoin_WK_WhereMK)
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_sei, ret_sqlstr, iCntAllTotal, strInsArray_MK_Tables_Joins, False, "")
            i += iCntResult

            '組合せ食品の配列データ
            strInsArray_MK_Tables_Joins = fncGetArlJoinSql(StrJoin_WK_WhereKM, StrJoin_WK_WhereMK)
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_shn, ret_sqlstr, iCntAllTotal, strInsArray_MK_Tables_Joins, False, "")
            i += iCntResult

            '共通配列単位マスタの取得
            '食品マスタ配列単位マスタ
            iCntResult = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_km, ret_sqlstr, iCntAllTotal, "", False, "")
            i += iCntResult

            'データ未作成
            If i = 0 Then Return Nothing

            Return ret_sqlstr

        Catch cu_ThrowEx As clsShard.ThrowException
            cu_ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

End Class
