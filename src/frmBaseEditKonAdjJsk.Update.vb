' Saves one day's actual menu record for the facility, time division, meal type and branch chosen
' on the form, and can also write an empty copy of that record into work tables. subOvrUpdate
' builds everything from pro_srtPrmkey.kon, so that array must already hold the dishes when it
' runs; subOvrUpdateBefore is the step here that calls subSetKonMem ahead of saving. The save
' collects every statement in one string array: deletes of the day's header, dish and food rows
' come first, then fresh inserts built from the dishes and the environment fields typed on the
' form. A changed picture is written through a separate connection, the screen is reread, and the
' edit flag is cleared even if the save fails. subMakeWkTbl writes the same three-level shape into
' prefixed work tables, using plan amounts and zeros or blanks where actual results would go, and
' subSetColNo lays out the per-person column groups of the grid.
Option Strict On
Option Explicit On
Option Infer Off

Imports FarPoint.Win.Spread
Imports System.Text
Imports FarPoint.Win.Spread.CellType


Partial Public Class frmBaseEditKonAdjJsk
    Inherits ComCalLib.frmBaseEditKonAdjOrg

    ''' <summary>
    ''' 保存前に一覧の料理を pro_srtPrmkey.kon へ移します。
    ''' </summary>
    Protected Overrides Sub subOvrUpdateBefore()
        ' A clsShard.ThrowException from subSetKonMem is rethrown after this method's type and
        ' name are appended to its path, and any other exception is wrapped in a new
        ' ThrowException carrying the same two names, so the caller receives a ThrowException
        ' either way.
        Try
            subSetKonMem()
        Catch oExp As clsShard.ThrowException
            oExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExp As System.Exception
            Throw New clsShard.ThrowException(oExp.Message, oExp, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the whole day's record rather than updating rows in place: anything the dish list
    ''' no longer holds is deleted and not reinserted.
    ''' </summary>
    Protected Overloads Overrides Sub subOvrUpdate()
        Try

            Dim strSQL() As String
            Dim intCnt As Integer

            Dim intKeyRcdCnt As Integer
            Dim intMeiRcdCnt As Integer
            Dim intHitRcdCnt As Integer
            Dim intRyoSu As Integer
            Dim intRyoNo As Integer

            Dim strTime As String
            Dim strWhere As String
            Dim strWhereM As String
            Dim strMeiWhere As String
            Dim strField As String
            Dim strHitField() As String
            Dim strValu As String
            Dim strCol As String
            Dim strTmp As String
            Dim strMoji As String

            Dim strTenki As String
            Dim strZanShusyoku As String
            Dim strBiko As String

            Dim blnMove As Boolean

            strSQL = Nothing
            ' Starting at -1 means each "+= 1, ReDim Preserve" pair grows the array by one slot
            ' and writes the new statement into it, the first landing at index 0.
            intKeyRcdCnt = -1

            ' DBのUPDATE時間 取得
            strTime = pro_clsDb.fncGetUpdTime()

            strWhereM = ""
            strMeiWhere = ""
            strWhere = ""
            strHitField = New String(4) {}
            strValu = ""
            strField = ""
            strZanShusyoku = ""
            strBiko = ""

            blnMove = False

            ' ==20090820== START
            strValu = "  {0},{1},{2},{3}"   ' No.4-0 不具合修正 2011/03/30
            ' ==20090820== END

            strValu = String.Format(strValu, uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue)
            ' The first Format has already filled the four key numbers, and this appends a fresh
            ' {0} that is filled later with the menu day, so strValu is a two-stage template;
            ' facility 3, time 1, meal type 2 and branch 0 give "  3,1,2,0,'{0}' ".
            strValu += ",'{0}' "

            '=====================================================================
            '実績データ削除
            strWhereM = "{0}施設番号 = {1} "
            strWhereM += "AND {0}時間区分 = {2} "
            strWhereM += "AND {0}食種区分 = {3} "
            strWhereM += "AND {0}献立枝番 = {4} "
            ' Passing the literal "{0}" as the first argument puts the placeholder back into the
            ' result, so a column prefix can still be chosen later while the key values are
            ' already fixed; the day clause appended next uses {0} and {1} for the same reason.
            strWhereM = String.Format(strWhereM, "{0}", uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue)
            strWhereM += "AND {0}献立日 = '{1}' "
            '=====================================================================

            strField = String.Format(strValu, pro_srtPrmkey.kon_day)
            ' An empty prefix yields plain column names, e.g. "施設番号 = 3 AND 時間区分 = 1 AND 食種区分 = 2
            ' AND 献立枝番 = 0 AND 献立日 = '<day>' ", shared by all three deletes.
            strWhere = String.Format(strWhereM, "", pro_srtPrmkey.kon_day)

            intKeyRcdCnt += 1
            ReDim Preserve strSQL(intKeyRcdCnt)
            ' The three deletes use the same WHERE clause and sit ahead of every INSERT in the
            ' array, so the day's header, dish and food rows are cleared before they are written
            ' again.
            strSQL(intKeyRcdCnt) = "DELETE FROM T_献立実績 WHERE " & strWhere
            intKeyRcdCnt += 1
            ReDim Preserve strSQL(intKeyRcdCnt)
            strSQL(intKeyRcdCnt) = "DELETE FROM T_献立実績料理 WHERE " & strWhere
            intKeyRcdCnt += 1
            ReDim Preserve strSQL(intKeyRcdCnt)
            strSQL(intKeyRcdCnt) = "DELETE FROM T_献立実績食品 WHERE " & strWhere

            strCol = ""
            strTmp = ""

            intRyoSu = 0

            ' == 20090629 == Start
            strTenki = ""

            ' The 24 placeholders {0}–{23} match the 24 text boxes below one-to-one, and each box
            ' is passed through fncStzSql before being placed between quotes.
            strTenki = ",'{0}' [天気] "
            strTenki += ",'{1}' [気温1], '{2}' [気温2] "
            strTenki += ",'{3}' [湿度1], '{4}' [湿度2] "
            strTenki += ",'{5}' [残菜量1],'{6}' [残菜量2],'{7}' [残菜量3] "
            strTenki += ",'{8}' [冷蔵庫温度1], '{9}' [冷蔵庫温度2] "
            strTenki += ",'{10}' [冷凍庫温度1], '{11}' [冷凍庫温度2] "
            strTenki += ",'{12}' [保冷庫温度1], '{13}' [保冷庫温度2] "
            strTenki += ",'{14}' [牛乳保管庫温度1], '{15}' [牛乳保管庫温度2] "
            strTenki += ",'{16}' [食材保管庫温度1], '{17}' [食材保管庫温度2] "
            strTenki += ",'{18}' [残留塩素1], '{19}' [残留塩素2] "
            strTenki += ",'{20}' [午前作業終了時], '{21}' [午前作業終了分] "
            strTenki += ",'{22}' [午後作業終了時], '{23}' [午後作業終了分] "

            strTenki = String.Format(strTenki, _
                                            pro_clsDb.fncStzSql(uscEnvTenTenki.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvTenKion1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvTenKion2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvTenShitudo1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvTenShitudo2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvZanShusyoku.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvZanGyunyu.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvZanFukusyoku.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknReizou1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknReizou2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknReitou1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknReitou2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknHorei1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknHorei2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknGyunyuHokan1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknGyunyuHokan2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknShokuHokan1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknShokuHokan2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknEnso1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvHknEnso2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvSagyoAM1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvSagyoAM2.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvSagyoPM1.Prp_Text), _
                                            pro_clsDb.fncStzSql(uscEnvSagyoPM2.Prp_Text) _
                                           )

            ' == 20090629 == End

            '=================================================================
            ' 献立DB 追加
            '=================================================================
            intKeyRcdCnt += 1
            ReDim Preserve strSQL(intKeyRcdCnt)
            ' INSERT ... SELECT without a column list places values by position, so this SELECT
            ' must follow the table's column order exactly; the bracketed aliases are only labels.
            strSQL(intKeyRcdCnt) = "INSERT INTO T_献立実績 "
            strSQL(intKeyRcdCnt) += "SELECT " & strField
            strSQL(intKeyRcdCnt) += ",{0} [料理数] "
            strSQL(intKeyRcdCnt) += ",'{1}' [イメージファイル] "
            strSQL(intKeyRcdCnt) += ",{2} [献立区分] "
            ' strTenki already holds user text and the whole statement goes through String.Format
            ' again below; doubling its braces makes that second pass print them literally instead
            ' of reading them as placeholders or throwing FormatException on a stray brace.
            strSQL(intKeyRcdCnt) += strTenki.Replace("{", "{{").Replace("}", "}}")      ' == 20090629 ==
            ' ==20090813== START
            strSQL(intKeyRcdCnt) += ",1 [実績登録フラグ] "

            ' == 20090901 == Start
            strSQL(intKeyRcdCnt) += ",'{3}', '{4}' "
            ' == 20090901 == End
            ' ==20090813== END
            strSQL(intKeyRcdCnt) = String.Format(strSQL(intKeyRcdCnt), _
                            pro_srtPrmkey.kon.Length, _
                            pri_ImgId, _
                            uscKonKbn.Prp_SelectedValue, _
                            pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strTime)

            '=====================================================================
            '料理実績、食品実績DB追加
            '=====================================================================

            strMoji = ""              '個付表示
            intRyoNo = 0

            ' One dish row per entry of pro_srtPrmkey.kon, each followed by its own food rows; an
            ' empty kon leaves only the header row with a dish count of 0.
            For intCnt = 0 To pro_srtPrmkey.kon.Length - 1
                '料理
                strMeiWhere = String.Format(strWhereM, "", pro_srtPrmkey.kon_day) & " AND 料理番号={0}"
                strWhere = String.Format(strMeiWhere, pro_srtPrmkey.kon(intCnt).ryo_no.ToString)

                intKeyRcdCnt += 1
                ReDim Preserve strSQL(intKeyRcdCnt)
                ' Dish rows reuse strField, the already filled key-and-day prefix, as {0}; name
                ' and kana are escaped and quoted, numeric fields go in unquoted, and {10}/{11}
                ' carry user name and update time.
                strSQL(intKeyRcdCnt) = "INSERT INTO T_献立実績料理 "
                strSQL(intKeyRcdCnt) += "SELECT {0} "
                strSQL(intKeyRcdCnt) += ", {1} [料理番号] "
                strSQL(intKeyRcdCnt) += ", {2} [明細数] "
                strSQL(intKeyRcdCnt) += ", {3} [調理形態大分類] "
                strSQL(intKeyRcdCnt) += ", {4} [調理形態小分類] "
                strSQL(intKeyRcdCnt) += ",'{5}' [料理名] "
                strSQL(intKeyRcdCnt) += ",'{6}' [料理名かな] "
                strSQL(intKeyRcdCnt) += ",'' [調理指示] "
                strSQL(intKeyRcdCnt) += ", {7} [残食量],{8} [出来上がり重量],{9} [残食率] "
                ' ==20090820== START
                strSQL(intKeyRcdCnt) += ",'{10}','{11}'"
                ' ==20090820== END
                strSQL(intKeyRcdCnt) = _
                    String.Format(strSQL(intKeyRcdCnt), _
                                  strField, _
                                  pro_srtPrmkey.kon(intCnt).ryo_no, _
                                  pro_srtPrmkey.kon(intCnt).mei_cnt, _
                                  pro_srtPrmkey.kon(intCnt).t_dai, _
                                  pro_srtPrmkey.kon(intCnt).t_sho, _
                                  pro_clsDb.fncStzSql(pro_srtPrmkey.kon(intCnt).name), _
                                  pro_clsDb.fncStzSql(pro_srtPrmkey.kon(intCnt).kana), _
                                  pro_srtPrmkey.kon(intCnt).zan_vol, _
                                  pro_srtPrmkey.kon(intCnt).zan_dekiagari, pro_srtPrmkey.kon(intCnt).zan_ritu, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strTime)

                ' == 20090724 == 食品追加
                '=====================================================================
                strMeiWhere = strWhere & " AND 連番={0} AND 個付番号={1}"

                ' Kept so every food row of this dish carries the same 料理番号 as {3}.
                intRyoNo = pro_srtPrmkey.kon(intCnt).ryo_no

                '配列
                For intMeiRcdCnt = 0 To pro_srtPrmkey.kon(intCnt).shn.Length - 1

                    strWhere = String.Format(strMeiWhere, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).mei_no, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).koduke_no)

                    strMoji = ",{0},{1},{2}"

                    ' Builds the two per-person groups, indexes 0 and 1, as ",amount,grams,actual
                    ' use"; Val reduces the actual use to its leading number, and since each group
                    ' starts with a comma, joining them gives six values, e.g. 1, 50 and "48.5"
                    ' become ",1,50,48.5".
                    For intHitRcdCnt = 0 To 1
                        strHitField(intHitRcdCnt) = String.Format(strMoji, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).hitori(intHitRcdCnt).h_bun, _
                                            pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).hitori(intHitRcdCnt).h_g, Val(pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).hitori(intHitRcdCnt).jsk_use_vol))
                    Next

                    intKeyRcdCnt += 1
                    ReDim Preserve strSQL(intKeyRcdCnt)
                    ' Each food row repeats the key-and-day prefix, takes the dish number saved
                    ' above for 料理番号, passes the delivery quantity through Val like the actual
                    ' use, and escapes shnEda as the only quoted food field.
                    strSQL(intKeyRcdCnt) = "INSERT INTO T_献立実績食品 "
                    strSQL(intKeyRcdCnt) += "SELECT {0} "
                    strSQL(intKeyRcdCnt) += ", {1} [連番] "               ' 20120321
                    strSQL(intKeyRcdCnt) += ", {2} [個付番号] "
                    strSQL(intKeyRcdCnt) += ", {3} [料理番号] "
                    strSQL(intKeyRcdCnt) += ", {4} [個付フラグ],{5} [個付内容量] "
                    strSQL(intKeyRcdCnt) += ", {6} [食品群],{7} [食品コード],'{8}' [食品枝番] "
                    strSQL(intKeyRcdCnt) += ", {9} [一人分量単位], {10} [使用量単位] "
                    ' {11} has no comma of its own because the joined per-person groups bring
                    ' their own leading commas.
                    strSQL(intKeyRcdCnt) += "  {11} "
                    strSQL(intKeyRcdCnt) += ", {12} [熱損耗フラグ] "
                    strSQL(intKeyRcdCnt) += ", {13} [切り方コード] "
                    strSQL(intKeyRcdCnt) += ", {14} [産地コード] "
                    strSQL(intKeyRcdCnt) += ", {15} [納品量] "   ' ==20090820==
                    strSQL(intKeyRcdCnt) += ", {16} [納品量単位] "   ' ==20090820==
                    strSQL(intKeyRcdCnt) += ", {17} [納品単価] "   ' ==20090820==
                    strSQL(intKeyRcdCnt) += ", {18} [納品業者コード] "   ' ==20090820==
                    strSQL(intKeyRcdCnt) += ", {19} [予定連番] "
                    strSQL(intKeyRcdCnt) += ", {20} [料理内表示番号] "
                    ' ==20090820== START
                    strSQL(intKeyRcdCnt) += ",'{21}','{22}' "
                    ' ==20090820== END
                    strSQL(intKeyRcdCnt) = _
                        String.Format(strSQL(intKeyRcdCnt), _
                                        strField, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).mei_no, _
                                        pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).koduke_no, intRyoNo, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).koduke_flg, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).koduke_naiyo, _
                                        pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).shnGun, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).shnCode, pro_clsDb.fncStzSql(pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).shnEda), pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).jsk_h_tani, _
                                        pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).jsk_u_tani, strHitField(0) & strHitField(1), _
                                        pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).netu, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).cut_cd, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).sanchi_cd, _
                                        Val(pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).nhn_vol), pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).nhn_tani, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).tanka, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).gyo_cd, _
                                        pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).yti_mei_no, pro_srtPrmkey.kon(intCnt).shn(intMeiRcdCnt).disp_no, _
                                        pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strTime)
                Next

                '=====================================================================
            Next

            ' The whole array, deletes first and then header, dish and food inserts in that order,
            ' goes to fncDbExec in one call with an empty connection string, unlike the picture
            ' statements below.
            pro_clsDb.fncDbExec(strSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.sql_server)

            '2009/04/07 追加
            If pri_ImgId <> pri_ImgIdInit Then
                '新イメージID
                Erase strSQL
                ' Erase drops the menu statements, so restarting the counter at -1 builds the
                ' picture statements in a fresh array.
                intKeyRcdCnt = -1

                intKeyRcdCnt += 1
                ReDim Preserve strSQL(intKeyRcdCnt)
                ' The row under the id recorded at load is deleted first; when pri_img is Nothing
                ' no INSERT follows, so the old picture is only removed.
                strSQL(intKeyRcdCnt) = String.Format("DELETE FROM M_画像管理 WHERE ID = '{0}'", pri_ImgIdInit)
                If IsNothing(pri_img) = False Then
                    Dim bytImage As Byte()
                    Dim strImageHead As String
                    bytImage = pro_clsCom.ImageToByteArray(pri_img)
                    ' BitConverter gives text such as "0A-FF"; removing the dashes yields "0AFF",
                    ' which the INSERT writes as the binary literal 0x0AFF.
                    strImageHead = BitConverter.ToString(bytImage).Replace("-", "")
                    intKeyRcdCnt += 1
                    ReDim Preserve strSQL(intKeyRcdCnt)
                    strSQL(intKeyRcdCnt) = String.Format("INSERT INTO M_画像管理 SELECT '{0}', 0x{1}", pri_ImgId, strImageHead)
                End If
                ' Uses clsShard.pub_CnStrPic, so these statements run against the picture
                ' connection rather than the one used for the menu data.
                pro_clsDb.fncDbExec(strSQL, clsShard.pub_CnStrPic, Nothing, 1, 10, clsEnum.e_db_kind.sql_server)
            End If

            ' Rereading refreshes the grid and controls from what was just written, and only
            ' afterwards is focus put on row 1 of the name column.
            subOvrRead()

            spdList.subSetActiveCell(1, e_col_no.name, clsEnum.e_focus_set.fcs_next)  ' 20120321
        Catch oExp As clsShard.ThrowException
            ' Same path-appending and wrapping as in subOvrUpdateBefore; the Finally block still
            ' runs after either rethrow.
            oExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExp As System.Exception
            Throw New clsShard.ThrowException(oExp.Message, oExp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Runs on success and failure alike, so the form leaves edit mode even when a
            ' statement fails and the exception propagates.
            subOvrSetEditFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' 料理実績、食品実績用ワークテーブル作成
    ''' </summary>
    Protected Sub subMakeWkTbl()
        ' Writes the day's record into the three work tables from the plan values in
        ' pro_srtPrmkey.kon, with actual-only fields set to 0 or blank, following the same header,
        ' dish, food order as subOvrUpdate.
        Try
            Dim oSb As StringBuilder = New StringBuilder        ' 20120321

            Dim strSQL() As String                              ' 20120321
            Dim intCnt As Integer                               ' 20120321
            Dim strWkTbl(2) As String                           ' 20120321
            Dim astrValue(4) As String                          ' 20120322

            Dim strField As String                              ' 20120321
            Dim strMoji As String
            Dim intKeyRcdCnt As Integer
            Dim intMeiRcdCnt As Integer
            Dim intCnt2 As Integer
            Dim intRyoNo As Integer

            strSQL = Nothing                                    ' 20120321
            intKeyRcdCnt = -1                                   ' 20120321

            ' ワークテーブル名
            strWkTbl(0) = clsShard.pub_strWkPlace & "T_献立実績"         ' 20120321
            ' Each name is clsShard.pub_strWkPlace followed by the name of one of the three result
            ' tables, so the statements below write the same three-level layout to the work
            ' location.
            strWkTbl(1) = clsShard.pub_strWkPlace & "T_献立実績料理"     ' 20120321
            strWkTbl(2) = clsShard.pub_strWkPlace & "T_献立実績食品"     ' 20120321

            strMoji = ""
            intRyoNo = 0

            ' ワークテーブル初期化                              ' 20120321
            For intCnt = 0 To strWkTbl.Length - 1               ' 20120321
                intKeyRcdCnt += 1                               ' 20120321
                ReDim Preserve strSQL(intKeyRcdCnt)             ' 20120321
                ' DELETE without WHERE clears every row of each work table, so afterwards they
                ' hold only the record inserted below.
                strSQL(intKeyRcdCnt) = String.Format("DELETE FROM {0}", strWkTbl(intCnt)) ' 20120321
            Next                                                ' 20120321

            '=================================================================
            ' 献立DB 作成
            '=================================================================
            strField = ""
            strField = "  {0}  [施設番号] "                ' 20120321
            strField += ", {1}  [時間区分] "                ' 20120321
            strField += ", {2}  [食種区分] "                ' 20120321
            strField += ", {3}  [献立枝番] "                ' 20120321
            strField += ",'{4}' [献立日] "                  ' 20120321

            ' The keys come from pro_srtPrmkey.sisetu and .eda and the day from
            ' uscDate.Prp_FromDate as yyyyMMdd, not from the combos used by subOvrUpdate;
            ' everything is filled at once, so no placeholder is left for later.
            strField = String.Format(strField, pro_srtPrmkey.sisetu, _
                            pro_srtPrmkey.time_div, _
                            pro_srtPrmkey.shokusyu_kbn, _
                            pro_srtPrmkey.eda, _
                            uscDate.Prp_FromDate.ToString("yyyyMMdd") _
                            )

            intKeyRcdCnt += 1
            ReDim Preserve strSQL(intKeyRcdCnt)
            strSQL(intKeyRcdCnt) = String.Format("INSERT INTO {0} ", strWkTbl(0))       ' 20120321
            strSQL(intKeyRcdCnt) += "SELECT {0} "                                       ' 20120321
            strSQL(intKeyRcdCnt) += ", {1} [料理数] "                                   ' 20120321
            strSQL(intKeyRcdCnt) += ",'' [イメージファイル] ,0 [献立区分] "       ' 20120321
            ' The two runs of twelve empty strings fill the 24 environment positions that
            ' subOvrUpdate fills from strTenki, keeping later values such as the registration flag
            ' in the same positions.
            strSQL(intKeyRcdCnt) += ",'','','','','','','','','','','','' "              ' 20120321
            strSQL(intKeyRcdCnt) += ",'','','','','','','','','','','','' "              ' 20120321
            strSQL(intKeyRcdCnt) += ",1 [実績登録フラグ] "                 ' 20120321
            ' ==20090820== START
            strSQL(intKeyRcdCnt) += ",'','' "            ' 20120321
            ' ==20090820== END
            strSQL(intKeyRcdCnt) = String.Format(strSQL(intKeyRcdCnt), _
                            strField, pro_srtPrmkey.kon.Length)         ' 20120321

            '=====================================================================
            '料理実績、食品実績DB追加
            '=====================================================================
            For intCnt = 0 To pro_srtPrmkey.kon.Length - 1                    ' 20120321
                ' Only the keys, counts, cooking-form codes, name and kana come from the dish;
                ' leftover amount, finished weight and leftover rate are written as 0.
                With pro_srtPrmkey.kon(intCnt)                                      ' 20120321
                    '料理
                    intKeyRcdCnt += 1                                    ' 20120321
                    ReDim Preserve strSQL(intKeyRcdCnt)                  ' 20120321

                    ' The builder is emptied before each statement, so a dish or food template
                    ' never carries text from the previous row.
                    oSb.Length = 0                                          ' 20120321
                    oSb.Clear()                                             ' 20120321

                    oSb.Append(String.Format("INSERT INTO {0} ", strWkTbl(1)))
                    oSb.Append("SELECT {0} ")
                    oSb.Append(", {1} [料理番号] ")
                    oSb.Append(", {2} [明細数] ")
                    oSb.Append(", {3} [調理形態大分類] ")
                    oSb.Append(", {4} [調理形態小分類] ")
                    oSb.Append(",'{5}' [料理名] ")
                    oSb.Append(",'{6}' [料理名かな] ")
                    oSb.Append(",'' [調理指示] ")
                    oSb.Append(",0 [残食量],0 [出来上がり重量],0 [残食率] ")
                    ' ==20090820== START
                    oSb.Append(",'','' ")
                    ' ==20090820== END

                    strSQL(intKeyRcdCnt) = String.Format(oSb.ToString, _
                                                         strField, _
                                                         .ryo_no, _
                                                         .mei_cnt, _
                                                         .t_dai, _
                                                         .t_sho, _
                                                         pro_clsDb.fncStzSql(.name), _
                                                         pro_clsDb.fncStzSql(.kana))

                    ' == 20090724 == 食品追加
                    '=====================================================================
                    intRyoNo = .ryo_no

                    '配列
                    For intMeiRcdCnt = 0 To .shn.Length - 1
                        With .shn(intMeiRcdCnt)
                            strMoji = ",{0},{1},{2} "

                            For intCnt2 = 0 To 1                                            ' 20120322
                                ' Uses u_vol, the planned use, where subOvrUpdate uses
                                ' jsk_use_vol, so the per-person groups hold plan values; each
                                ' triple keeps its leading comma, as in subOvrUpdate.
                                astrValue(intCnt2) = String.Format(strMoji, .hitori(intCnt2).h_bun, .hitori(intCnt2).h_g, .hitori(intCnt2).u_vol)
                            Next

                            intKeyRcdCnt += 1                                        ' 20120321
                            ReDim Preserve strSQL(intKeyRcdCnt)                      ' 20120321

                            oSb.Length = 0                                          ' 20120321
                            oSb.Clear()
                            oSb.Append(String.Format("INSERT INTO {0} ", strWkTbl(2)))      ' 20120321
                            oSb.Append("SELECT {0}")
                            ' The alias [明細番号] differs from subOvrUpdate's [連番], but with no
                            ' column list the value goes to the column at that position, whatever
                            ' the alias says.
                            oSb.Append(", {1} [明細番号] ")
                            oSb.Append(", {2} [個付番号] ")
                            oSb.Append(", {3} [料理番号] ")
                            oSb.Append(", {4} [個付フラグ], {5} [個付内容量] ")
                            oSb.Append(", {6} [食品群],{7} [食品コード],'{8}' [食品枝番] ")
                            ' h_tani and u_tani are the plan units, where subOvrUpdate writes
                            ' jsk_h_tani and jsk_u_tani.
                            oSb.Append(", {9} [一人分量単位], {10} [使用量単位] ")
                            oSb.Append("  {11} ")
                            oSb.Append(", {12} [熱損耗フラグ] ")
                            oSb.Append(", 0 [切り方コード] ")
                            oSb.Append(", {13} [産地コード] ")
                            ' The four zeros take the delivery quantity, unit, price and vendor
                            ' positions that subOvrUpdate fills, while cut code and planned
                            ' sequence are fixed at 0 around them.
                            oSb.Append(", 0,0,0,0 ")
                            oSb.Append(", 0 [予定連番] ")
                            oSb.Append(", {14} [料理内表示番号] ")
                            ' ==20090820== START
                            oSb.Append(",'','' ")
                            ' ==20090820== END
                            strSQL(intKeyRcdCnt) = _
                                String.Format(oSb.ToString(), _
                                              strField, _
                                              .mei_no, _
                                              .koduke_no, _
                                              intRyoNo, _
                                              .koduke_flg, .koduke_naiyo, _
                                              .shnGun, .shnCode, pro_clsDb.fncStzSql(.shnEda), _
                                              .h_tani, .u_tani, astrValue(0) & astrValue(1), _
                                              .netu, _
                                              .sanchi_cd, _
                                              .disp_no)
                        End With
                    Next
                    '=====================================================================
                End With
            Next
            ' All work-table statements, deletes first, go to fncDbExec in one array with the same
            ' arguments as the menu save.
            pro_clsDb.fncDbExec(strSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.sql_server)
        Catch oExp As clsShard.ThrowException
            oExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                         System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExp As System.Exception
            Throw New clsShard.ThrowException(oExp.Message, oExp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 項目列定義
    ''' </summary>
    ''' <param name="prm_key">鍵紐付きフラグ値(必須)</param>
    Public Overrides Sub subSetColNo( _
                            ByVal prm_key As Integer, _
                            ByVal prm_ryo_shn_inf As Integer, _
                            ByVal prm_s_tani_no As Integer, _
                            ByVal prm_s_tani_name As Integer, _
                            ByVal prm_s_tani_kanzan As Integer, _
                            ByVal prm_s_tani_tanka As Integer, _
                            ByVal prm_k_h_g As Integer, _
                            ByVal prm_k_naiyo As Integer, _
                            ByVal prm_k_tanka As Integer, _
                            ByVal prm_no As Integer, _
                            ByVal prm_ryo_ico As Integer, _
                            ByVal prm_shn_ico As Integer, _
                            ByVal prm_ryo_no As Integer, _
                            ByVal prm_name As Integer, _
                            ByVal prm_kozuke As Integer, _
                            ByVal prm_netusonn As Integer, _
                            ByVal prm_haiki As Integer, _
                            ByVal prm_hitori_start As Integer, _
                            ByVal prm_eiyoka_hitori As Integer, _
                            ByVal prm_eiyoka_start As Integer, _
                            Optional ByVal prm_cut_cd As Integer = -99, _
                            Optional ByVal prm_cut_name As Integer = -99, _
                            Optional ByVal prm_gyo_cd As Integer = -99, _
                            Optional ByVal prm_gyo_name As Integer = -99, _
                            Optional ByVal prm_tanka As Integer = -99, _
                            Optional ByVal prm_tanka_tani As Integer = -99, _
                            Optional ByVal prm_tyouri_siji_txt As Integer = -99, _
                            Optional ByVal tyouri_siji_btn As Integer = -99, _
                            Optional ByVal prm_htu_start As Integer = -99, _
                            Optional ByVal prm_nhn_start As Integer = -99, _
                            Optional ByVal prm_nhn_money As Integer = -99, _
                            Optional ByVal prm_sanchi_cd As Integer = -99, _
                            Optional ByVal prm_sanchi_name As Integer = -99, _
                            Optional ByVal prm_biko As Integer = -99, _
                            Optional ByVal prm_zan_dekiagari_kg As Integer = -99, _
                            Optional ByVal prm_zan_zansyoku_kg As Integer = -99, _
                            Optional ByVal prm_zan_zanshoku_ritu As Integer = -99)
        ' None of the incoming arguments is read: the per-person starts are computed below, and
        ' this grid's own e_col_no numbers are then passed to pro_clsKonEditJsk.subSetColNo in
        ' parameter order, with deki_jyor_ryo, zan_ryo_no and zan_ryo_rt filling its last three
        ' slots.
        Dim intCnt As Integer

        ' Each per-person group is seven columns wide, as in clsKonEditJsk: per-person amount,
        ' unit and grams, then planned use and its unit, then actual use and its unit.
        For intCnt = 0 To pro_SetTaniCnt - 1
            ' Each group is 5 + pro_JskUseColCnt columns wide; for instance with h_bun1_start 20
            ' and pro_JskUseColCnt 2, group 1 starts at 27, its planned use at 30 and its actual
            ' use at 32, and group 0 starts at 20 itself.
            pro_intHitoriColStart(intCnt) = e_col_no.h_bun1_start + (5 + pro_JskUseColCnt) * intCnt
            pro_intUseColStart(intCnt) = pro_intHitoriColStart(intCnt) + 3
            pro_intJskUseColStart(intCnt) = pro_intUseColStart(intCnt) + 2
        Next

        '料理実績用
        pro_clsKonEditJsk.subSetColNo( _
                            e_col_no.key, _
                            e_col_no.ryo_shn_inf, _
                            e_col_no.s_tani_no, _
                            e_col_no.s_tani_name, _
                            e_col_no.s_tani_kanzan, _
                            e_col_no.s_tani_tanka, _
                            e_col_no.k_h_g, _
                            e_col_no.k_naiyo, _
                            e_col_no.k_tanka, _
                            e_col_no.no, _
                            e_col_no.ryo_ico, _
                            e_col_no.shn_ico, _
                            e_col_no.ryo_no, _
                            e_col_no.name, _
                            e_col_no.kozuke, _
                            e_col_no.netusonn, _
                            e_col_no.haiki, _
                            e_col_no.h_bun1_start, _
                            e_col_no.eiyoka_hitori, _
                            e_col_no.eiyoka_start, _
                            e_col_no.cut_cd, _
                            e_col_no.cut_name, _
                            e_col_no.gyo_cd, _
                            e_col_no.gyo_name, _
                            e_col_no.tanka, _
                            e_col_no.tanka_tani, _
                            e_col_no.tyouri_siji_txt, _
                            e_col_no.tyouri_siji_btn, _
                            e_col_no.htu_start, _
                            e_col_no.nhn_start, _
                            e_col_no.nhn_money, _
                            e_col_no.sanchi_cd, _
                            e_col_no.sanchi_name, _
                            e_col_no.biko, _
                            e_col_no.deki_jyor_ryo, _
                            e_col_no.zan_ryo_no, _
                            e_col_no.zan_ryo_rt)

    End Sub
End Class
