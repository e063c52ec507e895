''' <summary>
''' Fills the shared menu-sheet layout with the food rows for one plan, a menu number range and one
''' meal type. fncOvrGetDataTable fetches the rows. subOvrDataSet walks them as a control break on
''' menu number, time category and dish number, building srtPrintInfo entries through the base
''' helpers, and passes each full set of seven menus to subOutputData before opening a new page. The
''' header override adds the plan number and meal-type name on row 3, beside the base header's print
''' date.
''' </summary>
Public Class clsHPrintKihonKon_1
    Inherits clsHPrintKihonKon

    Protected Enum c_header_col_1
        kihon = 4
        shokushu = 7
    End Enum

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Runs the base header first, then writes the plan number as a numeric value at column 4 and
    ''' the meal-type name at column 7 of row 3.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            MyBase.subOvrHeadItemSet()

            Dim intRow As Integer = 0

            '----------------------------------------------------------------------
            '献立原案
            '----------------------------------------------------------------------
            intRow = 3
            subHeadItemSetItem(c_header_col_1.Kihon, intRow, CDbl(pro_srtCdtn.intKihonNo.intNo))

            '----------------------------------------------------------------------
            '食種
            '----------------------------------------------------------------------
            subHeadItemSetItem(c_header_col_1.Shokushu, intRow, pro_srtCdtn.srtShokushu.strNm, False)

        Catch exp As clsShard.ThrowException
            '潜り専用
            exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exp As Exception
            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' Filters on plan number, an inclusive menu number range and meal type. Plan 12, menus 1 to 5
    ''' and type 3 give 献立原案番号 = 12 AND 献立番号 BETWEEN 1 AND 5 AND 食種区分 = 3, each column qualified by
    ''' T_献立基本食品.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try

            Dim tbl As String = "T_献立基本食品"

            Dim strWhere As String = ""

            Dim strTemp As String = ""

            strTemp = "{1}.献立原案番号 = {0} " & System.Environment.NewLine
            strWhere &= String.Format(strTemp, pro_srtCdtn.intKihonNo.intNo, tbl)

            strTemp = "AND {2}.献立番号 BETWEEN {0} AND {1} " & System.Environment.NewLine
            strWhere &= String.Format(strTemp, pro_srtCdtn.intKondate.intS, pro_srtCdtn.intKondate.intE, tbl)

            strTemp = "AND {1}.食種区分 = {0} " & System.Environment.NewLine
            strWhere &= String.Format(strTemp, pro_srtCdtn.srtShokushu.intNo, tbl)

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print105_khn, _
                                           "", _
                                           strWhere, _
                                           "", _
                                           "", _
                                           "")

        Catch exp As clsShard.ThrowException
            '潜り専用
            exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exp As Exception
            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Treats the rows as ordered by menu, time category and dish. The line counter adds 1 for a
    ''' category label, 2 for each dish heading and 1 per food; one category with dish A (2 foods)
    ''' then dish B (1 food) counts 1+2+1+1+2+1 = 8.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Dim KondateComp As Integer = -1
        Dim timeKbnComp As Integer = -1
        Dim ryoCdComp As Integer = -1

        Dim PrintInfoRow As srtPrintInfoRow
        Dim SrcPrintInfo As srtPrintInfo

        Dim dr As DataRow
        Dim KonNm As String         '表示テーブルに出力する行の場所を決める文字列

        Dim Kondate_No As Integer
        Dim Time_kbn As Integer
        Dim Eda_No As Integer
        Dim Ryo_CD As Integer

        Dim ListTimeHitoribun As New ArrayList
        Dim lngMeisaiCnt As Long = 0

        Try

            For cnt As Integer = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows.Item(cnt)

                Kondate_No = Integer.Parse(dr("献立番号"))
                Time_kbn = Integer.Parse(dr("時間区分"))
                Ryo_CD = Integer.Parse(dr("料理番号"))
                Eda_No = Integer.Parse(dr("献立枝番"))

                ' The pending rows belong to the previous menu's category, so they must be flushed
                ' before SrcPrintInfo is replaced below. The -1 check skips this on the first row,
                ' when nothing is pending.
                If Kondate_No <> KondateComp Or Time_kbn <> timeKbnComp Then
                    If timeKbnComp <> -1 Then
                        Call subSetTimekbnInfo(timeKbnComp, ListTimeHitoribun, SrcPrintInfo.PrintInfo, lngMeisaiCnt)
                    End If
                End If

                If Kondate_No <> KondateComp Then
                    If KondateComp <> -1 Then
                        'キーブレイク

                        'データ登録
                        pro_PrintInfo.Add(SrcPrintInfo)

                        '１ページ７サイクル
                        If pro_PrintInfo.Count >= c_list.Col_max Then
                            subOutputData()

                            subNewPage("Sheet1")

                            pro_PrintInfo.Clear()
                            'ページをまたいだため、クリア
                            ReDim pro_intOutputCnt(pro_conTimekbnMax)
                        End If
                    End If


                    ' For menu 3 the band header reads "献立番号3".
                    KonNm = String.Format("献立番号{0}", Kondate_No)

                    SrcPrintInfo = fncCreatePrintInfo(CStr(Kondate_No), KonNm)
                    ' The totals are filled as soon as the menu starts, so they are complete
                    ' before the menu is stored.
                    subSumEiyo(pro_srtCdtn.srtShokushu.intNo, Kondate_No, SrcPrintInfo.dblEiyo)

                End If

                If Kondate_No <> KondateComp Or Time_kbn <> timeKbnComp Then
                    '時間区分出力行
                    PrintInfoRow = fncCreatePrintInfoRow("", c_data_kbn.tmk, dr)
                    ListTimeHitoribun.Add(PrintInfoRow)

                    'アウトプットカウントをプラス
                    lngMeisaiCnt += 1
                End If


                ' A heading is added whenever the menu, category or dish number changes, so the
                ' same dish number under a new category still gets its own heading.
                If Kondate_No <> KondateComp Or Time_kbn <> timeKbnComp Or Ryo_CD <> ryoCdComp Then
                    '料理名
                    PrintInfoRow = fncCreatePrintInfoRow(dr("料理名").ToString, c_data_kbn.ryo, dr)
                    ListTimeHitoribun.Add(PrintInfoRow)

                    'アウトプットカウントをプラス
                    lngMeisaiCnt += 2
                End If

                '食品
                PrintInfoRow = fncCreatePrintInfoRow(dr("呼び名").ToString, c_data_kbn.shn, dr)
                ListTimeHitoribun.Add(PrintInfoRow)

                'アウトプットカウントをプラス
                lngMeisaiCnt += 1

                KondateComp = Kondate_No
                timeKbnComp = Time_kbn
                ryoCdComp = Ryo_CD

                ' When the progress bar reports a stop, the method returns without printing the
                ' menus still pending.
                If fncPrgrsBarCountUp() = False Then
                    Return
                End If
            Next

            ' After the loop, the last category and the last menu are still pending; they are
            ' flushed, stored and printed here.
            Call subSetTimekbnInfo(timeKbnComp, ListTimeHitoribun, SrcPrintInfo.PrintInfo, lngMeisaiCnt)

            'データ登録
            pro_PrintInfo.Add(SrcPrintInfo)

            subOutputData()

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exp As Exception

            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

End Class
