''' <summary>
''' 原案保存画面 CLS
''' </summary>
''' <remarks></remarks>
Public Class frmBaseDkSaveGen

    ' 画面名称
    Private pri_strGmnNm As String = "献立原案保存"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm

        ' Marks this form as the original-draft save kind. The value is later passed to the
        ' version-table builder in fncOverGetMakeInsSql.
        pro_JikkouKind = clsEnum.e_save_kind.gen
    End Sub

    ''' <summary>
    ''' 日付クリック処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscDateFromTo_EvtBtnClick(ByVal fromTo As ComCalLib.clsEnum.e_from_to, ByRef prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscDate.evtBtnClick

        ' The "yyyyMM01" format keeps the year and month of the chosen from-date and forces the
        ' day to 01, so the key always points at the first of that month.
        pro_srtPrmkey.kon_day = uscDate.Prp_FromDate.ToString("yyyyMM01")
        pro_srtPrmkey.eda = uscEdaCmb.Prp_SelectedValue
        ' prmkey is ByRef, so assigning the updated shared key here hands the month and branch
        ' number back to the date control that raised the event.
        prmkey = pro_srtPrmkey
    End Sub

    ''' <summary>
    ''' 予定表選択処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscDateFromTo_EvtSelected(ByVal fromTo As ComCalLib.clsEnum.e_from_to, ByVal prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscDate.evtSelected

        ' Position 4 of select_inf carries the branch number of the picked schedule row, and
        ' position 1 carries its raw date.
        uscEdaCmb.Prp_SelectedValue = prmkey.select_inf(4)  ' 枝番

        ' The raw date is turned into slash form before CDate parses it.
        Dim strDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1), True)
        ' One handler serves both ends of the range, and fromTo decides whether the picked date
        ' becomes the from-date or the to-date.
        If fromTo = clsEnum.e_from_to.date_from Then
            uscDate.Prp_FromDate = CDate(strDate)
        Else
            uscDate.Prp_ToDate = CDate(strDate)
        End If

    End Sub

    ''' <summary>
    ''' コントロール初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            ' Base initialisation runs before the child controls are given pro_srtPrmkey.
            MyBase.subOvrInitBefore()

            uscEdaCmb.subSetInit(pro_srtPrmkey, "", "", "", "")
            ' The date control starts from today's date, passed as yyyyMMdd text.
            uscDate.subSetInit(pro_srtPrmkey, Date.Now.ToString("yyyyMMdd"))

            ' The suffix is appended to the folder-name text already present rather than replacing
            ' it.
            uscFolderName.Prp_Text &= "の原案"

        Catch ex As clsShard.ThrowException
            ' A ThrowException already wraps an earlier failure, so only this method's class and
            ' name are added to its route before rethrowing. Any other exception is wrapped once
            ' in the Catch below, which keeps its message and original exception.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 入出力内部　チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        Dim strWhere As String

        Try

            strWhere = fncGetBaseWhere()

            ' Loads k_gen1 rows for the current draft number, month, time class, meal type and
            ' branch. If none match, the no-data message is shown and False is returned to the
            ' caller.
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_gen1, , strWhere)
                If dt.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, , , False)
                    Return False
                End If
            End Using

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        ' Reached only when at least one row matched.
        Return True

    End Function

    ''' <summary>
    ''' Where句ベース取得
    ''' </summary>
    ''' <param name="prm_strAsTblNm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetBaseWhere(Optional ByVal prm_strAsTblNm As String = "") As String
        Dim strWhere As String = ""

        ' {0} is an optional alias prefix. For example, passing "KS." yields "KS.献立原案番号 = …", so
        ' the same condition serves both plain tables and the aliased subquery. Only 献立年月 is
        ' quoted; the other four values are inserted unquoted.
        strWhere = "{0}献立原案番号 = {1} " & Environment.NewLine
        strWhere &= "AND {0}献立年月 = '{2}' " & Environment.NewLine
        strWhere &= "AND {0}時間区分 =  {3} " & Environment.NewLine
        strWhere &= "AND {0}食種区分 =  {4} " & Environment.NewLine
        strWhere &= "AND {0}献立枝番 =  {5} " & Environment.NewLine

        ' The month comes from the from-date as yyyyMM and the branch from the combo box. The
        ' draft number, time class and meal type come from pro_srtPrmkey.
        strWhere = String.Format(strWhere, prm_strAsTblNm, pro_srtPrmkey.kon_gen_no, uscDate.Prp_FromDate.ToString("yyyyMM"), pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue)

        Return strWhere
    End Function

    ''' <summary>
    ''' 入出力内部　屋台骨データ作成処理Sql作成 オーバーライドを行う
    ''' マスタや自動登録日からデータを取得する場合に専用の処理を作成する
    ''' マスタデータ結合時に元からのテーブルの列名と結合後の場合に異なる場合は別名を定義しておく
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()
        ' Builds the INSERT statements for the save. System-master and version rows are added
        ' first with no condition, then a version entry for each data table, then the data rows
        ' filtered by the current draft key. The same alData and intMin are handed to every helper
        ' in turn. The result is Nothing when every data count is zero.
        Dim alData As String()       ' 出力データ(行)を格納する配列
        Dim intCnt As Integer
        Dim intCntAll As Integer

        Dim strWhere As String       ' 条件値
        Dim strEda As String         ' 枝番情報
        Dim strFrom As String


        Try
            Dim strMoto_join As String
            Dim strShn As String
            Dim strShnFukugo As String
            Dim strArlShn As String
            Dim strSeibun As String
            Dim intMin As Integer       ' Min

            ' 条件・コンボ選択枝番
            strWhere = "WHERE " & fncGetBaseWhere()
            strEda = ""     ' 枝番格納領域ｸﾘｱー
            ' The version row's extra columns are the branch value, the branch display text and
            ' the yyyyMM month, separated by tabs.
            strEda = uscEdaCmb.Prp_SelectedValue _
                    & vbTab & uscEdaCmb.fncGetSelectedText() _
                    & vbTab & uscDate.Prp_FromDate.ToString("yyyyMM")

            ' 選択行 INSERT文の　屋台骨作成
            alData = Nothing
            ' intMin starts at -1 before the first helper call and is then shared by all of them.
            intMin = -1

            ' システムマスタ挿入は無条件
            subGetInsSqlSystemMst(prm_strDbConnTo, alData, intMin)
            ' ヴァージョンテーブル挿入は無条件
            subGetInsSqlVerTbl(clsEnum.e_tblId.ver, alData, intMin, pro_JikkouKind, uscComment.Prp_Text, strEda)

            ' その他のテーブルはヴァージョンテーブルに挿入する列がないのでvbTABは空
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konbase, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konbase_memo, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konbase_ryo, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.t_konbase_shn, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_fukugo, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_sei, alData, intMin, 0)
            subGetInsSqlVerTbl(clsEnum.e_tblId.m_ary_shn, alData, intMin, 0)

            ' T_献立基本 rows are further limited to 料理数 > 0, while the three detail tables use the
            ' plain key condition.
            intCnt = 0
            intCntAll = 0

            '■T_献立基本 更新データ
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konbase, alData, intMin _
                                        , strWhere & "AND 料理数 > 0" _
                                        )
            ' Only the T_献立基本 count is written into the save message; the other tables only add to
            ' intCntAll.
            pro_strSaveCntMsg &= Environment.NewLine & "処理件数　：[" & intCnt & "] 件"

            intCntAll += intCnt

            'T_献立基本明細 更新データ
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konbase_memo, alData, intMin, strWhere)
            intCntAll += intCnt


            'T_献立基本料理 更新データ
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konbase_ryo, alData, intMin, strWhere)
            intCntAll += intCnt


            'T_献立基本食品 更新データ
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.t_konbase_shn, alData, intMin, strWhere)
            intCntAll += intCnt


            'M_食品 更新データ
            'M_複合食品 更新データ（M_食品or子は同時データ取得）
            strFrom = ""
            ' Restricts master rows to the foods this draft uses, via a DISTINCT subquery over
            ' T_献立基本食品 aliased KS with the "KS."-prefixed base condition. {0} is the alias of the
            ' outer table and is filled in later.
            strFrom = "INNER JOIN ("
            strFrom &= "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
            strFrom &= "    FROM T_献立基本食品 KS "
            strFrom &= "    WHERE " & fncGetBaseWhere("KS.")
            strFrom &= ") SH "
            strFrom &= "ON  {0}.食品群 = SH.食品群  "
            strFrom &= "AND {0}.食品コード = SH.食品コード "
            strFrom &= "AND {0}.食品枝番 = SH.食品枝番 "

            ' For M_複合食品 the outer table is referred to by the alias A.
            strMoto_join = String.Format(strFrom, "A")
            strShnFukugo = strMoto_join
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_fukugo, alData, intMin, (strShnFukugo))
            intCntAll += intCnt

            ' M_食品 または M_複合食品系を取得する場合
            '   ・SELECTは2階層の可能性が存在するため、サブクエリーにて明細を取得する
            strMoto_join = String.Format(strFrom, "M_食品")
            strShnFukugo = String.Format(strFrom, "M_複合食品")

            ' M_食品取得
            strShn = fncGetArlJoinSql(strMoto_join, strShnFukugo)
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn, alData, intMin, (strShn))
            intCntAll += intCnt

            'M_食品_成分 付隨データ（M_食品と同時データ取得想定
            strSeibun = fncGetSeibunJoinSql(strMoto_join, strShnFukugo)
            ' The component rows use the same pair of joins as M_食品, so they cover the same set of
            ' foods.
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_sei, alData, intMin, strSeibun)
            intCntAll += intCnt

            'M_アレルギー_食品 付隨データ（M_食品と同時データ取得想定
            strArlShn = fncGetArlJoinSql(strMoto_join, strShnFukugo)
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_shn, alData, intMin, strArlShn)
            intCntAll += intCnt


            ' アレルギー物質マスタ 
            intCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_km, alData, intMin)
            intCntAll += intCnt


            ' The allergen-substance master is read with no condition, so its rows alone can make
            ' intCntAll non-zero. Nothing is returned only when all data tables were empty, even
            ' though alData may already hold the system and version statements.
            If intCntAll = 0 Then
                Return Nothing
            End If

            '値を返す
            Return alData

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Function


End Class
