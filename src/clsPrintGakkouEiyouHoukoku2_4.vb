' Builds a food-intake report sheet from actual menu food records for one school, branch and date
' range. It sums each person's intake per menu day into report lines keyed by output category and
' weekly-report category code. It then writes day amounts, totals, daily averages, standard values
' and fulfilment rates onto a sheet template. subOvrDataSet drives the work: it fetches the menu
' days, builds the fixed line list (subSetBunruiKijun) and widens the template (subPageFormat). It
' then streams the data rows, accumulating into pri_srtWork and pri_srtTotal through
' subCalcSesshuRyo and flushing each finished group into pri_srtMeisai with subSetStructure, and
' finally writes the detail lines and footer. The three srtOutput fields are state shared by these
' methods, so the line list must exist before the loop and the last flush must happen before
' output.
Imports System.Reflection

Public Class clsPrintGakkouEiyouHoukoku2_4
    Inherits clsPrintGakkouEiyouHoukoku2

#Region "クラス定数・列挙型"

    ''' <summary>
    ''' ヘッダー情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Sheet column numbers of the header cells; the constructor hands them to the base class
        ''' through its pro_intCol_ fields.
        ''' </summary>
        title = 3
        eda = 1
        todofuken = 12
        school = 8
    End Enum

    ''' <summary>
    ''' 明細行情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list
        ''' <summary>
        ''' row_max is the number of detail lines the template holds. Each line beyond it makes
        ''' subPageFormat insert one sheet row and pushes the footer, which otherwise starts at
        ''' row_start_footer, down by one row.
        ''' </summary>
        row_max = 33
        row_start_footer = 43
    End Enum

    ''' <summary>
    ''' 明細列情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_col
        ''' <summary>
        ''' Detail-line columns. Day intakes run rightwards from sesshu_start, one column per menu
        ''' day, so five days fill columns 4 to 8, just before kei at 9.
        ''' </summary>
        kbn_nm = 1
        sesshu_start = 4
        kei = 9
        heikin = 10
        kijun = 11
        jusoku = 12
    End Enum

#End Region

#Region "クラス変数"

    ''' <summary>
    ''' 帳票集計用構造体の配列（表示行数）
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtMeisai() As srtOutput

    ''' <summary>
    ''' 帳票集計用構造体（合計行用）
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtTotal As srtOutput

    ''' <summary>
    ''' 帳票集計用構造体（作業用）
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtWork As srtOutput

    ''' <summary>
    ''' 帳票出力用構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtOutput
        ''' <summary>
        ''' intBunrui and intKsiCd together identify a report line. dblSesshu holds one intake sum
        ''' per menu day, indexed in the order of the menu-day list, and dblTotal holds the sum over
        ''' all days.
        ''' </summary>
        Dim intBunrui As Integer
        Dim intKsiCd As Integer
        Dim strKsiNm As String
        Dim dblSesshu() As Double
        Dim dblTotal As Double
        Dim dblKijun As Double
    End Structure

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">[IN]呼び出し元フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_intCol_title = c_header_col.title
        pro_intCol_todofuken = c_header_col.todofuken
        pro_intCol_eda = c_header_col.eda
        pro_intCol_school = c_header_col.school
    End Sub

#End Region

