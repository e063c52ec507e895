''' <summary>
''' Builds a stocktaking list printout for one order-aggregation group and month by filling in the
''' Overrides hooks of clsBasePrint. subSetCondition stores the group, date range and print kind in
''' pro_srtCdtn, and the data query and the header read them from there, so it has to be called
''' before printing starts. fncOvrGetDataTable prepares a work table and fetches rows. subOvrDataSet
''' folds consecutive rows with the same food key into one srtPrintInfo each and collects them in
''' pri_ListPrintInfo. subOutputData then writes one sheet row per food and starts a new page after
''' row 46. Stock on hand is taken from the stocktaking figure when one exists; otherwise it is
''' carry-over plus purchases minus payouts plus adjustments, which is then converted to the stock
''' unit and priced.
''' </summary>
Public Class clsHPrintTanaorosiList
    Inherits clsBasePrint
    '***************************************************************************************
    '　機能：コンストラクタ
    '　引数：prm_form
    '***************************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor receives the form before the list and helper are created, so
        ' pri_ListPrintInfo starts empty for each new instance.
        MyBase.New(prm_form)
        pri_ListPrintInfo = New ArrayList
        ' clsHPrintFunc is handed this print object itself.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    '***************************************************************************************
    '　機能：印刷データ取得に必要なパラメータを条件構造体にセットする
    '　引数：prm_intHacchuGrpNo=発注集計グループ番号, prm_strDayS=集計期間(開始),　prm_strDayE=集計期間(終了)
    '   　　prm_printkind=出力対象な入所者・職員
    '***************************************************************************************
    Public Sub subSetCondition(ByVal prm_intHacchuGrpNo As Integer, ByVal prm_strHacchuGrpNm As String _
                    , ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_printkind As clsEnum.e_print_kind _
                    )
        ' pro_srtCdtn is a structure field, so these nested assignments change the stored
        ' condition in place. The group number feeds the work-table call and the WHERE clause, and
        ' the group name is printed in the header.
        pro_srtCdtn.srtHacchuGrp.intNo = prm_intHacchuGrpNo
        pro_srtCdtn.srtHacchuGrp.strNm = prm_strHacchuGrpNm
        ' strE needs at least six characters with the year-month first: fncOvrGetDataTable uses
        ' its first six for the month filter, and the header formats it through fncConvDateFormat.
        ' strS is passed only to subSetDayWkZaikoTbl.
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.printKind = prm_printkind
    End Sub

    '***************************************************************************************
    '　機能：OverrideされたInitBefore
    '　引数：なし
    '　戻値：エラーが無ければtrue
    '　備考：
    '***************************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Data rows begin at sheet row 6. subOutputData reads this back through fncGetRowStart
            ' for the first page and after each page break.
            Call subSetRowStart(c_list.row_start_item)

            Return True

        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            ' subAddKeiro receives this type's name and the current method name, and then the same
            ' exception object is rethrown, so each method it passes through adds its own entry.
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    '***************************************************************************************
    '　機能：OverrideされたGetDataTable
    '　引数：なし
    '　戻値：Datatable
    '　備考：
    '***************************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' The work table is built first, for the group and the whole strS to strE range. The query
        ' below then filters only by the month of strE.
        Try
            'データテーブル用意
            Call pro_clsCom.subSetDayWkZaikoTbl(pro_srtCdtn.srtHacchuGrp.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)


            ' {0} is the table name, {1} the group number and {2} the year-month. For an end date
            ' starting YYYYMM the filter becomes 年月日 IN ('YYYYMM00','YYYYMM99'), the two suffixes
            ' that subOvrDataSet treats as carry-over and stocktaking rows.
            Dim strWhere As String = "{0}.発注集計グループ={1} AND {0}.年月日 IN ('{2}00','{2}99') "

            ' Substring(0, 6) throws for an end date shorter than six characters, and that error
            ' is wrapped as a ThrowException below.
            strWhere = String.Format(strWhere, "T_在庫", pro_srtCdtn.srtHacchuGrp.intNo, pro_srtCdtn.srtDate.strE.Substring(0, 6))


            'データの取得
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print127, , strWhere)

        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    '***************************************************************************************
    '　機能：OverrideされたHeadItemSet
    '　引数：なし
    '　戻値：なし
    '　備考：
    '***************************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            ' Header layout: row 1 holds the title and the ouin block, row 2 the group name, and
            ' row 3 the target month and the print date.
            Dim intRow As Integer = 1
            '表題セット
            Call subHeadItemSetTitle(c_header_col.title, intRow)

            '宛名セット
            Call subHeadItemSetOuin(c_header_col.ouin, intRow, c_header_col.ouin_offx)

            intRow += 1
            '施設情報
            Call subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtHacchuGrp.strNm)

            ' The month goes in the same column as the group name (shisetsu, which has the same
            ' value 1 as taisyo_date), one row lower.
            intRow += 1
            '対象年月
            Call subHeadItemSetItem(c_header_col.shisetsu, intRow, fncConvDateFormat(pro_srtCdtn.srtDate.strE))

            '印刷日時セット
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRow)

        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '***************************************************************************************
    '　機能：OverrideされたDataSet
    '　引数：prm_dt=DBからGetしたDatatable
    '　戻値：なし
    '　備考：
    '***************************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try

            ' Key of the current row and of the previous row. An empty previous key means no food
            ' has been started yet, so the first row does not append an empty entry.
            Dim strShn_grp_cd As String = ""
            Dim strShn_grp_cd_BF As String = ""


            ' These locals only carry one row's value before it is added into strPrintInfo. Each
            ' case assigns them before use, so resetting them on a food change does not affect the
            ' totals.
            Dim decNyushoKounyu_ryo As Decimal = 0
            Dim decNyushoKounyu_ryog As Decimal = 0
            Dim decNyushoHaraidasi_ryo As Decimal = 0
            Dim decNyushoHaraidasi_ryog As Decimal = 0
            Dim decZaikoChousei_ryo As Decimal = 0
            Dim decZaikoChousei_ryog As Decimal = 0
            Dim decTanaoroshi As Decimal = 0
            Dim decTanaoroshig As Decimal = 0
            Dim decKurikoshi As Decimal = 0
            Dim decKurikoshig As Decimal = 0

            ' srtPrintInfo is a structure, so strPrintInfo holds the current food's running totals
            ' by value. Setting it to Nothing resets every field to its default (0, False,
            ' Nothing).
            Dim strPrintInfo As srtPrintInfo = Nothing
            Dim decTanka As Decimal = 0


            Dim dr As DataRow
            Dim intRow As Integer
            ' Rows must arrive grouped by food, with the 00 row before the other rows of that
            ' food. Grouping relies only on the key changing between consecutive rows. The unit
            ' factor decKanzan is set only in the 00 case, so rows read before it are divided by
            ' the default factor 1.
            For intRow = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(intRow)

                'グループコードセット
                With dr
                    ' The key pads 食品群 and 食品コード to width 3. For 食品群 1, 食品コード 23 and 枝番 "_" the
                    ' key is "  1- 23  " with two trailing spaces, while 枝番 5 gives "  1- 23-5".
                    If .Item("食品枝番") = "_" Then
                        strShn_grp_cd = String.Format("{0}-{1}  ", .Item("食品群").ToString.PadLeft(3), .Item("食品コード").ToString.PadLeft(3))
                    Else
                        strShn_grp_cd = String.Format("{0}-{1}-{2}", .Item("食品群").ToString.PadLeft(3), .Item("食品コード").ToString.PadLeft(3), .Item("食品枝番"))
                    End If
                End With

                ' A new key closes the previous food: the finished structure is added to the list
                ' and then the totals are reset. Because ArrayList.Add boxes a copy of the
                ' structure, later changes to strPrintInfo do not alter the stored entry.
                If strShn_grp_cd <> strShn_grp_cd_BF Then
                    '食品変更時は、在庫リストを印刷
                    If strShn_grp_cd_BF <> "" Then
                        '印刷データリストに追加
                        pri_ListPrintInfo.Add(strPrintInfo)
                        strPrintInfo = Nothing


                        strShn_grp_cd_BF = ""

                        decNyushoKounyu_ryog = Nothing
                        decNyushoKounyu_ryo = Nothing
                        decNyushoHaraidasi_ryog = Nothing
                        decNyushoHaraidasi_ryo = Nothing

                        decZaikoChousei_ryog = Nothing
                        decZaikoChousei_ryo = Nothing

                        decTanaoroshig = Nothing
                        decTanaoroshi = Nothing

                        decKurikoshig = Nothing
                        decKurikoshi = Nothing

                    End If


                    ' Defaults for a new food are the gram unit with factor 1 and price 0, so a
                    ' food without a 00 row is still converted in grams. Every total starts at
                    ' zero so that the += steps below start clean.
                    strPrintInfo.strShokuhinName = dr.Item("呼び名").ToString
                    strPrintInfo.decKurikoshi = Nothing
                    strPrintInfo.decKurikoshig = Nothing
                    strPrintInfo.strBikou = ""
                    strPrintInfo.bolTanaoroshiZumi = False

                    strPrintInfo.strTani = "g"
                    strPrintInfo.decKanzan = 1
                    strPrintInfo.decTanka = Nothing
                    strPrintInfo.strTani_Lot = ""


                    strPrintInfo.decTanaoroshi = Nothing
                    strPrintInfo.decTanaoroshig = Nothing

                    strPrintInfo.decKounyu_ryog_nyu = Nothing
                    strPrintInfo.decHaraidashi_ryog_nyu = Nothing

                    strPrintInfo.decKounyu_ryog_syo = Nothing
                    strPrintInfo.decHaraidashi_ryog_syo = Nothing

                    strPrintInfo.decZaikoChousei_ryog = Nothing

                    strPrintInfo.decKounyu_ryo_nyu = Nothing
                    strPrintInfo.decHaraidashi_ryo_nyu = Nothing

                    strPrintInfo.decZaikoChousei_ryo = Nothing

                End If

                ' Characters 7–8 of 年月日 select the row type: 00 is carry-over, 99 is stocktaking,
                ' and anything else is one day's movements. A value shorter than eight characters
                ' throws.
                Select Case dr.Item("年月日").ToString.Substring(6, 2)
                    Case "00"
                        '繰越在庫の場合

                        strPrintInfo.decKurikoshig = Decimal.Parse(dr.Item("在庫調整量g"))

                        ' 在庫単位 picks which of the four unit, factor, price and lot column sets
                        ' describes the stock. Code 0 and unknown values fall back to grams with
                        ' factor 1.
                        Select Case dr.Item("在庫単位").ToString
                            Case "0"
                                strPrintInfo.strTani = "g"
                                strPrintInfo.decKanzan = 1
                                ' For grams the price is divided by 1000 and rounded to 2 places
                                ' to give a per-gram price; for example, 単価1 of 250 gives 0.25.
                                ' subOutputData can then multiply it directly by a gram quantity.
                                decTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Decimal.Parse(dr.Item("単価1")) / 1000, 2)
                                strPrintInfo.decTanka = decTanka
                                strPrintInfo.strTani_Lot = ""

                            Case "1"
                                strPrintInfo.strTani = dr.Item("単位1").ToString
                                strPrintInfo.decKanzan = Decimal.Parse(dr.Item("換算1"))
                                strPrintInfo.decTanka = Decimal.Parse(dr.Item("単価1"))
                                strPrintInfo.strTani_Lot = dr.Item("ロット単位1").ToString
                            Case "2"
                                strPrintInfo.strTani = dr.Item("単位2").ToString
                                strPrintInfo.decKanzan = Decimal.Parse(dr.Item("換算2"))
                                strPrintInfo.decTanka = Decimal.Parse(dr.Item("単価2"))
                                strPrintInfo.strTani_Lot = dr.Item("ロット単位2").ToString
                            Case "3"
                                strPrintInfo.strTani = dr.Item("単位3").ToString
                                strPrintInfo.decKanzan = Decimal.Parse(dr.Item("換算3"))
                                strPrintInfo.decTanka = Decimal.Parse(dr.Item("単価3"))
                                strPrintInfo.strTani_Lot = dr.Item("ロット単位3").ToString
                            Case "4"
                                strPrintInfo.strTani = dr.Item("単位4").ToString
                                strPrintInfo.decKanzan = Decimal.Parse(dr.Item("換算4"))
                                strPrintInfo.decTanka = Decimal.Parse(dr.Item("単価4"))
                                strPrintInfo.strTani_Lot = dr.Item("ロット単位4").ToString
                            Case Else
                                strPrintInfo.strTani = "g"
                                strPrintInfo.decKanzan = 1
                                ' An unknown unit code leaves the price at 0, so that food's
                                ' printed amount is 0.
                                strPrintInfo.decTanka = Nothing
                                strPrintInfo.strTani_Lot = ""
                        End Select

                        'GがKに満たない場合 発生するので、gに換算して金額を求める
                        decKurikoshi = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, strPrintInfo.decKurikoshig / strPrintInfo.decKanzan, 2)
                        ' Carry-over grams are converted into the stock unit; for example, 1500 g
                        ' with factor 500 gives 3. The divisor comes from 換算n in cases 1–4 and
                        ' must not be zero.
                        strPrintInfo.decKurikoshi = decKurikoshi


                    Case "99"
                        '棚卸の場合

                        strPrintInfo.bolTanaoroshiZumi = True

                        '小数点2位
                        strPrintInfo.decTanaoroshig = Decimal.Parse(dr.Item("在庫調整量g"))
                        ' Stocktaking grams are converted with whatever decKanzan the 00 row set,
                        ' or 1 if there was none. bolTanaoroshiZumi makes subOutputData print this
                        ' figure instead of the computed balance.
                        decTanaoroshi = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, strPrintInfo.decTanaoroshig / strPrintInfo.decKanzan, 2)
                        strPrintInfo.decTanaoroshi = decTanaoroshi

                    Case Else
                        '入所者購入量
                        decNyushoKounyu_ryog = Decimal.Parse(dr.Item("購入量g_入所者"))
                        ' Each of the four movement amounts is converted and rounded per row
                        ' before being added. Summed unit figures can therefore differ slightly
                        ' from converting the gram total once. The decNyusho locals are reused for
                        ' the staff columns too.
                        decNyushoKounyu_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decNyushoKounyu_ryog / strPrintInfo.decKanzan, 2)

                        strPrintInfo.decKounyu_ryo_nyu += decNyushoKounyu_ryo
                        strPrintInfo.decKounyu_ryog_nyu += decNyushoKounyu_ryog

                        '職員購入量
                        decNyushoKounyu_ryog = Decimal.Parse(dr.Item("購入量g_職員"))
                        decNyushoKounyu_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decNyushoKounyu_ryog / strPrintInfo.decKanzan, 2)

                        strPrintInfo.decKounyu_ryo_syo += decNyushoKounyu_ryo
                        strPrintInfo.decKounyu_ryog_syo += decNyushoKounyu_ryog

                        '入所者払出量
                        decNyushoHaraidasi_ryog = Decimal.Parse(dr.Item("払出量g_入所者"))
                        decNyushoHaraidasi_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decNyushoHaraidasi_ryog / strPrintInfo.decKanzan, 2)

                        strPrintInfo.decHaraidashi_ryo_nyu += decNyushoHaraidasi_ryo
                        strPrintInfo.decHaraidashi_ryog_nyu += decNyushoHaraidasi_ryog

                        '職員払出量
                        decNyushoHaraidasi_ryog = Decimal.Parse(dr.Item("払出量g_職員"))
                        decNyushoHaraidasi_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decNyushoHaraidasi_ryog / strPrintInfo.decKanzan, 2)

                        strPrintInfo.decHaraidashi_ryo_syo += decNyushoHaraidasi_ryo
                        strPrintInfo.decHaraidashi_ryog_syo += decNyushoHaraidasi_ryog

                        '在庫調整量
                        decZaikoChousei_ryog = Decimal.Parse(dr.Item("在庫調整量g"))
                        ' The adjustment total enters the balance in subOutputData with a plus
                        ' sign, so a value of -50 here lowers the computed stock by 50 g.
                        decZaikoChousei_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZaikoChousei_ryog / strPrintInfo.decKanzan, 2)

                        strPrintInfo.decZaikoChousei_ryo += decZaikoChousei_ryo
                        strPrintInfo.decZaikoChousei_ryog += decZaikoChousei_ryog

                End Select

                dr = Nothing

                ' The key is remembered only after the row is processed, for comparison with the
                ' next row. The last food is never closed by a key change, so it is added after
                ' the loop.
                strShn_grp_cd_BF = strShn_grp_cd


                ' If the progress counter returns False, the method leaves at once: the last food
                ' is not added, subOutputData is not called, and no data rows are written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '印刷データリストに追加
            pri_ListPrintInfo.Add(strPrintInfo)

            '出力
            Call subOutputData()


        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


    '***************************************************************************************
    '　機能：データセット部品
    '　引数：なし
    '　戻値：なし
    '　備考：
    '***************************************************************************************
    Protected Sub subOutputData()

        Dim strShurui As String = ""
        Dim decKingaku As Decimal = Nothing

        Dim decZaiko_ryo As Decimal = 0
        Dim decZaiko_ryog As Decimal = 0

        Dim intCol As Integer = 0
        Dim intRow As Integer = 0

        Try
            ' Rows 6 to 46 are used on each page, 41 food rows. When the next row would pass 46, a
            ' new page is added from Sheet1 and writing restarts at row 6.
            intRow = fncGetRowStart()

            ' Each entry is unboxed to a copy; this loop only reads it.
            For Each srtPrintInfo As srtPrintInfo In pri_ListPrintInfo
                If intRow > c_list.row_max Then
                    'シートの追加とサイズ指定
                    Call subNewPage("Sheet1")


                    intRow = fncGetRowStart()
                End If

                intCol = c_list_col.shn_nm
                strShurui = srtPrintInfo.strShokuhinName
                Call subDataItemSet(intCol, intRow, strShurui)


                ' Columns written are 1 name, 3 unit, 5 lot unit, 6 stock in unit, 7 unit again, 8
                ' stock in grams, 9 price, 10 amount and 11 remark. Columns 2 and 4 are not
                ' written by this loop.
                intCol = c_list_col.tanaorosi_tani
                strShurui = srtPrintInfo.strTani
                Call subDataItemSet(intCol, intRow, strShurui)

                intCol = c_list_col.tanaorosi_lot_tani
                strShurui = srtPrintInfo.strTani_Lot
                Call subDataItemSet(intCol, intRow, strShurui)


                '在庫が棚卸しされているか確認
                If srtPrintInfo.bolTanaoroshiZumi Then
                    '''''''''''''''''''''''''''''''''''''''''''
                    '棚卸済みの場合
                    '''''''''''''''''''''''''''''''''''''''''''
                    decZaiko_ryog = srtPrintInfo.decTanaoroshig
                Else
                    '''''''''''''''''''''''''''''''''''''''''''
                    '在庫未棚卸しの場合
                    '''''''''''''''''''''''''''''''''''''''''''


                    decZaiko_ryog = srtPrintInfo.decKurikoshig _
                                        + ((srtPrintInfo.decKounyu_ryog_nyu + srtPrintInfo.decKounyu_ryog_syo) - (srtPrintInfo.decHaraidashi_ryog_nyu + srtPrintInfo.decHaraidashi_ryog_syo)) _
                                        + srtPrintInfo.decZaikoChousei_ryog

                End If

                ' Example without stocktaking: carry-over 1000 g, purchases 500 + 200 g, payouts
                ' 300 + 100 g and adjustment -50 g give 1250 g. With factor 500 that is 2.5 units,
                ' and a unit price of 300 gives an amount of 750. The amount uses the rounded unit
                ' quantity, not the grams. In grams (factor 1), the per-gram price multiplies the
                ' gram count directly.
                decZaiko_ryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZaiko_ryog / srtPrintInfo.decKanzan, 2)
                '金額
                decKingaku = decZaiko_ryo * srtPrintInfo.decTanka
                '金額端数処理
                decKingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKingaku, 2)

                intCol = c_list_col.zaiko
                ' Numeric cells are passed as Double through CDbl, while text cells go in as
                ' String.
                Call subDataItemSet(intCol, intRow, CDbl(decZaiko_ryo))

                intCol = c_list_col.zaiko_tani
                strShurui = srtPrintInfo.strTani
                Call subDataItemSet(intCol, intRow, strShurui)

                intCol = c_list_col.naiyouryou
                Call subDataItemSet(intCol, intRow, CDbl(decZaiko_ryog))

                intCol = c_list_col.tanka
                Call subDataItemSet(intCol, intRow, CDbl(srtPrintInfo.decTanka))

                intCol = c_list_col.kingaku
                Call subDataItemSet(intCol, intRow, CDbl(decKingaku))

                intCol = c_list_col.bikou
                strShurui = srtPrintInfo.strBikou
                Call subDataItemSet(intCol, intRow, strShurui)

                ' The row advances once per food, so each srtPrintInfo occupies exactly one sheet
                ' row.
                intRow += 1
            Next


        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '***************************************************************************************
    '　機能：文字列編集関数（年月）
    '　引数：prm_Date=表示日付(yyyymm)
    '　戻値：文字列編集結果
    '　備考：
    '***************************************************************************************
    Protected Function fncConvDateFormat(ByVal prm_Date As String) As String

        Try

            ' Only the first six characters are used, so a value that has day digits after the
            ' month also works. Integer.Parse drops a leading zero of the month, so month text 03
            ' prints as 3月. Shorter or non-numeric month text throws and is wrapped below.
            Return String.Format("{0}年{1}月", prm_Date.Substring(0, 4), Integer.Parse(prm_Date.Substring(4, 2)))

        Catch ue As clsShard.ThrowException
            '呼び出し元へスロー
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '排他制御以外のエラーの場合は、クライアント側へスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


#Region "プロパティ変数の定義"

    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Set by subSetCondition and read by the query, the work-table call and the header.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn        ' 印刷データ条件格納用構造体

    ''' <summary>
    ''' Holds boxed srtPrintInfo values, one per food in the order the rows arrived. It is created
    ''' in the constructor and only added to in the code here.
    ''' </summary>
    Protected pri_ListPrintInfo As ArrayList

#End Region

#Region "定数定義"

    ''' <summary>
    ''' Header column numbers. ouin_offx is passed as an extra offset to subHeadItemSetOuin, and
    ''' taisyo_date shares the value 1 with shisetsu.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 3
        shisetsu = 1
        taisyo_date = 1
        print_date = 11
        ouin = 9
        ouin_offx = -5
    End Enum


    ''' <summary>
    ''' row_item_max 41 equals row_max 46 minus row_start_item 6 plus 1, the number of food rows per
    ''' page. col_max 11 matches bikou, the last list column.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_item = 6
        row_max = 46
        col_max = 11
        row_item_max = 41
    End Enum

    ''' <summary>
    ''' Sheet column for each printed field of a food row, in left-to-right order.
    ''' </summary>
    Private Enum c_list_col As Integer
        shn_nm = 1

        tanaorosi = 2
        tanaorosi_tani = 3
        tanaorosi_lot = 4
        tanaorosi_lot_tani = 5

        zaiko = 6
        zaiko_tani = 7
        naiyouryou = 8
        tanka = 9
        kingaku = 10
        bikou = 11
    End Enum

