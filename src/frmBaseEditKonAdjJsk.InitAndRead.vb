' Backs the edit screen for the actual (jisseki) menu of one facility, branch, time, category and
' day. subOvrInitFirst builds the clsKonEditJsk editor and hands it to the base form before base
' initialisation runs. subOvrInitBefore prepares the search controls and grids, then calls
' subOvrRead. subOvrRead reads dish and detail rows from T_献立実績料理 and environment values from
' T_献立実績 with one shared WHERE template, and fills spdList and the environment controls.
' subOvrInitPkg ties list columns to button groups, and subOvrMenuOther dispatches menu ids. Every
' method wraps foreign exceptions in clsShard.ThrowException and appends its class and method name
' to an existing one before rethrowing.
Option Strict Off
Option Explicit On

Imports ComCalLib.clsEnum

Partial Public Class frmBaseEditKonAdjJsk
    Inherits ComCalLib.frmBaseEditKonAdjOrg

    ''' <summary>
    ''' Image decoded from the イメージファイル value of the first dish row, or Nothing when that value is
    ''' empty or no bytes come back for it.
    ''' </summary>
    Private pri_img As System.Drawing.Image

    ''' <summary>
    ''' 実績用の献立編集クラスを作成してから一覧の列を作成します(列番号は subSetColNo で渡す)。
    ''' 一人分量は2組(一人分量・単位・g、予定使用量・単位、実績使用量・単位)で、発注量・納品量は組の外の列。
    ''' </summary>
    Protected Overrides Sub subOvrInitFirst()
        '施設・枝番の指定が無いときは 0 として開く(数値で検索するため)
        pro_srtPrmkey.subSetKey(Nothing, CStr(Val(pro_srtPrmkey.sisetu)), Nothing, Nothing, Nothing, CStr(Val(pro_srtPrmkey.eda)))
        ' Both counts must be set before the constructor call below, because both are passed into
        ' clsKonEditJsk.
        pro_SetTaniCnt = 2
        pro_JskUseColCnt = 2
        pro_clsKonEditJsk = New clsKonEditJsk(Me, spdList, spdTani, spdListTotal, uscEiyokaMain, pro_srtPrmkey, e_kon_edit_mode.jisseki, pro_DefRowCnt, pro_SetTaniCnt, _
                                              pro_HitoribunColCnt, pro_UseColCnt, pro_JskUseColCnt, 0, 0, lblHitorigTtl, lblHitoriTanka, lblTtlPlice, lblTtlPliceTax)
        ' The same instance is stored in the base-class field, so base code working through
        ' pro_clsKonEditOrg edits this actual-menu editor; it has to be assigned before
        ' MyBase.subOvrInitFirst runs.
        pro_clsKonEditOrg = pro_clsKonEditJsk
        MyBase.subOvrInitFirst()
    End Sub

    ''' <summary>
    ''' 検索条件・単位欄・合計欄・栄養価列を設定し、実績献立を読み込みます。
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu)
            uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda)
            uscKonKbn.subSetInit(pro_srtPrmkey)
            uscDate.subSetInit(pro_srtPrmkey, pro_srtPrmkey.kon_day)
            ' Runs after the combos are initialised and before subSetParamKey, so the editor
            ' receives the key as these calls leave it.
            pro_clsCom.subGetShsKbn(pro_srtPrmkey.sisetu, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, pro_srtPrmkey.kon_day, _
                                     pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, e_kon_kind.jisseki)
            pro_clsKonEditJsk.subSetParamKey(pro_srtPrmkey)
            '一覧・単位欄をタブの前へ
            spdList.BringToFront()
            lblLine.BringToFront()
            spdTani.BringToFront()

            ' Columns are added in order, so their indexes are No, 単位, 換算, 単価; only the last three
            ' get the actual-menu unit background colour.
            spdTani.subSetInit(e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0, 0, 20.0)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "No", 25, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "単位", 25, True, True, clsShard.fncGetColor(e_color.tani_back_jsk), e_alm_hzn.center, e_alm_vcl.center)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "換算", 100, True, True, clsShard.fncGetColor(e_color.tani_back_jsk), e_alm_hzn.left, e_alm_vcl.center)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "単価", 102, True, True, clsShard.fncGetColor(e_color.tani_back_jsk), e_alm_hzn.left, e_alm_vcl.center)
            ' The totals grid is read-only and holds one data row.
            spdListTotal.subSetInit(e_spd_op_mode.read_only, False, 0, True, False, -1, -1, -1.0, 0, 20.0, True)
            spdListTotal.subSetListDataInit(1)

            ' The returned count is kept in pro_EiyokaCnt, and subOvrInitPkg uses it to size its
            ' nutrient column range.
            pro_EiyokaCnt = pro_clsKonEditJsk.fncAddColEiyoka(False)
            '料理名までを固定する(この画面の列順では eiyoka_hitori の前に使用量・納品の列が並ぶため)
            spdList.subSetFrozonCol(e_col_no.kozuke)
            ' Reading comes last, after every grid has its columns.
            subOvrRead()
        Catch ex As clsShard.ThrowException
            ' A ThrowException from deeper code only gets this class and method appended to its
            ' route; any other exception is wrapped in a new one carrying the same route.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Walks the spdList columns from index 9 to the last, casts each index to e_pri_col_no, and
    ''' registers the column with one or more button groups 0 to 3 through subSetBtnCol; for
    ''' example, the name column joins all four groups, while a totatu_ondo column joins only group
    ''' 1.
    ''' </summary>
    Protected Overrides Sub subOvrInitPkg()
        Try
            ' Columns 0 to 8 never reach the Select below and join no group.
            For j As Integer = 9 To spdList.Prp_ColCnt - 1
                Dim strNmCol As e_pri_col_no = CType(j, e_pri_col_no)

                Select Case strNmCol
                    Case e_pri_col_no.no, e_pri_col_no.ryo_no
                        subSetBtnCol(0, strNmCol)
                        subSetBtnCol(1, strNmCol)
                        subSetBtnCol(2, strNmCol)

                    Case e_pri_col_no.name
                        For k As Integer = 0 To 3
                            subSetBtnCol(k, strNmCol)
                        Next

                    Case e_pri_col_no.nyuten_ondo To e_pri_col_no.esu_btm_ondo 'ADD 2021/09/29 No.1237
                        ' Every column in this range joins groups 0 and 1, whatever its offset
                        ' from nyuten_ondo.
                        Select Case strNmCol - e_pri_col_no.nyuten_ondo     'MOD 2023/02/03 No.523
                            Case 0, 1, 2
                                subSetBtnCol(0, strNmCol)
                                subSetBtnCol(1, strNmCol)
                            Case Else
                                subSetBtnCol(0, strNmCol)
                                subSetBtnCol(1, strNmCol)
                        End Select

                    Case e_pri_col_no.netu_renzoku_jkn To e_pri_col_no.netu_ondo
                        ' netusonn joins group 0 only when sys_inf.netu is True; the other columns
                        ' of this range always join.
                        If strNmCol = e_pri_col_no.netusonn Then
                            If pro_srtPrmkey.sys_inf.netu = True Then
                                subSetBtnCol(0, strNmCol)
                            End If
                        Else
                            subSetBtnCol(0, strNmCol)
                        End If

                    Case e_pri_col_no.ondo_flg_u To e_pri_col_no.ondo_flg_d
                        subSetBtnCol(0, strNmCol)

                    Case e_pri_col_no.mos_ondo_u To e_pri_col_no.mos_ondo_d 'ADD 2015/8/20
                        subSetBtnCol(0, strNmCol)
                        subSetBtnCol(1, strNmCol)

                    ' Select Case takes the first matching case, so columns in the ondo_flg and
                    ' mos_ondo ranges keep the groups given by the cases above.
                    Case e_pri_col_no.ondo_flg_u To e_pri_col_no.ondo_flg_d, e_pri_col_no.mos_ondo_u To e_pri_col_no.rst_ys_sry
                        subSetBtnCol(0, strNmCol)

                    Case e_pri_col_no.rst_hs_tm To e_pri_col_no.rst_hs_tn 'ADD 2015/12/01
                        subSetBtnCol(0, strNmCol)
                        subSetBtnCol(1, strNmCol)

                    Case e_pri_col_no.shoki_kion To e_pri_col_no.totatu_ondo  'MOD 2015/8/20
                        subSetBtnCol(1, strNmCol)

                    Case e_pri_col_no.zan_ryo_no, e_pri_col_no.zan_ryo_sry To e_pri_col_no.zan_ryo_rt
                        subSetBtnCol(3, strNmCol)

                    ' Both ends are inclusive; with pro_EiyokaCnt = 3, values eiyou_atai to
                    ' eiyou_atai + 3 match, four columns in all.
                    Case e_pri_col_no.eiyou_atai To e_pri_col_no.eiyou_atai + pro_EiyokaCnt
                        subSetBtnCol(2, strNmCol)
                End Select
            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     データ取得処理: オーバライド関数 </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Protected Overrides Sub subOvrRead()
        Try
            Dim dtKon As System.Data.DataTable = Nothing
            Dim strWhere As String
            Dim strEiyoSelectSql As String
            Dim tblkon As System.Data.DataTable  'ADD 2021/12/22 #1387
            Dim intRecNo As Integer
            Dim intRyoNoBak As Integer
            Dim rowKon As System.Data.DataRow
            Dim intRowOffSet As Integer
            Dim intMeiCnt As Integer
            Dim blnFrst As Boolean
            Dim intRow As Integer
            Dim intRowNo As Integer

            strWhere = ""
            ' Built as a template: {0} stands for the table name and {1} to {5} for the key
            ' values; the day is quoted, the other values are inserted as bare numbers.
            strWhere = "{0}.施設番号 = {1} "
            strWhere = strWhere & "AND {0}.時間区分 = {2} "
            strWhere = strWhere & "AND {0}.食種区分 = {3} "
            strWhere = strWhere & "AND {0}.献立枝番 = {4} "
            strWhere = strWhere & "AND {0}.献立日   ='{5}' "

            ' Passing "{0}" as the first argument keeps the table placeholder; with sisetu 3 the
            ' text starts "{0}.施設番号 = 3", and the later Format with T_献立実績料理 gives "T_献立実績料理.施設番号
            ' = 3".
            strWhere = String.Format(strWhere, "{0}", pro_srtPrmkey.sisetu, pro_srtPrmkey.time_div,
                                    pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, pro_srtPrmkey.kon_day)

            'add 2014/07/07 栄養価項目設定
            'mod start 2013/12/16
            '読込み
            pro_EiyoSelectSql = pro_clsKonEditJsk.fncOvrGetEiyoSelectSql()
            ' Fills the two placeholders of the nutrient select SQL with the column names 一人分量g1
            ' and 熱損耗フラグ.
            strEiyoSelectSql = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")
            dtKon = pro_clsDb.fncGetTblData(e_data_kind.k_jsk3, strEiyoSelectSql, String.Format(strWhere, "T_献立実績料理"), "", "", "", e_db_kind.kon)
            'mod end 2013/12/16

            Try
                'spdListに表示する
                intRecNo = 0
                ' First pass: each time 料理番号 differs from the previous row, intRecNo grows by that
                ' row's 連番 + 1; rows (1, 連番 0), (1, 1), (2, 0) give 1 and then 2. Because
                ' intRyoNoBak starts at 0, a first row with 料理番号 0 adds nothing.
                intRyoNoBak = 0
                '料理順変換テーブルから順番に取得する
                For intRow = 0 To dtKon.Rows.Count - 1
                    If intRyoNoBak <> dtKon.Rows(intRow).Item("料理番号") Then
                        intRecNo = intRecNo + (dtKon.Rows(intRow).Item("連番") + 1)
                        intRyoNoBak = dtKon.Rows(intRow).Item("料理番号")
                    End If

                    If intRow = 0 Then
                        pro_max_mei_no = 0
                        ' Only row 0 is checked for an image, and pro_max_mei_no is reset only
                        ' there.
                        If dtKon.Rows(0).Item("イメージファイル").ToString.Length > 0 Then
                            pri_ImgId = dtKon.Rows(intRow).Item("イメージファイル")
                            pri_ImgIdInit = dtKon.Rows(intRow).Item("イメージファイル")

                            Dim byteImage() As Byte = Nothing
                            byteImage = pro_clsDb.fncGetImageByte(pri_ImgId)

                            ' When no bytes come back, both image ids are cleared as well, so the
                            ' screen treats the image as absent.
                            If IsNothing(byteImage) Then
                                pri_ImgId = ""
                                pri_ImgIdInit = ""
                                pri_img = Nothing
                            Else
                                pri_img = pro_clsCom.ByteArrayToImage(byteImage)
                            End If
                        Else
                            pri_ImgId = ""
                            pri_ImgIdInit = ""
                            pri_img = Nothing
                        End If
                    End If
                Next

                '料理、明細行を初期化
                pro_clsKonEditJsk.subListInit(If(intRecNo < pro_DefRowCnt, pro_DefRowCnt, intRecNo + 1) + 1)

                'spdListに表示する
                intRowOffSet = 0 '、明細へのオフセット
                ' Dish rows start at grid row 1, and intRowNo indexes dtKon.
                blnFrst = True '表示開始行
                intRow = 1 '、表示開始行
                intRowNo = 0 '′表示開始オフセット
                intMeiCnt = 0 '、明細数
                ' A day with no dish rows keeps the menu category as it is.
                If dtKon.Rows.Count > 0 Then uscKonKbn.Prp_SelectedValue = dtKon.Rows(0).Item("献立区分")
                '料理順変換テーブルから順番に取得する
                Do While dtKon.Rows.Count >= intRowNo + 1
                    ' Each pass takes the row at intRowNo as a dish row and writes the dish into
                    ' grid row intRow.
                    rowKon = dtKon.Rows(intRowNo)
                    'spdListに表示する
                    subSetRyoriList(intRow, rowKon.Item("調理形態大分類"), rowKon.Item("調理形態小分類"), rowKon.Item("料理名"), rowKon.Item("料理名かな"), "")

                    ' The dish number is written to both the ryo_shn_inf and the ryo_no column.
                    spdList.subSetText(intRow, e_col_no.ryo_shn_inf, rowKon.Item("料理番号"))
                    spdList.subSetText(intRow, e_col_no.ryo_no, rowKon.Item("料理番号"))

                    spdList.subSetValue(intRow, e_col_no.deki_jyor_ryo, rowKon.Item("出来上がり重量"))
                    spdList.subSetValue(intRow, e_col_no.zan_ryo_no, rowKon.Item("残食量"))
                    spdList.subSetValue(intRow, e_col_no.zan_ryo_rt, rowKon.Item("残食率"))

                    ' 明細数 decides how many grid rows are reserved for this dish's details, however
                    ' many rows tblkon ends up with.
                    intMeiCnt = rowKon.Item("明細数")  '定数でもよいかも
                    ' Clone copies only the schema, so ImportRow below can add the dish's rows to
                    ' an empty table of the same shape.
                    tblkon = dtKon.Clone

                    'MOD START 2018/08/21 No.86（No.50）
                    '連番が表示順になるよう直した

                    'ADD START 2018/10/22 No.39（No.62)
                    '料理・明細情報の読込みを仮更新対応
                    '連番順にすることにより、料理の並び順、明細の並び順を担保できる

                    For Each rowSel As System.Data.DataRow In dtKon.Select("料理番号 = " & rowKon("料理番号") & " AND 連番 > 0 ", "連番")
                        'MOD START 2018/08/21 No.86（No.50）
                        tblkon.ImportRow(rowSel)
                        'MOD END 2018/08/21 No.86（No.50）
                    Next
                    rowKon = Nothing
                    intRow = intRow + 1
                    ' intRow is advanced first so the details start directly under the dish; with
                    ' the dish in row 1 and 明細数 4, details fill rows 2 to 5 and the next dish
                    ' lands in row 6.
                    pro_clsKonEditJsk.subSetRyoriMei(tblkon, e_konmei_read_mode.read_kon, intRow)
                    intRow = intRow + intMeiCnt
                    ' intRowNo jumps by the number of rows with this 料理番号 and 連番 > 0, so the next
                    ' pass reads the row that many places further on in dtKon order.
                    intRowNo += tblkon.Rows.Count

                    'MOD END 2018/08/21 No.86（No.50）
                Loop

            Finally
                ' dtKon is disposed even when filling the grid fails.
                If dtKon IsNot Nothing Then
                    dtKon.Dispose()
                End If
            End Try

            ' Same size as given to subListInit: with pro_DefRowCnt 30, intRecNo 12 gives 31 rows
            ' and intRecNo 40 gives 42.
            spdList.subSetRowCnt(If(intRecNo < pro_DefRowCnt, pro_DefRowCnt, intRecNo + 1) + 1)

            ' The view is scrolled back to the first data row and the first column after
            ' reloading.
            spdList.subSetTopRow(1)
            spdList.subSetLeftCol(0)

            '番号のセット
            spdList.subSetAutoNo(e_col_no.no, 1)

            ' Icon columns, title and tab state are applied only after the grid holds its data.
            subOvrSetIconCol(clsEnum.e_spd_inf_act.column_set)
            'スクリーンデザインの変更
            subOvrTtlSet(False)
            '   初期タブのセット
            subOvrTglClickMain(tabMain.SelectedIndex, False, False)

            '環境情報
            Dim vntEnv() As String = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                        "", "", "", "", ""}
            ' vntEnv holds 24 empty strings for the 24 controls below, so when T_献立実績 does not
            ' return exactly one row every control is set from an empty string.
            Dim dt As System.Data.DataTable

            '環境項目をセットする
            dt = pro_clsDb.fncGetTblData(e_data_kind.k_jsk1, "", String.Format(strWhere, "T_献立実績"), "", "", "", e_db_kind.kon)

            Try
                Dim rowEnv As System.Data.DataRow

                ' Zero rows or several rows both keep the empty defaults.
                If dt.Rows.Count = 1 Then
                    rowEnv = dt.Rows(0)

                    ' The array order fixes the index of each control below: 0 weather, 1 to 2
                    ' temperature, 3 to 4 humidity, 5 to 7 leftovers, 8 to 19 storage and chlorine
                    ' readings, 20 to 23 work end times.
                    vntEnv = New String() {rowEnv.Item("天気"),
                                           rowEnv.Item("気温1"), rowEnv.Item("気温2"),
                                           rowEnv.Item("湿度1"), rowEnv.Item("湿度2"),
                                           rowEnv.Item("残菜量1"), rowEnv.Item("残菜量2"), rowEnv.Item("残菜量3"),
                                           rowEnv.Item("冷蔵庫温度1"), rowEnv.Item("冷蔵庫温度2"),
                                           rowEnv.Item("冷凍庫温度1"), rowEnv.Item("冷凍庫温度2"),
                                           rowEnv.Item("保冷庫温度1"), rowEnv.Item("保冷庫温度2"),
                                           rowEnv.Item("牛乳保管庫温度1"), rowEnv.Item("牛乳保管庫温度2"),
                                           rowEnv.Item("食材保管庫温度1"), rowEnv.Item("食材保管庫温度2"),
                                           rowEnv.Item("残留塩素1"), rowEnv.Item("残留塩素2"),
                                           rowEnv.Item("午前作業終了時"), rowEnv.Item("午前作業終了分"),
                                           rowEnv.Item("午後作業終了時"), rowEnv.Item("午後作業終了分")}
                    rowEnv = Nothing
                End If

                '天気
                uscEnvTenTenki.Prp_Text = vntEnv(0)
                '気温 
                subSetEnvNumCtl(uscEnvTenKion1, vntEnv(1))
                subSetEnvNumCtl(uscEnvTenKion2, vntEnv(2))
                '湿度 
                subSetEnvNumCtl(uscEnvTenShitudo1, vntEnv(3))
                subSetEnvNumCtl(uscEnvTenShitudo2, vntEnv(4))
                '残食量 
                subSetEnvNumCtl(uscEnvZanShusyoku, vntEnv(5))
                subSetEnvNumCtl(uscEnvZanGyunyu, vntEnv(6))
                subSetEnvNumCtl(uscEnvZanFukusyoku, vntEnv(7))
                '冷蔵庫  
                subSetEnvNumCtl(uscEnvHknReizou1, vntEnv(8))
                subSetEnvNumCtl(uscEnvHknReizou2, vntEnv(9))
                '冷凍庫 
                subSetEnvNumCtl(uscEnvHknReitou1, vntEnv(10))
                subSetEnvNumCtl(uscEnvHknReitou2, vntEnv(11))
                '保冷庫  
                subSetEnvNumCtl(uscEnvHknHorei1, vntEnv(12))
                subSetEnvNumCtl(uscEnvHknHorei2, vntEnv(13))
                '牛乳保管庫 
                subSetEnvNumCtl(uscEnvHknGyunyuHokan1, vntEnv(14))
                subSetEnvNumCtl(uscEnvHknGyunyuHokan2, vntEnv(15))
                '食材保管庫  
                subSetEnvNumCtl(uscEnvHknShokuHokan1, vntEnv(16))
                subSetEnvNumCtl(uscEnvHknShokuHokan2, vntEnv(17))
                '残留塩素 
                subSetEnvNumCtl(uscEnvHknEnso1, vntEnv(18))
                subSetEnvNumCtl(uscEnvHknEnso2, vntEnv(19))
                '作業時間  
                subSetEnvNumCtl(uscEnvSagyoAM1, vntEnv(20))
                subSetEnvNumCtl(uscEnvSagyoAM2, vntEnv(21))
                subSetEnvNumCtl(uscEnvSagyoPM1, vntEnv(22))
                subSetEnvNumCtl(uscEnvSagyoPM2, vntEnv(23))

            Finally
                ' dt is disposed even if setting a control throws.
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            '更新行ハイライト制御中フラグオフ
            spdList.subSetExecFlg(False)        'ADD 2014/02/19
            ' Both grid flags are turned off in the outer Finally, so they are cleared on success
            ' and on error alike.
            spdListTotal.subSetExecFlg(False)   'ADD 2014/02/19
        End Try

    End Sub


    ''' <summary>
    ''' Dispatches a menu id: 222 deletes dish lines, 170 opens the menu selection form, 510 and 520
    ''' preview graphs, 410 and 420 open the dish and food editors, 481 opens nutrient item
    ''' settings; other ids do nothing. Under Option Strict Off the string id is converted
    ''' implicitly for each Case comparison.
    ''' </summary>
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)

        Dim blnEnabled As Boolean

        Try
            Dim strSisetuMei As String

            Select Case strMenuId
                Case 222 '***** 献立グラフ(栄養成分) *****
                    subRyoLineDel()

                Case 170 '***** 献立選択 (編集モードの献立一覧表) *****
                    ' blnEnabled is reset before the date-button handler, and the selection form
                    ' opens only if it is still False after that call.
                    blnEnabled = False

                    ' GROUP BY 分を有効にする
                    pro_srtPrmkey.subSetPrmKey(False)

                    Call uscDate_evtBtnClick(e_from_to.date_from, pro_srtPrmkey, blnEnabled)

                    If blnEnabled = False Then

                        Call pro_clsCom.subShowNextForm(Me, "frmListSelKon", pro_srtPrmkey, False, True, True, True) '★★Menu.vbでスレッドから呼ばれていたが・・・

                        '選択結果ある場合
                        If pro_srtPrmkey.selected = True Then
                            ' The selection is applied only when the selection form left
                            ' pro_srtPrmkey.selected set to True.
                            uscDate_evtSelected(e_from_to.date_from, pro_srtPrmkey)
                        End If

                    End If

                Case 510, 520 '***** ＰＦＣ、構成比グラフ *****
                    ' The menu is stored and checked first; when fncOvrUpdErrChk returns False the
                    ' method exits before the cursor change and before the work table is built.
                    Call subSetKonMem()

                    If fncOvrUpdErrChk() = False Then
                        Exit Sub
                    End If

                    '処理実行中はマウスカーソルをビジー状態にする
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    '帳票用ワークテーブルに挿入
                    Call subMakeWkTbl()

                    ' Drops the first three characters of the selected facility text; a text
                    ' shorter than three characters makes Substring throw, and the catch wraps
                    ' that exception.
                    strSisetuMei = uscSisetuCmb.fncGetSelectedText.Substring(3, uscSisetuCmb.fncGetSelectedText.Length - 3)

                    'モニター画面からコールされた場合
                    If CDbl(strMenuId) = 510 Then
                        ' gmn_prt_no is set on the shared key before it is passed to the graph
                        ' class.
                        pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.p_PfcGraph

                        'NEW オブジェクトにワークテーブル項目及び、条件を渡す
                        Dim clsGraph As clsPrintPFCGraph
                        clsGraph = New clsPrintPFCGraph(Me, 68, e_youshi.a4, pro_srtPrmkey, pro_clsDb)

                        'メイン処理コール
                        clsGraph.subSetCondition(pro_srtPrmkey.sisetu, strSisetuMei, pro_srtPrmkey.eda, uscEdaCmb.fncGetSelectedText, pro_srtPrmkey.kon_day, pro_srtPrmkey.kon_day, e_kon_kind.jisseki, "実績献立", e_zanshoku.yes)
                        ' subSetCondition received kon_day as both range ends, so the preview
                        ' covers only the day on screen.
                        clsGraph.subPreviewMain()
                    Else    '構成比
                        pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.p_KouseiGraph

                        'NEW オブジェクトにワークテーブル項目及び、条件を渡す
                        Dim clsGraph As clsPrintShnKsiGraph
                        clsGraph = New clsPrintShnKsiGraph(Me, 68, e_youshi.a4, pro_srtPrmkey, pro_clsDb)

                        'メイン処理コール
                        clsGraph.subSetCondition(pro_srtPrmkey.sisetu, strSisetuMei, pro_srtPrmkey.eda, uscEdaCmb.fncGetSelectedText, pro_srtPrmkey.kon_day, pro_srtPrmkey.kon_day, e_kon_kind.jisseki, "実績献立", e_zanshoku.yes, 0)
                        ' Same setup as the PFC graph, with an extra trailing 0 passed to
                        ' subSetCondition.
                        clsGraph.subPreviewMain()
                    End If

                Case 410 '料理編集グリッドを起動
                    Call pro_clsCom.subShowNextForm(Me, "frmEditRyo", pro_srtPrmkey, False, True, True, True)

                    '更新の場合、システムマスタの更新
                    pro_clsKonEditJsk.subUpdShnInfo()
                    Exit Sub

                Case 420 '食品編集グリッドを起動
                    Call pro_clsCom.subShowNextForm(Me, "frmEditShn", pro_srtPrmkey, False, True, True, True)
                    'ADD START 2015/09/30
                    '更新の場合、システムマスタの更新
                    pro_clsKonEditJsk.subUpdShnInfo()
                    'ADD END 2015/09/30
                    Exit Sub

                Case 481 '栄養価項目設定
                    ' Nutrient item settings are handled by subOvrEiyokaSelect, and the method
                    ' then returns straight away.
                    Call subOvrEiyokaSelect()
                    Exit Sub

                Case Else

            End Select

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            '処理実行中はマウスカーソルをビジー状態に戻す
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try

    End Sub

End Class
