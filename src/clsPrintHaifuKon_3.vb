''' <summary>
''' Prints one block of rows per menu date, where the block's height follows the number of dishes
''' that day and never falls below a minimum. subOvrDataSet walks rows grouped by date and dish
''' number. For each dish it calls subOvrAddRyoInfo and collects ingredients, and subSetMeisaiShn
''' writes one ingredient row per non-milk dish. When the date changes, it writes that day's
''' nutrients and data, merges cells with subFormatCells and moves pro_intRowCnt down by the block
''' height. pri_blnMilkRyo is shared between these methods so that the milk dish gets no ingredient
''' row. At the end, the unused template rows above the footer are deleted and a closing bottom
''' border is drawn.
''' </summary>
Public Class clsPrintHaifuKon_3
    Inherits clsPrintHaifuKon

    Private Enum c_header_col
        title = 1
        date_YM = 1
        eda = 3
        school = 9
        print_date = 13
    End Enum

    ''' <summary>
    ''' meirow_page_max is the smallest detail area kept, row_span_min is the default minimum block
    ''' height, and row_footer is the template footer row.
    ''' </summary>
    Private Enum c_list
        meirow_page_max = 55
        row_span = 12
        row_span_min = 2
        meisai_row_start = 9
        row_footer = 381
    End Enum

    ''' <summary>
    ''' ryo_milk (column 4) is where the milk mark is printed and merged, and eiyo_end is the last
    ''' list column.
    ''' </summary>
    Private Enum c_list_col
        day = 1
        ryo_start = 2
        ryo_milk = 4
        shn_start = 5
        shn_other = 11
        eiyo_start = 12
        eiyo_end = 13
    End Enum

    Private Const pri_conChoDai_Shu As Integer = 1
    Private Const pri_conChoDai_Milk As Integer = 2

    ''' <summary>
    ''' Set by each subOvrAddRyoInfo call for the dish just started, and read by subOvrDataSet to
    ''' skip that dish's ingredient row and ingredients.
    ''' </summary>
    Private pri_blnMilkRyo As Boolean
    ''' <summary>
    ''' Minimum number of rows in each day block.
    ''' </summary>
    Private pri_intRowSpanMin As Integer

    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        '列indexの初期化
        pro_intCol_title = c_header_col.title
        pro_intCol_date_YM = c_header_col.date_YM
        pro_intCol_eda = c_header_col.eda
        pro_intCol_school = c_header_col.school
        pro_intCol_print_date = c_header_col.print_date

        pro_intCol_day = c_list_col.day
        pro_intCol_ryo_start = c_list_col.ryo_start
        pro_intCol_shn_start = c_list_col.shn_start
        pro_intCol_shn_other = c_list_col.shn_other
        pro_intCol_eiyo_start = c_list_col.eiyo_start

        ' The row_span value is passed to the base class, while block heights in this class come
        ' from pri_intRowSpanMin and the dish count.
        pro_intRowSpan = CInt(c_list.row_span)

        pro_intColEnd = c_list_col.eiyo_end

        '栄養素が３項目以上の場合、明細数を多くする
        pri_intRowSpanMin = CInt(IIf(pro_intEiyoMax > clsPrintHaifuKon_3.c_list.row_span_min, _
                                     pro_intEiyoMax, _
                                     clsPrintHaifuKon_3.c_list.row_span_min))

    End Sub

    ''' <summary>
    ''' Only the alert comment is written here, because nutrient headings are written per day block
    ''' inside subOvrDataSet.
    ''' </summary>
    Protected Overrides Sub subOvrPageFormat()

        Try

            'アラートコメント
            If pro_srtCdtn.blnAlrMark = True Then
                subDataItemSet(1, c_list.row_footer, pro_conAlrComment, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                        System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub
    Protected Overrides Sub subOvrHeadItemSet_List()

        Try
            ' The list header spans columns 5 to 12, from the ingredient start column to the
            ' nutrient start column.
            subSetListHeader(5, 12)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Uses only two buckets: a category 2 dish that passes fncChkMilkRyo while no milk dish is
    ''' taken yet goes to bucket 2, and every other dish goes to bucket 1.
    ''' </summary>
    Protected Overrides Sub subOvrAddRyoInfo(ByVal prm_dtRow As System.Data.DataRow)

        Dim strRyoNm As String
        Dim hasi As Integer

        Try
            strRyoNm = fncGetRyoNm(prm_dtRow)

            ' Reset on every call so that the flag describes only the dish being added.
            pri_blnMilkRyo = False
            Select Case Integer.Parse(CStr(prm_dtRow("調理形態大分類")))
                Case pri_conChoDai_Milk
                    '同群が存在しない場合（ミルク料理）
                    If pro_clsPrintFunc.fncChkMilkRyo(CInt(prm_dtRow("施設番号")), _
                                                      CInt(prm_dtRow("献立枝番")), _
                                                      CStr(prm_dtRow("献立日")), _
                                                      CInt(prm_dtRow("料理番号"))) = False OrElse _
                       pro_blnKonMilkExists = True Then

                        hasi = pri_conChoDai_Shu
                    Else
                        hasi = pri_conChoDai_Milk
                        pro_blnKonMilkExists = True
                        pri_blnMilkRyo = True
                    End If
                Case Else
                    hasi = pri_conChoDai_Shu
            End Select
            pro_ListRyo(hasi).Add(strRyoNm)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes bucket 1 from column 2 and a "○" mark in column 4 (ryo_milk) when a milk dish exists;
    ''' there is no third dish column here.
    ''' </summary>
    Protected Overrides Sub subOvrSetListDataRyo()

        Dim intCol As Integer

        Try

            '帳票に値を設定する（料理列）
            intCol = pro_intCol_ryo_start
            subSetListDataRyoExec(intCol, pro_ListRyo(pri_conChoDai_Shu))
            intCol = pro_intCol_ryo_start + 2
            '体裁上塞ぐ
            If pro_ListRyo(pri_conChoDai_Milk).Count > 0 Then
                subDataItemSet(intCol, pro_intRowCnt, "○", False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Expects rows ordered so that each date's rows, and each dish's rows within a date, are next
    ''' to each other, because a group ends whenever the date or dish number differs from the
    ''' previous row.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        '帳票に値を設定する
        Dim strKonDate As String
        Dim intRyoMei As Integer
        Dim intPrevRyonm As Integer
        Dim intRyoCnt2 As Integer
        Dim intRyoCnt2ary As Integer()
        Dim intRyoCnt As Integer
        Dim dr As DataRow
        Dim intRyoNum As Integer
        Dim strPrevRyo As String

        Try

            strPrevRyo = ""
            intPrevRyonm = -1
            intRyoCnt2 = 0
            intRyoMei = 0
            intRyoCnt2ary = Nothing

            subClearBuf(False)
            For intCnt As Integer = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(intCnt)
                strKonDate = dr("献立日").ToString()
                intRyoNum = Integer.Parse(CStr(dr("料理番号")))
                ' The plain Or evaluates both sides, and either a new date or a new dish number
                ' starts a new dish group.
                If strKonDate <> strPrevRyo Or intRyoNum <> intPrevRyonm Then
                    ' Flushes the previous dish before subOvrAddRyoInfo runs for the new one, so
                    ' pri_blnMilkRyo still describes the previous dish at this point. Each
                    ' non-milk dish takes row offset intRyoMei within the day block.
                    If intCnt > 0 Then
                        If pri_blnMilkRyo = False Then
                            subSetMeisaiShn(strPrevRyo, intRyoMei)
                            intRyoMei += 1
                        End If
                        ' Between dishes the buffer is cleared with True, and between days (below
                        ' and at the start) with False.
                        subClearBuf(True)
                    End If

                    ' Closes the finished day: it records the number of ingredient rows, writes
                    ' nutrients and data at pro_intRowCnt, merges the block and advances. For
                    ' example, 3 dishes with a minimum of 2 advance 3 rows, and 1 dish advances 2.
                    If strPrevRyo <> "" And strKonDate <> strPrevRyo Then
                        ' The array grows by one slot per finished day, and intRyoCnt2 is the
                        ' index of that slot.
                        ReDim Preserve intRyoCnt2ary(intRyoCnt2)
                        intRyoCnt2ary(intRyoCnt2) = intRyoMei
                        intRyoMei = 0

                        '栄養素
                        subPageFormatEiyo(pro_intCol_eiyo_start, 1, pro_intRowCnt)
                        subSetMeisaiData(strPrevRyo, False, True)
                        'セル結合
                        subFormatCells(intRyoCnt2ary(intRyoCnt2))
                        pro_intRowCnt = CInt(pro_intRowCnt + IIf(intRyoCnt2ary(intRyoCnt2) < pri_intRowSpanMin, _
                                                                 pri_intRowSpanMin, _
                                                                 intRyoCnt2ary(intRyoCnt2)))
                        intRyoCnt2 += 1
                        subClearBuf(False)

                    End If
                    ' Runs after the day is closed, so the new date's first dish does not appear
                    ' in the finished day's output.
                    subOvrAddRyoInfo(dr)
                End If

                '食材に関しては集約しない
                If pri_blnMilkRyo = False Then
                    subAddShnInfo(dr)
                End If

                strPrevRyo = strKonDate
                intPrevRyonm = intRyoNum

                ' When the progress bar returns False, the method stops without writing the last
                ' day or trimming rows.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            '２食目以降の帳票出力
            If strPrevRyo <> "" Then
                If pri_blnMilkRyo = False Then
                    subSetMeisaiShn(strPrevRyo, intRyoMei)
                    intRyoMei += 1
                End If

                ReDim Preserve intRyoCnt2ary(intRyoCnt2)
                intRyoCnt2ary(intRyoCnt2) = intRyoMei
                '栄養素
                subPageFormatEiyo(pro_intCol_eiyo_start, 1, pro_intRowCnt)
                subSetMeisaiData(strPrevRyo, False, True)
                'セル結合
                subFormatCells(intRyoCnt2ary(intRyoCnt2))
                pro_intRowCnt = CInt(pro_intRowCnt + IIf(intRyoCnt2ary(intRyoCnt2) < pri_intRowSpanMin, _
                                                         pri_intRowSpanMin, _
                                                         intRyoCnt2ary(intRyoCnt2)))
                intRyoCnt2 += 1
            End If

            '空の行を印字（行属性0:データ行、1:列終端）し線の引き直し
            If pro_intRowCnt < c_list.meirow_page_max Then
                intRyoCnt = c_list.meirow_page_max + 1
            Else
                intRyoCnt = pro_intRowCnt
            End If


            ' Rows from the start up to the one above the footer are deleted, e.g. 56 to 380, so the
            ' footer row is kept and moves up. The second argument is the last row, not a count.
            subRowDelete(intRyoCnt, c_list.row_footer - 1)
            ' Draws the closing bottom border on the last kept detail row, from the day column to
            ' the last nutrient column, after the deletion has moved the rows.
            subSetLineBottom(c_list_col.day, c_list_col.eiyo_end, intRyoCnt - 1, CType(33554432, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, AdvanceSoftware.VBReport7.xlColor), False)


            Exit Sub
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the ingredient lists of one dish on row pro_intRowCnt + prm_intRyoCnt. Three ordered
    ''' groups take two columns each, starting at the ingredient column, and the optional "other"
    ''' list goes in column 11.
    ''' </summary>
    Protected Sub subSetMeisaiShn(ByVal prm_strKonDate As String, ByVal prm_intRyoCnt As Integer)

        Dim strOutputShn As String
        Dim intOutputCol As Integer
        Dim idxKyu As Integer
        Dim intOrderNum As Integer
        Dim intOrderNum2 As Integer

        Try

            '定食７分類の印字
            intOutputCol = pro_intCol_shn_start

            For idxKyu = 0 To 2

                ' srtOrder gives the pro_ListShn index to print for each of the three positions.
                intOrderNum = Integer.Parse(CStr(CInt(pro_srtCdtn.srtOrder(idxKyu))))
                strOutputShn = fncGetOutputString(pro_ListShn(intOrderNum), ","c)

                subDataItemSet(intOutputCol, pro_intRowCnt + prm_intRyoCnt, strOutputShn, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                intOutputCol += 1

                ' In the bun_6 mode, the second column of each pair gets the next list after the
                ' ordered one; otherwise that column is left unwritten.
                If pro_srtCdtn.srtShnBun = clsPrintHaifuKon.c_shnbun.bun_6 Then

                    intOrderNum2 = intOrderNum + 1
                    strOutputShn = fncGetOutputString(pro_ListShn(intOrderNum2), ","c)

                    subDataItemSet(intOutputCol, pro_intRowCnt + prm_intRyoCnt, strOutputShn, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                End If
                ' Always advances, so each group keeps its pair of columns; starting at 5, the
                ' groups use 5-6, 7-8 and 9-10.
                intOutputCol += 1

            Next

            'その他の印字
            If pro_srtCdtn.blnOther = True Then
                strOutputShn = fncGetOutputString(pro_ListShnOther, ","c)
                intOutputCol = pro_intCol_shn_other
                subDataItemSet(intOutputCol, pro_intRowCnt + prm_intRyoCnt, strOutputShn, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Must run after the day's dish and data cells are written, and before pro_intRowCnt advances,
    ''' because it merges from pro_intRowCnt downward.
    ''' </summary>
    Private Sub subFormatCells(ByVal prm_intRyoCnt As Integer)

        '献立名セット・料理名セットの後に呼び出す
        Dim intRyoCnt As Integer

        Try


            '料理数と・食材数を比較し、食材数の方が多い場合、空の行数を増やす
            intRyoCnt = pri_intRowSpanMin

            ' The offset of the block's last row is the larger of the dish count and the minimum,
            ' minus 1; for example, 3 and 2 give 2, so rows r to r+2 are merged. This matches the
            ' advance in subOvrDataSet.
            intRyoCnt = CInt(IIf(prm_intRyoCnt < intRyoCnt, _
                                 intRyoCnt, _
                                 prm_intRyoCnt) - 1)

            ' The day column and the milk mark column are each merged into one cell that covers
            ' the whole block.
            subMergeCells(c_list_col.day, pro_intRowCnt, c_list_col.day, pro_intRowCnt + intRyoCnt)
            subMergeCells(c_list_col.ryo_milk, pro_intRowCnt, c_list_col.ryo_milk, pro_intRowCnt + intRyoCnt)
            ' Draws a bottom border under the block's last row, across columns 1 to 13.
            subSetLineBottom(c_list_col.day, c_list_col.eiyo_end, pro_intRowCnt + intRyoCnt, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

End Class