#Region "オーバーライド メソッド"

    ''' <summary>
    ''' データ集計用のレコードセットを返します
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim sqlwhere As String = ""

            ' Base filter for the chosen school, branch and date range on T_献立実績食品; the appended
            ' clause keeps only records whose 個付番号 is 0.
            sqlwhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品", pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)
            sqlwhere = sqlwhere & "AND (T_献立実績食品.個付番号 = 0)" & Environment.NewLine

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print19, "", sqlwhere)
        Catch ex As clsShard.ThrowException
            ' Known exceptions get this method appended to their route and are rethrown; any other
            ' exception is wrapped, so callers only ever see clsShard.ThrowException. The same
            ' pattern is used in every method below.
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データテーブルをデータ集計用のレコードセットへ反映します
    ''' </summary>
    ''' <param name="prm_dt">[IN]反映元のデータセット</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intBunrui As Integer = 0
            Dim intPreBunrui As Integer = 0
            Dim intKsiCdMae As Integer = 0
            Dim intKsiCd As Integer = 0
            Dim i As Integer = 0
            Dim srtKonDayWork() As srtKonDay
            Dim intKonCnt As Integer = 0
            Dim lngJtInn As Long = 0

            ReDim srtKonDayWork(0)

            ' fncGetKonday fills the menu-day list. Each day's position in it fixes the day column
            ' its intake lands in, and its length becomes the number of day columns printed and
            ' the divisor for averages.
            Call fncGetKonday(srtKonDayWork, pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

            intKonCnt = srtKonDayWork.Length

            'データ表に記載する分類や食品を取得
            Call subSetBunruiKijun()

            '印刷項目の設定
            Call subPageFormat(pri_srtMeisai.Length)

            ' The grand-total array must be sized before subCalcSesshuRyo adds into it; the
            ' per-line arrays are sized in subSetBunruiKijun.
            ReDim pri_srtTotal.dblSesshu(pro_intSesshuArray)

            ' With no data rows the loop is skipped. The final flush then matches no line, because
            ' pri_srtWork still has category 0, so every line prints zeros.
            For i = 0 To prm_dt.Rows.Count - 1

                With prm_dt.Rows(i)

                    ' Looks up the headcount for this row's menu day; it is used only to decide
                    ' below whether the row's intake counts.
                    For ii As Integer = 0 To intKonCnt - 1
                        If srtKonDayWork(ii).strKonDay = .Item("献立日") Then
                            lngJtInn = srtKonDayWork(ii).lngJituin
                            Exit For
                        End If
                    Next

                    intBunrui = Integer.Parse(.Item("出力分類"))
                    intKsiCd = Integer.Parse(.Item("週報分類コード"))

                    ' A new group starts when the output category changes for categories 1 to 3,
                    ' or when the weekly code changes for category 4 and above. Groups must arrive
                    ' contiguous, because subSetStructure overwrites rather than adds, so a split
                    ' group keeps only its last run. intPreBunrui is 0 only before the first row,
                    ' so no empty group is flushed then.
                    If (intBunrui < 4 And intPreBunrui <> intBunrui) Or (intBunrui >= 4 And intKsiCdMae <> intKsiCd) Then
                        If intPreBunrui <> 0 Then
                            Call subSetStructure()
                        End If

                        ' Fresh buffers for the new group only; pri_srtTotal keeps accumulating
                        ' across all groups.
                        ReDim pri_srtWork.dblSesshu(pro_intSesshuArray)
                        pri_srtWork.dblTotal = 0
                        pri_srtWork.intBunrui = intBunrui
                        pri_srtWork.intKsiCd = intKsiCd
                    End If

                    ' Rows whose day has no positive headcount add nothing to either the group or
                    ' the grand total.
                    If lngJtInn > 0 Then
                        Call subCalcSesshuRyo(prm_dt.Rows(i), srtKonDayWork)
                    End If

                    intPreBunrui = intBunrui
                    intKsiCdMae = intKsiCd

                    ' A false return stops processing at once, skipping the last flush and all
                    ' sheet output.
                    If Not fncPrgrsBarCountUp() Then
                        Exit Sub
                    End If

                End With

            Next

            '最後の構造体にセット
            Call subSetStructure()


            '項目の設定
            Call subSetItemData(intKonCnt)
            ' Both output steps use the menu-day count for their column span and their averages.
            Call subSetFooter(intKonCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "データ設定メソッド"

    ''' <summary>
    ''' 帳票出力に必要な分類、食品コードを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetBunruiKijun()
        Try
            Dim intSeitoKbn As Integer = 0
            Dim intRow As Integer = 0
            Dim strSql As String = ""
            Dim DT As DataTable
            Dim i As Integer

            ' The school's kind picks the standard-value column. With 3 the name is "基準値" & 1 and
            ' with 4 it is "基準値" & 2, because & binds looser than minus. Any other kind leaves
            ' every standard at 0, which later prints a dash instead of a rate.
            intSeitoKbn = pro_clsPrintFunc.fncGetSstKbn(pro_srtCdtn.srtSchool.intNo)

            '1～3の設定
            intRow = 0
            For intRow = 0 To 2

                ReDim Preserve pri_srtMeisai(intRow)

                ReDim Preserve pri_srtMeisai(intRow).dblSesshu(pro_intSesshuArray)

                Select Case intRow
                    Case 0
                        pri_srtMeisai(intRow).intBunrui = 1
                        pri_srtMeisai(intRow).intKsiCd = 0
                    Case 1
                        pri_srtMeisai(intRow).intBunrui = 2
                        pri_srtMeisai(intRow).intKsiCd = 0
                    Case 2
                        pri_srtMeisai(intRow).intBunrui = 3
                        pri_srtMeisai(intRow).intKsiCd = 0
                End Select
            Next

            ' Each master row with neither flag becomes its own category-4 line, in table order.
            ' Flagged rows add no line and only supply standards to the fixed lines.
            DT = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shuuhouBun)

            Using DT
                '4以降の設定（他の週報分類を設定しバッファする）
                For i = 0 To DT.Rows.Count - 1

                    If DT.Rows(i).Item("パン麺フラグ") = False And DT.Rows(i).Item("小麦粉製品フラグ") = False Then

                        ReDim Preserve pri_srtMeisai(intRow)

                        pri_srtMeisai(intRow).intBunrui = 4
                        pri_srtMeisai(intRow).intKsiCd = DT.Rows(i).Item("週報分類コード")
                        pri_srtMeisai(intRow).strKsiNm = DT.Rows(i).Item("週報分類名")

                        If intSeitoKbn = 3 Or intSeitoKbn = 4 Then
                            pri_srtMeisai(intRow).dblKijun = DT.Rows(i).Item("基準値" & intSeitoKbn - 2)
                        End If

                        ReDim Preserve pri_srtMeisai(intRow).dblSesshu(pro_intSesshuArray)

                        intRow = intRow + 1

                    Else
                        If DT.Rows(i).Item("パン麺フラグ") = True Then
                            If intSeitoKbn = 3 Or intSeitoKbn = 4 Then
                                pri_srtMeisai(0).dblKijun = DT.Rows(i).Item("基準値" & intSeitoKbn - 2)
                            End If
                        End If

                        If DT.Rows(i).Item("小麦粉製品フラグ") = True Then
                            If intSeitoKbn = 3 Or intSeitoKbn = 4 Then
                                pri_srtMeisai(2).dblKijun = DT.Rows(i).Item("基準値" & intSeitoKbn - 2)
                            End If
                        End If
                    End If
                Next
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷ページ設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)
        Dim lngAdd As Long

        Try
            ' Inserts one sheet row per line beyond row_max, each copied at an offset from
            ' fncGetRowStart; for 40 lines that is 7 insertions.
            If prm_RowCnt > c_list.row_max Then
                For lngAdd = CLng(c_list.row_max) + 1 To prm_RowCnt
                    Call subRowInsertCopied(fncGetRowStart() + 3, fncGetRowStart() + 4)
                Next
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 出力構造体へ摂取量を加算
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <param name="prm_srtKonDay"></param>
    ''' <remarks></remarks>
    Private Sub subCalcSesshuRyo(ByVal prm_dtRow As DataRow, ByVal prm_srtKonDay() As srtKonDay)
        Dim dblIPariSu As Double    '個付人数
        Dim dblValue As Double
        Dim dblWork As Double
        Dim dblZanshoku As Double

        Try
            '個付の場合は、個付人数を使用
            If prm_dtRow.Item("個付フラグ") = True Then
                dblIPariSu = prm_dtRow.Item("個付一人分量g")
            Else
                dblIPariSu = prm_dtRow.Item("一人分量g1")
            End If

            ' For 識別区分 2, only the 構成比率 percentage of the per-person amount counts, rounded to 2
            ' places.
            If prm_dtRow.Item("識別区分") = 2 Then
                dblWork = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblIPariSu * prm_dtRow.Item("構成比率")) / 100, 2)
            Else
                dblWork = dblIPariSu
            End If

            ' The waste rate is rounded to a whole percent before use. Example: 80 g at 構成比率 50
            ' gives 40.00; a 残食率 of 12.4 becomes 12, and the intake is 40 − 4.8 = 35.20.
            dblZanshoku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow.Item("残食率"), 0)

            dblValue = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblWork - ((dblWork * dblZanshoku) / 100), 2)

            Dim i As Integer

            ' The matching day's index in the menu-day list is the column index, keeping group and
            ' grand totals aligned with the printed days.
            For i = 0 To prm_srtKonDay.Length - 1

                '食品の献立日と献立表の献立日付の日付が合致した時にのみ摂取量を加算する
                'ループの中ではあるが、加算する機会は１度のみであることが確定している
                If prm_dtRow.Item("献立日") = prm_srtKonDay(i).strKonDay Then
                    pri_srtWork.dblSesshu(i) = pri_srtWork.dblSesshu(i) + dblValue
                    pri_srtTotal.dblSesshu(i) = pri_srtTotal.dblSesshu(i) + dblValue
                    pri_srtWork.dblTotal = pri_srtWork.dblTotal + dblValue
                    pri_srtTotal.dblTotal = pri_srtTotal.dblTotal + dblValue
                End If
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 帳票ループから作業用構造体を出力用構造体へ移し替え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetStructure()
        Try
            Dim intRow As Integer
            Dim i As Integer

            ' Copies the finished group into the line with the same category and code; the first
            ' match wins. A group with no matching line is left out of the detail lines, although
            ' its amounts are already in pri_srtTotal.
            For intRow = 0 To pri_srtMeisai.Length - 1
                If pri_srtMeisai(intRow).intBunrui = pri_srtWork.intBunrui And pri_srtMeisai(intRow).intKsiCd = pri_srtWork.intKsiCd Then
                    ' Copies the whole array up to pro_intSesshuArray, the upper bound that every
                    ' dblSesshu array is sized with.
                    For i = 0 To pro_intSesshuArray
                        pri_srtMeisai(intRow).dblSesshu(i) = pri_srtWork.dblSesshu(i)
                    Next
                    pri_srtMeisai(intRow).dblTotal = pri_srtWork.dblTotal

                    Exit For
                End If
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 帳票出力用構造体を帳票へ出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetItemData(ByVal prm_Koncnt As Integer)
        Dim intRow As Integer
        Dim i As Integer
        Dim dblHeikin As Double
        Dim dblJusoku As Double
        Dim dblKijun As Double

        Try
            ' Writes one sheet row per line, starting at the row cursor pro_intRowCnt shared with
            ' the base class, and leaves the cursor just past the last line.
            For intRow = 0 To pri_srtMeisai.Length - 1

                ' Only master-table lines get a name written; the three fixed lines get none.
                If pri_srtMeisai(intRow).intBunrui >= 4 Then
                    subDataItemSet(CInt(c_list_col.kbn_nm), pro_intRowCnt, pri_srtMeisai(intRow).strKsiNm)
                End If

                '摂取量
                For i = 0 To prm_Koncnt - 1
                    subDataItemSet(CInt(c_list_col.sesshu_start + i), pro_intRowCnt, pri_srtMeisai(intRow).dblSesshu(i))
                Next

                '計
                subDataItemSet(CInt(c_list_col.kei), pro_intRowCnt, pri_srtMeisai(intRow).dblTotal)

                ' Category 2 prints only day amounts and its total, because its total is folded
                ' into the category 1 average instead.
                If pri_srtMeisai(intRow).intBunrui <> 2 Then

                    '平均値
                    dblHeikin = 0
                    ' Example: a category 1 total of 300 and a category 2 total of 100 over 5 days
                    ' give an average of 80.00.
                    If pri_srtMeisai(intRow).intBunrui = 1 Then
                        dblHeikin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, ((pri_srtMeisai(intRow).dblTotal + pri_srtMeisai(1).dblTotal) / prm_Koncnt), 2)
                    Else
                        dblHeikin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (pri_srtMeisai(intRow).dblTotal / prm_Koncnt), 2)
                    End If
                    subDataItemSet(CInt(c_list_col.heikin), pro_intRowCnt, dblHeikin)

                    '基準
                    dblKijun = 0D
                    dblKijun = pri_srtMeisai(intRow).dblKijun
                    subDataItemSet(CInt(c_list_col.kijun), pro_intRowCnt, dblKijun)

                    '充足率
                    dblJusoku = 0D
                    ' The rate is the average over the standard in percent, rounded to 2 places,
                    ' so 80 against 100 gives 80.00. Lines without a positive standard show a dash
                    ' instead.
                    If dblKijun > 0D Then
                        dblJusoku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblHeikin / dblKijun) * 100, 2)
                        subDataItemSet(CInt(c_list_col.jusoku), pro_intRowCnt, dblJusoku)
                    Else
                        subDataItemSet(CInt(c_list_col.jusoku), pro_intRowCnt, "―　　", False)
                    End If
                End If

                pro_intRowCnt = pro_intRowCnt + 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 帳票フッター（合計部）のセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetFooter(ByVal prm_Koncnt As Integer)
        Dim dblHeikin As Double
        Dim i As Integer
        Dim intFooterRow As Integer

        Try
            intFooterRow = 0

            ' The footer moves down one row per inserted line, so 40 lines put it at 43 + 7 = 50,
            ' while 33 or fewer keep it at 43.
            If pri_srtMeisai.Length > c_list.row_max Then
                intFooterRow = c_list.row_start_footer + (pri_srtMeisai.Length - c_list.row_max)
            Else
                intFooterRow = c_list.row_start_footer
            End If

            '摂取量
            For i = 0 To prm_Koncnt - 1
                subDataItemSet(CInt(c_list_col.sesshu_start + i), intFooterRow, pri_srtTotal.dblSesshu(i))
            Next

            '計
            subDataItemSet(CInt(c_list_col.kei), intFooterRow, pri_srtTotal.dblTotal)

            '平均値
            dblHeikin = 0
            ' The footer prints only grand totals and the overall daily average; it has no
            ' standard or rate.
            dblHeikin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_srtTotal.dblTotal / prm_Koncnt, 2)
            subDataItemSet(CInt(c_list_col.heikin), intFooterRow, dblHeikin)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

End Class