#End Region

#Region "独自構造体定義"

    ''' <summary>
    ''' Print conditions: srtHacchuGrp supplies intNo and strNm, and srtDate supplies strS and strE,
    ''' as set in subSetCondition.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtHacchuGrp As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public printKind As clsEnum.e_print_kind
    End Structure


    ''' <summary>
    ''' One food's print line. Fields ending in g are gram totals, and their partners without g are
    ''' in the stock unit, where decKanzan is grams per unit. The _nyu and _syo suffixes separate
    ''' 入所者 and 職員 amounts.
    ''' </summary>
    Protected Structure srtPrintInfo
        Public strShokuhinName As String '食品名

        Public decKounyu_ryo_nyu As Decimal       '入所者購入量
        Public decKounyu_ryog_nyu As Decimal      '入所者購入量（g）

        Public decKounyu_ryo_syo As Decimal       '職員購入量
        Public decKounyu_ryog_syo As Decimal      '職員購入量（g）


        Public decHaraidashi_ryo_nyu As Decimal       '入所者払出量
        Public decHaraidashi_ryog_nyu As Decimal      '入所者払出量（g）

        Public decHaraidashi_ryo_syo As Decimal       '職員払出量
        Public decHaraidashi_ryog_syo As Decimal      '職員払出量（g）

        Public decZaikoChousei_ryo As Decimal '在庫数
        Public decZaikoChousei_ryog As Decimal '在庫数(g)

        Public strTani As String '単位
        Public strTani_Lot As String '単位
        Public decKanzan As Decimal '換算
        Public decTanka As Decimal '単価
        Public strBikou As String '備考


        ''' <summary>
        ''' The printed balance in subOutputData is computed only from the gram fields. The
        ''' converted fields are accumulated alongside them.
        ''' </summary>
        Public decKurikoshi As Decimal        '繰越量
        Public decKurikoshig As Decimal        '繰越量(g)

        Public decTanaoroshi As Decimal '棚卸量
        Public decTanaoroshig As Decimal '棚卸量(g)

        ''' <summary>
        ''' Set only when a 99 row was read for this food. It switches the printed stock from the
        ''' computed balance to the stocktaking figure.
        ''' </summary>
        Public bolTanaoroshiZumi As Boolean '棚卸済みフラグ

    End Structure

#End Region

End Class
