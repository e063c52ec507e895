' Prints the food order list in one concrete layout: detail columns, blocks of 30 detail lines,
' and a header with the group name, delivery date and print date. fncOvrInitBefore copies the
' layout enums into the base-class fields and then runs the base setup. subOvrDataSet walks the
' query rows and buffers one srtPrintInfo per row in pri_ListPrintInfo, blanking key values that
' repeat the line above. When 納品日 changes, it flushes the buffer through subOutputData and
' subOutputListData, draws the page lines and starts a new page. The last date is flushed after
' the loop without a new page.
Imports AdvanceSoftware.VBReport7

''' <summary>
''' 発注一覧表
''' </summary>
''' <remarks>
''' </remarks>
Public Class clsHPrintShnKenshuu_1
    Inherits clsHPrintShnKenshuu

    '帳票内列定数
    Private Enum c_header_col
        ''' <summary>
        ''' Sheet column numbers for the header items; ouin_offx is the offset passed with the seal
        ''' column.
        ''' </summary>
        title = 6
        hacchuu_gnm = 1
        nouhin_date = 3
        print_date = 23
        ouin = 19
        ouin_offx = 7
    End Enum
    '帳票内行定数
    Private Enum c_list
        ''' <summary>
        ''' The header starts on row 1 and details on row 6. row_item_max of 30 matches the literal
        ''' 30 used as the block size in subOvrDataSet and subOutputListData.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 36
        col_max = 22
        row_item_max = 30
    End Enum

    '帳票内列定数
    Private Enum c_list_col
        ''' <summary>
        ''' Detail column numbers; column 6 is not assigned, so shokuhin_nm at 5 is followed by
        ''' mae_thori at 7.
        ''' </summary>
        nouhin_time = 1
        shiyou_date = 2
        shiyou_time = 3
        gyousha_nm = 4
        shokuhin_nm = 5
        mae_thori = 7
        kikaku = 8
        sanchi = 9
        naiyou = 10
        suuryou = 11
        suuryou_tani = 12

    End Enum

    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 前処理（データ取得の前に実行する処理）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' These assignments must come before MyBase.fncOvrInitBefore, which passes
            ' pro_row_start_item to subSetRowStart.
            Me.pro_row_start_header = c_list.row_start_header
            Me.pro_row_start_item = c_list.row_start_item
            Me.pro_row_max = c_list.row_max
            Me.pro_col_max = c_list.col_max
            Me.pro_row_item_max = c_list.row_item_max

            Me.pro_h_col_title = c_header_col.title
            Me.pro_h_col_hacchuu_gnm = c_header_col.hacchuu_gnm
            Me.pro_h_col_nouhinDate = c_header_col.nouhin_date
            Me.pro_h_col_print_date = c_header_col.print_date
            Me.pro_h_col_ouin = c_header_col.ouin
            Me.pro_intCol_ouin_offx = c_header_col.ouin_offx

            Me.pro_d_col_nouhin_time = c_list_col.nouhin_time
            Me.pro_d_col_shiyou_date = c_list_col.shiyou_date
            Me.pro_d_col_shiyou_time = c_list_col.shiyou_time
            Me.pro_d_col_gyousha = c_list_col.gyousha_nm
            Me.pro_d_col_shokuhin_nm = c_list_col.shokuhin_nm
            Me.pro_d_col_mae_thori = c_list_col.mae_thori
            Me.pro_d_col_kikaku = c_list_col.kikaku
            Me.pro_d_col_sanchi = c_list_col.sanchi
            Me.pro_d_col_naiyou = c_list_col.naiyou
            Me.pro_d_col_suuryou = c_list_col.suuryou
            Me.pro_d_col_suuryou_tani = c_list_col.suuryou_tani

            ' The base result is ignored, because failures arrive as exceptions instead.
            MyBase.fncOvrInitBefore()

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Try
            '業者単位合計の初期化
            Dim strKeyNouhinDatePre As String = ""
            Dim intKeyJikokuPre As Integer = -1

            Dim strKeyKondateDatePre As String = ""
            Dim intKeyTimeKubunPre As Integer = -1

            Dim strKeyGyoushaNmPre As String = ""
            Dim prm_srtData As clsHPrintShnKenshuu.srtPrintInfo
            ' Number of entries buffered for the current delivery date; it is passed to the page
            ' and output steps.
            Dim lngMeisaiCnt As Long = 0

            For rowCnt As Integer = 0 To prm_dt.Rows.Count - 1
                Dim row As DataRow = prm_dt.Rows(rowCnt)

                ' An empty 納品日 becomes eight blanks. This still differs from the initial empty Pre
                ' value, so the first row counts as a change, and fncConvDateFormat later turns it
                ' into an empty header date.
                Dim strKeyNouhinDate As String = IIf(row("納品日").ToString = "", "        ", row("納品日").ToString)
                ' Integer.Parse throws on a value that is not numeric text, and the handler below
                ' wraps that error.
                Dim intKeyJikoku As Integer = Integer.Parse(row("納品時刻"))
                Dim strKeyKondateDate As String = row("献立日").ToString
                Dim intKeyTimeKubun As Integer = Integer.Parse(row("時間区分"))
                Dim strKeyGyoushaNm As String = row("業者略称").ToString
                ' Rows with 発注区分 2 jump to Cont. They add nothing to the buffer and leave the Pre
                ' keys unchanged, but they still advance the progress bar.
                Dim intHacchuuKbn As Integer = Integer.Parse(row("発注区分"))

                '=====仮                                2011/08/04 
                If intHacchuuKbn = 2 Then GoTo Cont

                '納品日変わり
                If strKeyNouhinDate <> strKeyNouhinDatePre Then
                    ' Pre is empty only before the first kept row, so nothing is flushed before
                    ' there is data.
                    If strKeyNouhinDatePre <> "" Then
                        '日付用処理
                        subPageFormat(lngMeisaiCnt)
                        subOutputData(lngMeisaiCnt, strKeyNouhinDatePre)
                        ' Example: 30 entries give 30 Mod 30 = 0, so 29 is passed; 31 entries give
                        ' 1, so 31 is passed.
                        If lngMeisaiCnt Mod 30 <> 1 Then
                            'ﾍｯﾀﾞｰ無しの場合は、lngMeisaiCnt -1 を行数として渡す
                            subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt - 1, 0, False)
                        Else
                            'ﾍｯﾀﾞｰ有りの場合は、lngMeisaiCnt を行数として渡す
                            subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt, 0, False)
                        End If

                        '改頁（但し最終の時改頁は無し）
                        subNewPage("Sheet1")
                        ' Clearing every Pre key makes the first row of the new date print all of
                        ' its key values.
                        strKeyNouhinDatePre = ""
                        intKeyJikokuPre = -1
                        strKeyKondateDatePre = ""
                        intKeyTimeKubunPre = -1
                        strKeyGyoushaNmPre = ""

                        lngMeisaiCnt = 0
                        ' The buffer is cleared only after subOutputListData has printed it.
                        pri_ListPrintInfo.Clear()
                    End If
                End If


                ' Only the first entry of each date carries the date text; the later ones get an
                ' empty string.
                If strKeyNouhinDate <> strKeyNouhinDatePre Then
                    '納品日が、前納品日と異なっている場合
                    prm_srtData = fncCreatePrintInfo(strKeyNouhinDate)
                Else
                    prm_srtData = fncCreatePrintInfo("")
                End If

                ' A new delivery time also fills the lower keys: use date, time slot and supplier.
                If intKeyJikoku <> intKeyJikokuPre Then
                    '時刻が、前時刻と異なっている場合
                    prm_srtData.intJikoku = intKeyJikoku
                    prm_srtData.strKondateDate = strKeyKondateDate
                    prm_srtData.intTimeKubun = intKeyTimeKubun
                    prm_srtData.strGyoushaNm = strKeyGyoushaNm
                End If

                ' A new use date fills the same four keys that a new time does.
                If strKeyKondateDate <> strKeyKondateDatePre Then
                    '献立日が、前献立日と異なっている場合
                    prm_srtData.intJikoku = intKeyJikoku
                    prm_srtData.strKondateDate = strKeyKondateDate
                    prm_srtData.intTimeKubun = intKeyTimeKubun
                    prm_srtData.strGyoushaNm = strKeyGyoushaNm
                End If

                ' A new time slot fills itself and the supplier.
                If intKeyTimeKubun <> intKeyTimeKubunPre Then
                    '時間区分が、前時間区分と異なっている場合
                    prm_srtData.intTimeKubun = intKeyTimeKubun
                    prm_srtData.strGyoushaNm = strKeyGyoushaNm
                End If
                ' Example: three rows share a time and use date; the second has slot 1 and a new
                ' supplier, and the third has slot 2 with that same supplier. The second row then
                ' carries only the supplier, and the third carries slot 2 and the supplier.
                If strKeyGyoushaNm <> strKeyGyoushaNmPre Then
                    prm_srtData.strGyoushaNm = strKeyGyoushaNm
                End If

                prm_srtData.strShokuhinNM = row("食品名").ToString
                prm_srtData.strMaeThori = row("前調理記号").ToString
                prm_srtData.strKikaku = row("規格").ToString
                prm_srtData.strSanchi = row("産地略称").ToString
                ' The content amount is kept only when the unit code is above 1; otherwise it
                ' stays 0 and is not printed.
                If Integer.Parse(row("発注量単位")) > 1 Then
                    prm_srtData.dblNaiyouRyou = Double.Parse(row("内容量"))
                End If
                prm_srtData.dblSuuryou = Double.Parse(row("発注量合計"))
                prm_srtData.strSuuryouTani = row("発注量単位名")

                ' The structure goes into the ArrayList as a boxed copy.
                pri_ListPrintInfo.Add(prm_srtData)
                lngMeisaiCnt += 1

                ' The Pre keys are updated only for rows that were kept.
                strKeyNouhinDatePre = strKeyNouhinDate
                intKeyJikokuPre = intKeyJikoku
                strKeyKondateDatePre = strKeyKondateDate
                intKeyTimeKubunPre = intKeyTimeKubun
                strKeyGyoushaNmPre = strKeyGyoushaNm

