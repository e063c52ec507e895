' Prints a per-date list of planned menu dishes and their foods for one school, branch and grade,
' with per-person quantities and allergy columns, one sheet per menu date. Initialisation fills
' two parallel lists of menu dates and detail counts and loads the grade's 個付番号 and conversion
' rate. These must all be loaded before subOvrDataSet runs, because its query and gram values
' depend on them. subOvrDataSet then walks the dates, sizes and titles each sheet, groups food
' rows into dish and food entries in pro_ListPrintInfo, and writes them through fncSetMeisaiData.
' Each sheet is closed through subNewPageLineExec.
Option Strict On

''' <summary>
''' Uses the inherited report buffers (pro_ListPrintInfo, pro_intRowCnt, srtPrintInfo) and changes
''' the sheet layout, the grade-specific filtering and the per-date paging.
''' </summary>
Public Class clsPrintAlrKonList_2

    Inherits clsPrintAlrKonList


    '**********************************************
    '* 列挙体定義(Private)
    '**********************************************
    ''' <summary> リストindexコントロール列挙体 </summary>
    Private Enum c_header_col
        ''' <summary>
        ''' Sheet columns for header items, copied into the inherited pro_intCol_* fields by the
        ''' constructor; date_YMD and eda both map to column 1, and print_date equals c_list.col_max
        ''' (55).
        ''' </summary>
        title = 9           '献立予定給食区分名
        date_YMD = 1        '年月日
        eda = 1             '献立枝番
        gakunen = 4         '学年
        school = 48         '施設名
        print_date = 55     '帳票出力日付時刻
        ouin = 39           '押印欄
    End Enum

    ''' <summary> リストindexコントロール列挙体 </summary>
    Private Enum c_list
        ''' <summary>
        ''' row_max (41) is the number of detail rows the template provides, and subPageFormat
        ''' inserts copies beyond it when a date has more entries; col_max (55) is both the last
        ''' column and the column span passed to subNewPageLine.
        ''' </summary>
        row_max = 41
        col_max = 55
    End Enum

    ''' <summary> リスト列index列挙体 </summary>
    Private Enum c_list_col
        ''' <summary>
        ''' Detail columns: names go in column 1; the per-person quantity, its unit and its grams go
        ''' in columns 3, 4 and 5 (bun_start, +1, +2); allergy columns start at 6.
        ''' </summary>
        kon_nm = 1          '献立名(群、料理名、商品名)
        bun_start = 3       '一人分量開始
        alr_start = 6       '単位（g・ml)
    End Enum

    ''' <summary> 既定の色指定 </summary>
    Private Const pri_xlColorDefault As AdvanceSoftware.VBReport7.xlColor = CType(1879048192, AdvanceSoftware.VBReport7.xlColor)

    '**********************************************
    '* Protected変数定義
    '**********************************************
    Protected pro_ListKonDate As New ArrayList
    ''' <summary>
    ''' Parallel to pro_ListKonDate: index i holds the detail count for the date at index i.
    ''' fncGetKonInfo rebuilds both lists together, and subOvrDataSet and subPageFormat read them by
    ''' the same index.
    ''' </summary>
    Protected pro_ListMeisaiCnt As New ArrayList
    ''' <summary>
    ''' How many consecutive dates subPageFormat looks at when sizing one sheet; at 1, each sheet is
    ''' sized from its own date's count only.
    ''' </summary>
    Protected pro_intListCnt As Integer = 1

    '**********************************************
    '* Private変数定義
    '**********************************************
    Private pri_intGakunenKozukeNo As Integer
    ''' <summary>
    ''' Conversion rate for the selected grade, loaded by subGetGakunenInfo or replaced by
    ''' subSetGakunenKansanRitsu; it scales grams only for rows whose 一人分量単位 is 0.
    ''' pri_intGakunenKozukeNo, loaded alongside it, selects which 個付 rows the detail query keeps.
    ''' </summary>
    Private pri_decGakunenKansanRitsu As Decimal
    '2017/08/07 一覧により行数を設定
    Private pri_intTotalRowCnt As Integer

    '**********************************************
    '* Protected変数定義(列位置)
    '**********************************************
    Protected pro_intCol_kon_nm As Integer
    Protected pro_intCol_bun_start As Integer
    Protected pro_intRow_date As Integer
    ''' <summary>
    ''' Column span for grid lines, held separately from pro_intColEnd although both are set to 55.
    ''' </summary>
    Protected pro_intColMax As Integer

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, and the assignments below then replace the inherited
        ' layout fields with this sheet's column and row positions.
        MyBase.New(prm_form)
        pro_intCol_title = CInt(c_header_col.title)
        pro_intCol_date = CInt(c_header_col.date_YMD)
        pro_intCol_eda = CInt(c_header_col.eda)
        pro_intCol_school = CInt(c_header_col.school)
        pro_intCol_print_date = CInt(c_header_col.print_date)
        pro_intCol_ouin = CInt(c_header_col.ouin)

        pro_intCol_alr_start = CInt(c_list_col.alr_start)   'アレルギー抽出項目列開始位置
        pro_intCol_kon_nm = CInt(c_list_col.kon_nm)
        pro_intCol_bun_start = CInt(c_list_col.bun_start)
        pro_intRow_date = 2

        ' The template holds 41 detail rows over columns 1 to 55; dates with more entries get
        ' extra rows in subPageFormat.
        pro_intRowMax = CInt(c_list.row_max)
        pro_intColStart = 1
        pro_intColEnd = CInt(c_list.col_max)
        pro_intColMax = CInt(c_list.col_max)

    End Sub
    ''' <summary>
    ''' 【OVER】 初期処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' If the base initialisation fails, stop before any menu data is queried and report
            ' False to the caller.
            fncOvrInitBefore = MyBase.fncOvrInitBefore
            If Not (fncOvrInitBefore) Then
                Exit Function
            End If

            '印刷データセット
            subSetInitData()

            ' Reached only after both the base step and subSetInitData succeed; the lists and
            ' grade values filled there are what subOvrDataSet and fncOvrGetSqlWhere read later.
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method appended to its route and is rethrown
            ' unchanged; any other exception is wrapped in a new ThrowException carrying the same
            ' route. Every method below repeats this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
    ''' <summary>
    ''' 印刷データセット初期処理
    ''' </summary>
    Protected Overridable Sub subSetInitData()

        Try
            ' Total of all per-date detail counts, used as the progress bar maximum; subOvrDataSet
            ' later advances the bar by each written block's row count.
            Dim intCount As Integer

            '印刷データ件数取得
            intCount = fncGetKonInfo(pro_srtCdtn.srtSchool.intNo, _
                                        pro_srtCdtn.srtEda.intNo, _
                                        pro_srtCdtn.srtDate.strS, _
                                        pro_srtCdtn.srtDate.strE, _
                                        pro_srtCdtn.blnKsiShnPrint)


            'プログレスバーの上限を設定
            subPrgrsBarSetMaxValue(intCount)

            ' Loaded after the counts; fncGetKonInfo does not use these values, but the later
            ' detail query and gram calculations do.
            subGetGakunenInfo()


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' 献立日と明細件数の取得
    ''' </summary>
    ''' <param name="prm_intSchoolNo"></param>
    ''' <param name="prm_intEda"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_blnKsiShnFlg"></param>
    ''' <returns>明細件数</returns>
    ''' <remarks></remarks>
    Private Function fncGetKonInfo(ByVal prm_intSchoolNo As Integer _
                                    , ByVal prm_intEda As Integer _
                                    , ByVal prm_strDateS As String _
                                    , ByVal prm_strDateE As String _
                                    , Optional ByVal prm_blnKsiShnFlg As Boolean = False) As Integer   '拡張食品表示/非表示フラグ

        Try
            fncGetKonInfo = 0
            ' Both lists are cleared together so their indices stay aligned even when this method
            ' is called again.
            pro_ListKonDate.Clear()
            pro_ListMeisaiCnt.Clear()

            Dim strWhere As String = ""
            Dim strKonDate As String
            Dim intMeisaiCnt As Integer
            Dim intTotalMeisaiCnt As Integer

            strWhere = ""
            ' Selects the planned menu rows for the school and branch between the start and end
            ' dates; each result row is treated as one menu date.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定" _
                                                , prm_intSchoolNo _
                                                , prm_intEda _
                                                , prm_strDateS _
                                                , prm_strDateE)


            intTotalMeisaiCnt = 0
            Using dtKon As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_kon1, _
                                                                "", _
                                                                strWhere _
                                                                )
                ' For each date, the detail count is appended to both lists at the same index and
                ' added to the total. For example, two dates with 12 and 30 entries give lists
                ' [d1, d2] and [12, 30] and a return value of 42. No rows leave both lists empty
                ' and return 0.
                For ii As Integer = 0 To dtKon.Rows.Count - 1

                    strKonDate = dtKon.Rows(ii).Item("献立日").ToString

                    '献立日ごとの明細件数
                    intMeisaiCnt = pro_clsPrintFunc.fncGetKonMeisaiCnt(prm_intSchoolNo, prm_intEda, strKonDate, prm_blnKsiShnFlg, clsEnum.e_kon_kind.yotei, True)
                    pro_ListKonDate.Add(strKonDate)
                    pro_ListMeisaiCnt.Add(intMeisaiCnt)
                    intTotalMeisaiCnt = intTotalMeisaiCnt + intMeisaiCnt
                Next
            End Using

            fncGetKonInfo = intTotalMeisaiCnt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' 個付番号と換算率の設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subGetGakunenInfo()

        Try
            Dim strWHERE As String = ""
            Dim strSQL As String = ""

            ' Builds two conditions: 食種番号 0 on the conversion table, and class 1 of the selected
            ' school and grade. They are joined by a tab character and passed to fncGetTblData as
            ' one string.
            strSQL = "M_換算率.食種番号 = {0}"
            strWHERE = String.Format(strSQL, 0) & vbTab
            strSQL = "M_学年クラス.施設番号 = {0} " & Environment.NewLine
            strSQL = strSQL & "AND M_学年クラス.学年番号 = {1} " & Environment.NewLine
            strSQL = strSQL & "AND M_学年クラス.クラス番号 = 1 " & Environment.NewLine
            strWHERE = strWHERE & String.Format(strSQL, pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtGakunen.intNo)

            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gakunen_kanzan _
                                                            , "" _
                                               , strWHERE _
                                               )

                ' Without a grade/class row there is no 個付番号 or rate, so a message naming the
                ' grade/class master is shown and a UserException ends initialisation.
                If dt.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Hand, System.Windows.Forms.MessageBoxDefaultButton.Button1, "学年クラスマスタ", False)
                    Throw New UserException("", System.Windows.Forms.MessageBoxIcon.Exclamation, -1)
                End If

                ' Only the first row is used; both values are parsed from their string form, so a
                ' DBNull or non-numeric field throws here.
                pri_intGakunenKozukeNo = Integer.Parse(CStr(dt.Rows(0).Item("個付番号")))
                pri_decGakunenKansanRitsu = Decimal.Parse(CStr(dt.Rows(0).Item("換算率")))

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' 【OVER】 見出し項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            '基底クラス処理
            MyBase.subOvrHeadItemSet()

            '学年
            Dim intRow As Integer

            ' The grade name goes in column 4, row 3, after the base header items are written.
            intRow = 3
            subHeadItemSetItem(4, intRow, pro_srtCdtn.srtGakunen.strNm, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 【OVER】 明細データセットREC
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Try
            ' Previous 時間区分, compared with each row to detect group changes; unlike the dish and
            ' 連番 backups, it is set once here rather than per date.
            Dim intGakunenKozukeKbn_bak As Integer = 0
            Dim intRowCntTmp As Integer
            ' The entry currently being filled. It is reassigned for each new dish or non-個付 food,
            ' and the last one built is what subAddShnInfo pushes when a group ends.
            Dim srtPrintInfo As New clsPrintAlrKonList.srtPrintInfo
            Dim strRyoNm As String
            Dim strKonDate As String
            Dim strWhere As String

            Dim drRow As DataRow
            Dim intGakunenKozukeKbn As Integer
            Dim intSyokuBangou As Integer
            Dim intMeibo As clsEnum.e_kozuke_kind
            Dim intRenban As Integer

            Dim intRyoBangou_bak As Integer
            Dim intRenban_bak As Integer

            ' One pass per menu date, in the order fncGetKonInfo stored them; each pass starts a
            ' sheet, loads that date's food rows and writes them.
            For intIdx As Integer = 0 To pro_ListKonDate.Count - 1

                strKonDate = CStr(pro_ListKonDate(intIdx))
                'Header項目
                subOvrSetListInit(intIdx, strKonDate)

                pro_intOutputCnt = CInt(pro_ListMeisaiCnt(intIdx))


                'リストフィールドバッファクリア
                subClearBufDay()
                subClearBuf()

                ' Resetting the dish and 連番 backups to -1 makes the first row of each date start a
                ' new dish.
                intRyoBangou_bak = -1
                intRenban_bak = -1
                ' fncOvrGetSqlWhere limits rows to this date and to the grade's 個付 rows; the row
                ' order of the returned table drives the grouping below.
                strWhere = fncOvrGetSqlWhere(strKonDate)


                Using dtList As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_yti, "", strWhere)

                    For intRow As Integer = 0 To dtList.Rows.Count - 1

                        drRow = dtList.Rows(intRow)

                        ' 時間区分 is held in intGakunenKozukeKbn and 料理番号 in intSyokuBangou; together
                        ' with 連番 they are the grouping keys.
                        intGakunenKozukeKbn = Integer.Parse(CStr(drRow.Item("時間区分")))
                        intSyokuBangou = Integer.Parse(CStr(drRow.Item("料理番号")))
                        intRenban = Integer.Parse(CStr(drRow.Item("連番")))

                        ' A change of 時間区分 or 連番 ends the previous food entry, which subAddShnInfo
                        ' appends to pro_ListPrintInfo with any composite components. This check
                        ' runs before the dish check so that the finished food is part of the
                        ' block written there. Row 0 is skipped because there is no previous entry
                        ' yet.
                        If intGakunenKozukeKbn <> intGakunenKozukeKbn_bak Or intRenban_bak <> intRenban Then
                            'JDK食品セット
                            If intRow <> 0 Then
                                subAddShnInfo(srtPrintInfo)
                            End If
                        End If

                        '料理が切れたら行間隔を開ける
                        If intGakunenKozukeKbn <> intGakunenKozukeKbn_bak Or intSyokuBangou <> intRyoBangou_bak Then
                            ' A change of 時間区分 or 料理番号 starts a new dish. Everything collected so
                            ' far is written by fncSetMeisaiData, the bar advances by those rows,
                            ' and pro_intRowCnt moves past them. For instance, 5 entries written
                            ' from row 10 leave pro_intRowCnt at 15.
                            intRowCntTmp = fncSetMeisaiData(False)

                            If intRowCntTmp > 0 Then
                                ' A False from fncPrgrsBarCountUp ends the whole method
                                ' immediately, skipping the remaining dates and the final
                                ' subNewPageLineExec.
                                If Not (fncPrgrsBarCountUp(intRowCntTmp)) Then
                                    Exit Sub
                                End If

                                pro_intRowCnt = pro_intRowCnt + intRowCntTmp
                            End If


                            'リストフィールドバッファクリア
                            subClearBuf()

                            '印刷データセット
                            strRyoNm = drRow.Item("料理名").ToString
                            ' The dish entry is created from 料理名 and passed, with the current row,
                            ' to the subOvrSetPrintInfo hook so a subclass can fill extra fields.
                            ' It is then added to the list ahead of its foods.
                            srtPrintInfo = fncCreatePrintInfo(strRyoNm, clsPrintAlrKonList.c_data_kbn.ryo)
                            subOvrSetPrintInfo(srtPrintInfo, drRow)

                            pro_ListPrintInfo.Add(srtPrintInfo)
                        End If

                        ' 個付食品区分 decides whether the row becomes its own food line; 個付 rows create
                        ' no new entry, so their quantities below are written into whichever entry
                        ' was created last.
                        intMeibo = CType(Integer.Parse(CStr(drRow.Item("個付食品区分"))), clsEnum.e_kozuke_kind)

                        '個付以外の場合、食品を表示する
                        If intMeibo <> clsEnum.e_kozuke_kind.kozuke Then
                            ' Foods are shown by 呼び名 and keep their food key so that subAddShnInfo
                            ' can look up their components later.
                            strRyoNm = drRow.Item("呼び名").ToString
                            srtPrintInfo = fncCreatePrintInfo(strRyoNm, clsPrintAlrKonList.c_data_kbn.shn)
                            srtPrintInfo.srtShnKey = fncCreateShnKey(drRow)
                        End If

                        ' Fills the quantity, unit and gram fields of the current entry from this
                        ' row.
                        subSetHitoriBunInfo(intMeibo _
                                            , drRow _
                                            , srtPrintInfo.dblHitoriBunG _
                                            , srtPrintInfo.dblHitoriBun _
                                            , srtPrintInfo.strHitoriBunTani)

                        '食材情報の場合
                        If intMeibo <> clsEnum.e_kozuke_kind.kozuke Then
                            ' Allergy data is set only for entries created from this row; both
                            ' allergy flags and the food group, code and branch are passed on
                            ' together with the entry's key.
                            subSetAlrInfo(Integer.Parse(CStr(drRow.Item("アレルギーフラグ"))) _
                                            , Integer.Parse(CStr(drRow.Item("複合食品アレルギーフラグ"))) _
                                            , Integer.Parse(CStr(drRow.Item("食品群"))) _
                                            , Integer.Parse(CStr(drRow.Item("食品コード"))) _
                                            , drRow.Item("食品枝番").ToString _
                                            , srtPrintInfo.intAlrKbnList _
                                            , srtPrintInfo.srtShnKey)
                        End If

                        '前回キー項目で比較する値
                        intGakunenKozukeKbn_bak = intGakunenKozukeKbn
                        ' The backups are updated after all checks so the next row compares
                        ' against this one.
                        intRyoBangou_bak = intSyokuBangou
                        intRenban_bak = intRenban

                    Next
                    ' After the last row, the pending food entry has not been pushed yet, so it is
                    ' appended here; an empty table skips this because no entry was built.
                    If dtList.Rows.Count > 0 Then
                        subAddShnInfo(srtPrintInfo)
                    End If

                    ' Writes the last dish block of the date and advances the progress bar by its
                    ' rows.
                    intRowCntTmp = fncSetMeisaiData(True)

                    If intRowCntTmp > 0 Then
                        If Not (fncPrgrsBarCountUp(intRowCntTmp)) Then
                            Exit Sub
                        End If

                    End If

                End Using
            Next

            ' Closes the last sheet; earlier sheets are closed from subOvrSetListInit when the
            ' next date starts.
            subNewPageLineExec()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' 献立予定食品DataTable取得WHERE部
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrGetSqlWhere(ByVal prm_strKonDate As String) As String

        Try
            Dim strWhere As String = ""

            strWhere = ""
            ' Rows of the planned-menu food table for the school and branch on this single date,
            ' since start and end are the same date.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品" _
                                                , pro_srtCdtn.srtSchool.intNo _
                                                , pro_srtCdtn.srtEda.intNo _
                                                , prm_strKonDate _
                                                , prm_strKonDate)

            ' Keeps every non-個付 row, plus the 個付 rows whose 個付番号 is 0 or the grade's number; with
            ' a grade number of 3 the clause reads IN (0 ,3). pri_intGakunenKozukeNo must already
            ' have been loaded by subGetGakunenInfo.
            strWhere = strWhere _
                     & "AND (T_献立予定食品.個付フラグ = 0 OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 IN (0 ," _
                     & pri_intGakunenKozukeNo & ")))" & Environment.NewLine

            fncOvrGetSqlWhere = strWhere

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' 【OVER】 印刷情報セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSetPrintInfo(ByRef prm_srtPrintInfo As clsPrintAlrKonList.srtPrintInfo _
                                          , ByVal prm_dtRow As DataRow)
    End Sub
    ''' <summary>
    ''' Starts the sheet for date index prm_intIdx. For every date after the first, the previous
    ''' sheet is closed while pri_intTotalRowCnt still holds its size, and a new sheet is added. The
    ''' sheet is then sized and given its date header. Swapping the close and sizing steps would
    ''' close the previous sheet with the next date's size.
    ''' </summary>
    Protected Overridable Sub subOvrSetListInit(ByVal prm_intIdx As Integer, Optional ByVal prm_strKonDate As String = "")

        Try
            If prm_intIdx <> 0 Then
                subNewPageLineExec()

                'シート追加
                subNewPage("Sheet1")
            End If
            'ページ書式設定
            subPageFormat(prm_intIdx)

            '見出し行設定
            subHeadItemSet(prm_strKonDate)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' レポート改頁処理（罫線出力付き）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subNewPageLineExec()

        Try
            ' Passes the column span pro_intColMax (55), the template rows pro_intRowMax (41) and
            ' pri_intTotalRowCnt from the latest subPageFormat call, along with the fixed values
            ' 6, 1 and False.
            subNewPageLine(6, pro_intColMax, pro_intRowMax, pri_intTotalRowCnt, 1, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Sizes the current sheet. It takes the largest detail count among pro_intListCnt dates
    ''' starting at prm_intIdx, stopping at the end of the list. It then inserts one copied row per
    ''' entry above pro_intRowMax. For example, a count of 50 with 41 template rows inserts 9 rows,
    ''' and a count of 30 inserts none.
    ''' </summary>
    Protected Sub subPageFormat(ByVal prm_intIdx As Integer)

        Try
            Dim intMaxLine As Integer = 0
            Dim intListIdx As Integer = 0
            Dim intMaxMeisaiCnt As Integer

            For intIdx As Integer = 1 To pro_intListCnt
                intListIdx = prm_intIdx + intIdx - 1
                If pro_ListMeisaiCnt.Count < intListIdx + 1 Then
                    Exit For
                End If
                intMaxMeisaiCnt = CInt(pro_ListMeisaiCnt(intListIdx))
                If intMaxMeisaiCnt > intMaxLine Then
                    intMaxLine = intMaxMeisaiCnt
                End If
            Next

            If intMaxLine > pro_intRowMax Then
                For intNo As Integer = pro_intRowMax + 1 To intMaxLine
                    subRowInsertCopied(1 + fncGetRowStart, 2 + fncGetRowStart)
                Next
            End If


            ' Stored even when no rows were inserted, so a date with 30 entries leaves 30 here for
            ' subNewPageLineExec.
            pri_intTotalRowCnt = intMaxLine

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the menu date in the Japanese form returned by fncGetYmdJp at column 1 of row
    ''' pro_intRow_date (2), passing the default colour value for both colour arguments.
    ''' </summary>
    Private Sub subHeadItemSet(ByVal prm_strKonDate As String)

        Try
            Dim strVal As String
            Dim intRow As Integer

            intRow = pro_intRow_date
            strVal = pro_clsDate.fncGetYmdJp(prm_strKonDate, True, True)
            subDataItemSet(pro_intCol_date, intRow, strVal, False, pri_xlColorDefault, pri_xlColorDefault)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 一人分量情報セット
    ''' </summary>
    ''' <param name="prm_intKozukeKind">個付区分</param>
    ''' <param name="prm_dtRow">データテーブルrow情報</param>
    ''' <param name="prm_dblBunG">分量g or ml</param>
    ''' <param name="prm_dblBun">分量 -1 or kg or l or コンテナ 1/3</param>
    ''' <param name="prm_strTani">単位 -1 or kg or l or コンテナ 1/3</param>
    ''' <remarks></remarks>
    Protected Sub subSetHitoriBunInfo(ByVal prm_intKozukeKind As clsEnum.e_kozuke_kind _
                                        , ByVal prm_dtRow As DataRow _
                                        , ByRef prm_dblBunG As Double _
                                        , ByRef prm_dblBun As Double _
                                        , ByRef prm_strTani As String)

        Try
            ' All three outputs are reset first, so for kozuke_0 rows the quantity and grams stay
            ' 0 and only the unit is filled.
            prm_dblBunG = 0.0
            prm_dblBun = 0.0
            prm_strTani = ""

            Dim intHitoriBunTani As Integer
            If prm_intKozukeKind <> clsEnum.e_kozuke_kind.kozuke_0 Then
                prm_dblBun = Double.Parse(CStr(prm_dtRow.Item("一人分量")))
            End If
            prm_strTani = prm_dtRow.Item("一人分量単位名").ToString
            intHitoriBunTani = Integer.Parse(CStr(prm_dtRow.Item("一人分量単位")))
            ' A nonzero unit code with an empty unit name becomes a full-width space, so the
            ' non-empty check in subOutputMeisaiData still prints the quantity; Trim removes the
            ' space when the unit is written.
            If intHitoriBunTani <> 0 And prm_strTani = "" Then
                prm_strTani = "　"
            End If

            If prm_intKozukeKind <> clsEnum.e_kozuke_kind.kozuke_0 Then
                Dim decTmp As Decimal

                decTmp = Decimal.Parse(CStr(prm_dtRow.Item("一人分量g")))
                ' Grams are scaled by the grade's rate only when the unit code is 0, then passed
                ' through fncHasuShori in sisyagonyu mode to 2 places. For example, 12.5 g with a
                ' rate of 0.8 gives 10.0 before that step, while with a nonzero unit code the 12.5
                ' g is used as is.
                If intHitoriBunTani = 0 Then
                    decTmp = decTmp * pri_decGakunenKansanRitsu
                End If

                prm_dblBunG = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTmp, 2))
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' JDK食品セット
    ''' </summary>
    ''' <remarks>
    ''' 食品表示フラグ = 1 AND 印字区分 = 1の行を追加する
    ''' </remarks>
    Protected Sub subAddShnInfo(ByVal prm_srtPrintInfo As clsPrintAlrKonList.srtPrintInfo)

        Try
            Dim srtPrintInfo As New clsPrintAlrKonList.srtPrintInfo

            '料理セット
            pro_ListPrintInfo.Add(prm_srtPrintInfo)

            'JDK食材情報セット
            If pro_srtCdtn.blnKsiShnPrint = True Then
                Dim strWhere As String = ""
                Dim strSQL As String = ""

                ' When extended foods are to be printed, the entry's own food key selects its
                ' component rows from the p_Print11 data; the branch code is passed through
                ' fncStzSql before being quoted.
                strSQL = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}' "
                strWhere = String.Format(strSQL, prm_srtPrintInfo.srtShnKey.intGun, prm_srtPrintInfo.srtShnKey.intCode, pro_clsDb.fncStzSql(prm_srtPrintInfo.srtShnKey.strEda))

                Using dtList As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print11, _
                                                                    "", _
                                                                    strWhere _
                                                                    )

                    ' A food without component rows adds only itself.
                    If dtList.Rows.Count = 0 Then
                        Exit Sub
                    End If

                    Dim decGlm As Decimal
                    Dim decTmp As Decimal
                    Dim decTotal As Decimal = 0.0D

                    ' The parent's grams are split across the components by their 構成比率
                    ' percentages.
                    decGlm = CDec(prm_srtPrintInfo.dblHitoriBunG)

                    Dim drRow As DataRow
                    Dim srtShnKey As clsBasePrint.srtShnKey
                    Dim strShnNm As String
                    Dim dtYoKey As DataTable

                    For iRow As Integer = 0 To dtList.Rows.Count - 1

                        drRow = dtList.Rows(iRow)

                        srtShnKey = New clsBasePrint.srtShnKey
                        srtShnKey.intGun = Integer.Parse(CStr(drRow.Item("構成食品群")))
                        srtShnKey.intCode = Integer.Parse(CStr(drRow.Item("構成食品コード")))
                        srtShnKey.strEda = drRow.Item("構成食品枝番").ToString

                        strShnNm = ""
                        strSQL = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'"
                        strWhere = String.Format(strSQL, srtShnKey.intGun, srtShnKey.intCode, pro_clsDb.fncStzSql(srtShnKey.strEda))
                        ' Each component's display name comes from a 呼び名 lookup by its own key,
                        ' and it stays empty when no name row exists. The table is released in
                        ' Finally because it is not held in a Using block.
                        dtYoKey = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_Yobina, _
                                                         "", _
                                                         strWhere _
                                                         )
                        Try
                            If dtYoKey.Rows.Count <> 0 Then
                                strShnNm = dtYoKey.Rows(0).Item("呼び名").ToString

                            End If
                        Finally
                            If dtYoKey IsNot Nothing Then
                                dtYoKey.Dispose()
                            End If
                        End Try


                        srtPrintInfo = fncCreatePrintInfo(strShnNm, clsPrintAlrKonList.c_data_kbn.shn_ksi)

                        ' Every component except the last gets its percentage share of the parent
                        ' grams, passed through fncHasuShori. The last gets the remainder, floored
                        ' at 0, so unless clamped the shares add up to the parent. For example,
                        ' 10.00 g split 33.3/33.3/33.4 gives 3.33, 3.33 and 10.00 - 6.66 = 3.34.
                        If iRow <> dtList.Rows.Count - 1 Then
                            decTmp = decGlm * (Decimal.Parse(CStr(drRow.Item("構成比率"))) / 100)
                            decTmp = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTmp, 2)
                            decTotal = decTotal + decTmp
                        Else
                            decTmp = decGlm - decTotal
                            If decTmp < 0 Then
                                decTmp = 0
                            End If
                        End If

                        srtPrintInfo.dblHitoriBunG = CDbl(decTmp)

                        ' Component allergy data comes from the component row's allergy flag, with
                        ' 0 as the composite flag and an empty key.
                        subSetAlrInfo(Integer.Parse(CStr(drRow.Item("アレルギーフラグ"))) _
                                , 0 _
                                , srtShnKey.intGun _
                                , srtShnKey.intCode _
                                , srtShnKey.strEda _
                                , srtPrintInfo.intAlrKbnList _
                                , New clsBasePrint.srtShnKey)

                        ' Components are appended right after their parent, so they occupy the
                        ' rows beneath it.
                        pro_ListPrintInfo.Add(srtPrintInfo)

                    Next
                End Using
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' 明細データセットRec用
    ''' </summary>
    ''' <param name="prm_blnEnd">終了フラグ</param>
    ''' <returns>行数</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncSetMeisaiData(Optional ByVal prm_blnEnd As Object = False) As Integer

        Try
            ' Returns 0 and writes nothing when the list is empty.
            fncSetMeisaiData = 0

            Dim strListBuf As String = ""
            Dim intCntTmp As Integer
            Dim intStartRow As Integer
            Dim intEndRow As Integer

            '印刷項目集計
            intCntTmp = pro_ListPrintInfo.Count
            If intCntTmp = 0 Then
                Exit Function
            End If

            ' The block occupies rows pro_intRowCnt to pro_intRowCnt + count - 1; with 4 entries
            ' from row 7, that is rows 7 to 10. subWriteLine gets that range with the fixed values
            ' 41 and -1 before the entries are written.
            intStartRow = pro_intRowCnt
            intEndRow = pro_intRowCnt + intCntTmp - 1

            subWriteLine(intStartRow, intEndRow, 41, -1)

            subOutputMeisaiData()

            ' The caller uses this count to advance the progress bar and, inside the row loop,
            ' pro_intRowCnt.
            Return intCntTmp

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Writes each entry of pro_ListPrintInfo on consecutive rows from pro_intRowCnt, using a local
    ''' counter so that pro_intRowCnt itself is advanced only by the caller.
    ''' </summary>
    Protected Sub subOutputMeisaiData()

        Try
            Dim strBuf As String = ""
            Dim intRowCnt As Integer = pro_intRowCnt
            Dim intCol As Integer          '印字開始位置
            Dim srtPrintInfoTmp As clsPrintAlrKonList.srtPrintInfo

            For Each srtPrintInfo As clsPrintAlrKonList.srtPrintInfo In pro_ListPrintInfo

                srtPrintInfoTmp = srtPrintInfo
                intCol = pro_intCol_kon_nm

                ' Dish names are wrapped in 【】, foods are indented by one full-width space and
                ' composite components by two, all in column 1; dish rows pass True as the fourth
                ' argument of subDataItemSet and the others pass False.
                Select Case srtPrintInfoTmp.intKbn
                    Case clsPrintAlrKonList.c_data_kbn.ryo
                        strBuf = "【" & srtPrintInfoTmp.strKonNm & "】"
                    Case clsPrintAlrKonList.c_data_kbn.shn
                        strBuf = "　" & srtPrintInfoTmp.strKonNm
                    Case clsPrintAlrKonList.c_data_kbn.shn_ksi
                        strBuf = "　　" & srtPrintInfoTmp.strKonNm
                End Select

                If srtPrintInfoTmp.intKbn = clsPrintAlrKonList.c_data_kbn.ryo Then
                    '料理名
                    subDataItemSet(intCol, intRowCnt, strBuf, True, pri_xlColorDefault, pri_xlColorDefault)
                Else
                    '料理名
                    subDataItemSet(intCol, intRowCnt, strBuf, False, pri_xlColorDefault, pri_xlColorDefault)
                End If

                ' Dish rows carry only their name. Food and component rows get quantity and unit
                ' in columns 3 and 4 only when a unit string is present. They always get grams in
                ' column 5, and allergy columns from subSetMeisaiDataAlr.
                If srtPrintInfoTmp.intKbn <> clsPrintAlrKonList.c_data_kbn.ryo Then
                    'データセット
                    If srtPrintInfoTmp.strHitoriBunTani <> "" Then
                        'データセット
                        intCol = pro_intCol_bun_start
                        '一人分量
                        subDataItemSet(intCol, intRowCnt, srtPrintInfoTmp.dblHitoriBun, pri_xlColorDefault)

                        intCol = pro_intCol_bun_start + 1
                        '一人分量単位
                        subDataItemSet(intCol, intRowCnt, srtPrintInfoTmp.strHitoriBunTani.Trim, False, pri_xlColorDefault, pri_xlColorDefault)
                    End If

                    'データセット
                    intCol = pro_intCol_bun_start + 2
                    '一人分量(g)
                    subDataItemSet(intCol, intRowCnt, srtPrintInfoTmp.dblHitoriBunG, pri_xlColorDefault)

                    'アレルギー情報セット
                    subSetMeisaiDataAlr(intRowCnt, srtPrintInfoTmp.intAlrKbnList)
                End If

                ' One sheet row per entry, dish rows included.
                intRowCnt = intRowCnt + 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 学年別換算率セット
    ''' </summary>
    ''' <param name="prm_decGakunenKansanRitsu"></param>
    ''' <remarks></remarks>
    Protected Sub subSetGakunenKansanRitsu(ByVal prm_decGakunenKansanRitsu As Decimal)
        ' Replaces the rate loaded by subGetGakunenInfo; it affects only gram values that
        ' subSetHitoriBunInfo computes after this call.
        pri_decGakunenKansanRitsu = prm_decGakunenKansanRitsu
    End Sub

End Class