Cont:
                ' A False result leaves the method at once, and the rows already buffered are not
                ' printed.
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

            ' The last delivery date is flushed as inside the loop, but without subNewPage. With
            ' no kept rows the count is 0: subPageFormat does nothing, the header date is empty,
            ' and 0 Mod 30 is not 1, so -1 is passed as the row count.
            subPageFormat(lngMeisaiCnt)
            subOutputData(lngMeisaiCnt, strKeyNouhinDatePre)
            If lngMeisaiCnt Mod 30 <> 1 Then
                'ﾍｯﾀﾞｰ無しの場合は、lngMeisaiCnt -1 を行数として渡す
                subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt - 1, 0, False)
            Else
                'ﾍｯﾀﾞｰ有りの場合は、lngMeisaiCnt を行数として渡す
                subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt, 0, False)
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データ出力（印字Column以外の処理)
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <param name="prm_strNouhinDate"></param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, ByVal prm_strNouhinDate As String)
        Try
            '日付表記は"年月日(曜)"の漢字表記を想定しているが汎用性をもたせ第3引数に書式指定子
            '2011/08/02
            subDataItemSet(pro_h_col_nouhinDate, pro_row_start_header + 2, _
                            fncConvDateFormat(pro_DateFormat.NouhinDate_Week, prm_strNouhinDate), _
                            False, , xlColor.xlColorRgnWhite)

            ' The count is passed on, but subOutputListData walks pri_ListPrintInfo itself.
            subOutputListData(prm_lngMeisaiCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ出力(印字Columnの処理)
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">現在の印刷レコード数</param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long)
        Try
            ' Writes one sheet row per buffered entry, starting at pro_row_start_item. The _Old
            ' variables keep the last printed key values for the block-start repeat below.
            Dim intRowCnt As Integer = pro_row_start_item
            Dim intKeyJikoku_Old As Integer = -1
            Dim strKeyKondateDate_Old As String = ""
            Dim intKeyTimeKubun_Old As Integer = -1
            Dim strKeyGyoushaNm_Old As String = ""

            For Each row_ As clsHPrintShnKenshuu.srtPrintInfo In pri_ListPrintInfo
                ' Zero or empty key fields, which subOvrDataSet leaves for values repeating the
                ' line above, are skipped so the cell stays blank.
                If row_.intJikoku > 0 Then
                    subDataItemSet(pro_d_col_nouhin_time, intRowCnt, row_.intJikoku, xlColor.xlColorRgnWhite)
                    intKeyJikoku_Old = row_.intJikoku
                End If
                If row_.strKondateDate <> "" Then
                    subDataItemSet(pro_d_col_shiyou_date, intRowCnt, _
                            fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, row_.strKondateDate), _
                            False, , xlColor.xlColorRgnWhite)
                End If
                If row_.strKondateDate <> "" Then
                    strKeyKondateDate_Old = row_.strKondateDate
                End If
                If row_.intTimeKubun > 0 Then
                    ' fncGetTimeKbnNm returns an empty string for a code that is missing from the
                    ' table.
                    subDataItemSet(pro_d_col_shiyou_time, intRowCnt, fncGetTimeKbnNm(row_.intTimeKubun.ToString), False, , xlColor.xlColorRgnWhite)
                End If
                If row_.intTimeKubun > 0 Then
                    intKeyTimeKubun_Old = row_.intTimeKubun
                End If
                ' The supplier cell is written even when the value is empty.
                subDataItemSet(pro_d_col_gyousha, intRowCnt, row_.strGyoushaNm, False, , xlColor.xlColorRgnWhite)
                If row_.strGyoushaNm <> "" Then
                    strKeyGyoushaNm_Old = row_.strGyoushaNm
                End If

                ' True at offsets 0, 30, 60 and so on from the first detail row. The first line of
                ' each 30-line block reprints the last time, use date, time slot and supplier, so
                ' a block that starts inside a group still shows its keys. Example: the 31st entry
                ' sits at offset 30, and if its time is 0 the last printed time is written there.
                If (intRowCnt - pro_row_start_item) Mod 30 = 0 Then  '31行の処理
                    If row_.intJikoku = 0 AndAlso intKeyJikoku_Old > 0 Then
                        subDataItemSet(pro_d_col_nouhin_time, intRowCnt, intKeyJikoku_Old, xlColor.xlColorRgnWhite)
                    End If

                    ' If no use date has been seen yet, strKeyKondateDate_Old is empty and
                    ' fncConvDateFormat returns an empty string.
                    If row_.strKondateDate = "" Then
                        subDataItemSet(pro_d_col_shiyou_date, intRowCnt, _
                                fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, strKeyKondateDate_Old), _
                                False, , xlColor.xlColorRgnWhite)
                    End If
                    If intKeyTimeKubun_Old > 0 Then
                        subDataItemSet(pro_d_col_shiyou_time, intRowCnt, fncGetTimeKbnNm(intKeyTimeKubun_Old.ToString), False, , xlColor.xlColorRgnWhite)
                    End If
                    subDataItemSet(pro_d_col_gyousha, intRowCnt, strKeyGyoushaNm_Old, False, , xlColor.xlColorRgnWhite)

                End If

                subDataItemSet(pro_d_col_shokuhin_nm, intRowCnt, row_.strShokuhinNM, False, , xlColor.xlColorRgnWhite)
                subDataItemSet(pro_d_col_mae_thori, intRowCnt, row_.strMaeThori, False, , xlColor.xlColorRgnWhite)
                subDataItemSet(pro_d_col_kikaku, intRowCnt, row_.strKikaku, False, , xlColor.xlColorRgnWhite)
                subDataItemSet(pro_d_col_sanchi, intRowCnt, row_.strSanchi, False, , xlColor.xlColorRgnWhite)
                ' The content amount is printed only when it is above 0.
                If row_.dblNaiyouRyou > 0 Then subDataItemSet(pro_d_col_naiyou, intRowCnt, row_.dblNaiyouRyou, xlColor.xlColorRgnWhite)
                subDataItemSet(pro_d_col_suuryou, intRowCnt, row_.dblSuuryou, xlColor.xlColorRgnWhite)
                subDataItemSet(pro_d_col_suuryou_tani, intRowCnt, row_.strSuuryouTani, False, , xlColor.xlColorRgnWhite)

                intRowCnt += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


End Class
