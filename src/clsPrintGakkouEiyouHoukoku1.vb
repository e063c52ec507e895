' Builds a per-day spreadsheet report of food and nutrient figures from the records in T_献立実績食品
' for one school, one 枝番 and one date range. The caller sets the conditions through
' subSetCondition, and the base class then drives the overrides. fncOvrInitBefore loads the
' nutrient definitions into pro_srtEiyoInfo, and fncOvrGetDataTable supplies the rows.
' subOvrHeadItemSet fills the header, and subOvrDataSet walks the rows, starting a new sheet page
' whenever 献立日 changes. For each day, dish and food rows are written through subSetRyoINfo and
' subSetShnINfo, which add into pri_srtTotal, and subSetFooter then writes those totals below the
' detail rows.
Option Explicit On
Imports AdvanceSoftware.VBReport7
Imports System.Data
Imports System.Data.SqlServerCe

Public Class clsPrintGakkouEiyouHoukoku1
    Inherits clsBasePrint

    ''' <summary>
    ''' Sheet row layout: detail rows start at row 10 and the totals row at 50, so the template
    ''' holds 40 detail rows (row_max) before extra rows have to be inserted.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 10
        row_start_footer = 50
        row_max = 40
    End Enum

    ''' <summary>
    ''' Sheet column numbers for each item. Several values repeat because header and detail items
    ''' sit on different rows. The nutrient columns start at 16 and step by 1, so nutrient i is
    ''' written to column 16 + i.
    ''' </summary>
    Private Enum c_list_col
        title = 7
        todofuken = 26
        konday = 7
        school = 20
        day = 2
        konkbn = 6
        eda = 7
        jinin = 14
        ryo_nm = 1
        keitai = 3
        kakou = 4
        shn_no = 5
        shn_nm = 6
        sanchi = 9
        shiyou_ryo = 10
        haiki = 11
        kounyu_ryo = 12
        kounyu_kin = 13
        zanshoku = 14
        sesshu_ryo = 15
        eiyo_start = 16
        eiyo_interval = 1
    End Enum

    ''' <summary>
    ''' Print conditions set by subSetCondition and read by the query, the header and the head-count
    ''' lookup.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
    End Structure

    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Nutrient numbers to print, in column order. Each entry's position in this array decides its
    ''' slot in pro_srtEiyoInfo, in the totals and in the sheet columns.
    ''' </summary>
    Private pri_intEiyoNoList() As Integer = {1, 3, 7, 13, 15, 16, 18, 19, 31, 38, 39, 46, 53}
    ''' <summary>
    ''' Instance initializers run in textual order, so this sees the filled array and evaluates to
    ''' 13.
    ''' </summary>
    Protected pro_intEiyoCnt As Integer = pri_intEiyoNoList.Length()
    ''' <summary>
    ''' Same numbers as pri_intEiyoNoList, held in an ArrayList so IndexOf can map a nutrient number
    ''' to its slot.
    ''' </summary>
    Private pri_EiyoNoList As New ArrayList()

    ''' <summary>
    ''' Running totals for the current day. subOvrDataSet resets them at each new 献立日, and
    ''' subSetFooter prints them.
    ''' </summary>
    Private Structure srtTotal
        Dim dblSiyouRyou As Double
        Dim dblKounyuRyou As Double
        Dim dblKounyuKin As Double
        Dim dblSesshuRyou As Double
        Dim dblEiyoka() As Double
    End Structure

    Private pri_srtTotal As srtTotal

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Stores the school, 枝番 and date range. It has to be called before printing starts, because
    ''' every later query and header cell reads pri_srtCdtn.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String)
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
    End Sub

    ''' <summary>
    ''' Runs before data output. It sets detail output to start at row 10 and loads the nutrient
    ''' definitions that subPageFormat and subSetShnINfo read from pro_srtEiyoInfo.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Call subSetRowStart(c_list.row_start_item)

            Call subGetEiyoInfo()
            Return True

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try
            Dim strWhere As String = ""
            ' The shared WHERE clause for school, 枝番 and date range is built first. The extra
            ' condition is then appended to it, which is why it starts with AND.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品", pri_srtCdtn.srtSchool.intNo, _
                                                       pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' Restricts the rows to those whose 個付番号 is 0.
            strWhere = strWhere & "AND (T_献立実績食品.個付番号 = 0)" & System.Environment.NewLine
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print16, , strWhere)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intColset As Integer = 0
            Dim intRowNo As Integer = 0

            intRowNo = 1
            Call subHeadItemSetTitle(c_list_col.title, intRowNo)

            intRowNo += 1
            Dim strTodofuken() As String = pro_clsCom.fncGetTodofukenList()
            Call subHeadItemSetItem(c_list_col.todofuken, intRowNo, strTodofuken(pro_sys_inf.todofuken), False)

            intRowNo += 1
            Dim strDtJP As String = fncGetYmdJp(pri_srtCdtn.srtDate)
            Call subHeadItemSetItem(c_list_col.konday, intRowNo, strDtJP)
            Call subHeadItemSetItem(c_list_col.school, intRowNo, pri_srtCdtn.srtSchool.strNm)

            intRowNo += 1
            Call subHeadItemSetItem(c_list_col.eda, intRowNo, pri_srtCdtn.srtEda.strNm)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Expects rows grouped by 献立日 and then by 料理番号, because both breaks are found only by
    ''' comparing each row with the previous one. At each new date it closes the previous day with a
    ''' footer and a new page, sizes the page, and clears the totals. Each row then writes the dish
    ''' info if the dish changed, followed by the food info, and moves the row counter on by one.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            Dim strDatePre As String = ""
            Dim strDate As String = ""
            Dim iRyoNo As Integer = 0
            Dim iRyoNoPre As Integer = 0
            Dim lngRowTotal As Long = 0
            Dim intTokuDataSet As Integer = 0
            Dim lngJinin As Long = 0

            For i As Integer = 0 To prm_dt.Rows.Count - 1

                Dim row As DataRow = prm_dt.Rows(i)

                strDate = row.Item("献立日").ToString
                ' 料理番号 is parsed as an integer, so a null or non-numeric value throws and is
                ' wrapped by the Catch below.
                iRyoNo = System.Int32.Parse(row.Item("料理番号"))

                If strDate <> strDatePre Then
                    ' strDatePre is empty only before the first row, so the first day gets no
                    ' footer or page break here.
                    If strDatePre <> "" Then
                        Call subSetFooter(lngRowTotal, strDatePre, lngJinin)
                        Call subNewPage("Sheet1")
                    End If

                    ' Counts the day's detail lines so that subPageFormat can insert rows in
                    ' advance and subSetFooter can place the totals below them.
                    lngRowTotal = pro_clsPrintFunc.fncGetKonMeisaiCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, strDate, True, clsEnum.e_kon_kind.jisseki, False)
                    Call subPageFormat(lngRowTotal)

                    ' Resetting iRyoNoPre makes the first dish of the new day always print its
                    ' name, even if it has the same 料理番号 as the last dish of the previous day.
                    iRyoNoPre = 0
                    pri_srtTotal.dblSiyouRyou = 0
                    pri_srtTotal.dblKounyuRyou = 0
                    pri_srtTotal.dblKounyuKin = 0
                    pri_srtTotal.dblSesshuRyou = 0
                    ' ReDim makes a fresh zeroed array with indexes 0 to pro_intEiyoCnt, which
                    ' covers every slot subSetShnINfo adds into.
                    ReDim pri_srtTotal.dblEiyoka(pro_intEiyoCnt)

                    ' Sequence number of the day within this print: 1 for the first date, 2 for
                    ' the second, and so on. It is written to the day cell.
                    intTokuDataSet += 1
                End If

                ' True only while the counter sits at the detail start row, so the day number,
                ' 献立区分 text and head count are written once per page into row 4.
                If pro_intRowCnt = fncGetRowStart() Then
                    Call subDataItemSet(c_list_col.day, 4, intTokuDataSet)
                    Dim strTokuTitle() As String = pro_clsCom.fncGetKonKbnList()
                    Call subDataItemSet(c_list_col.konkbn, 4, strTokuTitle(Integer.Parse(row.Item("献立区分"))))

                    ' lngJinin is kept after this block and passed to every food row and to the
                    ' footer. A count of 0 makes those rows print zero quantities and zero
                    ' nutrients.
                    lngJinin = fncGetJinin(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, strDate)
                    Call subDataItemSet(c_list_col.jinin, 4, lngJinin)
                End If

                If iRyoNoPre <> iRyoNo Then
                    Call subSetRyoINfo(row)
                End If

                Call subSetShnINfo(row, lngJinin)

                strDatePre = strDate
                iRyoNoPre = iRyoNo
                pro_intRowCnt += 1
                ' If the progress step reports false, the method returns at once and no footer is
                ' written for the day in progress.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If

            Next

            ' Closes the last day. With an empty table, strDate is still empty and lngRowTotal is
            ' 0, so zero totals are written at row 50.
            Call subSetFooter(lngRowTotal, strDate, lngJinin)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Gives every nutrient column, from the start row down to row 51, the decimal places of its
    ''' definition. It then inserts one copied row for each detail line beyond 40. For example, 45
    ''' lines inserts 5 rows, which pushes the totals from row 50 to 55 to match subSetFooter.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        Try
            For i As Integer = 0 To pro_intEiyoCnt - 1
                ' pro_srtEiyoInfo must already be filled by subGetEiyoInfo, or deci_keta cannot be
                ' read.
                subCellFormat(c_list_col.eiyo_start + i, c_list.row_start_item, c_list_col.eiyo_start + i, 51, pro_srtEiyoInfo(i).deci_keta)
            Next

            If prm_RowCnt > c_list.row_max Then
                For i As Long = c_list.row_max + 1 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the M_栄養価 rows for the numbers in pri_intEiyoNoList into pro_srtEiyoInfo, in list
    ''' order. If none are found, it shows a message and throws PrintException to stop the print.
    ''' </summary>
    Private Sub subGetEiyoInfo()

        Dim srt As clsShard.srtEiyoka
        Try

            Erase pro_srtEiyoInfo
            ReDim pro_srtEiyoInfo(pro_intEiyoCnt - 1)

            pri_EiyoNoList.Clear()

            Dim strWhere As String = ""
            Dim i As Integer = 0
            ' Builds the comma-separated IN list, for example "1,3,7,...,53", and refills
            ' pri_EiyoNoList with the same numbers in the same order.
            For Each no As Integer In pri_intEiyoNoList
                If i <> 0 Then
                    strWhere &= ","
                End If
                strWhere &= no
                pri_EiyoNoList.Add(no)
                i += 1
            Next

            Dim strSelect As String = ""
            strSelect = "M_栄養価.栄養価番号 IN ({0}) " & System.Environment.NewLine
            strSelect = String.Format(strSelect, strWhere)

            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, , strSelect)

                If dt.Rows.Count() = 0 Then
                    Call fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, _
                                        "栄養価", False)
                    Throw New PrintException
                End If

                Dim rowCnt As Integer = dt.Rows.Count()
                For row As Integer = 0 To rowCnt - 1
                    srt = New clsShard.srtEiyoka
                    srt.no = CInt(dt.Rows(row).Item("栄養価番号"))
                    ' Spaces are removed from the 名称 value before it is stored.
                    srt.name = dt.Rows(row).Item("名称").ToString.Replace(" ", "")
                    srt.tani = dt.Rows(row).Item("表示単位").ToString
                    srt.deci_keta = CInt(dt.Rows(row).Item("小数桁"))
                    srt.netu_no = CInt(dt.Rows(row).Item("熱損耗番号"))
                    srt.netu_ritu = CDec(dt.Rows(row).Item("熱損耗率"))
                    ' Puts each record in the slot of its number in the configured list, so the
                    ' array order does not depend on the order the query returns rows in. Any
                    ' number missing from the table leaves its slot at the default value.
                    Dim idx As Integer = pri_EiyoNoList.IndexOf(srt.no)
                    pro_srtEiyoInfo(idx) = srt
                Next
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dish name and the two 調理形態 class names joined by "／" on the current row. It is
    ''' called only on the first row of each dish, so the names share a line with that dish's first
    ''' food.
    ''' </summary>
    Private Sub subSetRyoINfo(ByVal prm_dtRow As System.Data.DataRow)
        Try
            Call subDataItemSet(c_list_col.ryo_nm, pro_intRowCnt, prm_dtRow.Item("料理名").ToString)
            Dim strKeitai As String = prm_dtRow.Item("調理形態大分類名").ToString & "／" & prm_dtRow.Item("調理形態小分類名").ToString
            Call subDataItemSet(c_list_col.keitai, pro_intRowCnt, strKeitai)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one food row and adds it into the day totals. 構成明細番号 decides the layout: 0 gives a
    ''' plain food row, 1 gives the parent food row followed by its first component on the next row,
    ''' and values above 1 give one more component row. Quantities, cost and nutrients are added to
    ''' pri_srtTotal only in the parent or plain branch. Component rows only print their own
    ''' figures.
    ''' </summary>
    Private Sub subSetShnINfo(ByVal prm_dtRow As System.Data.DataRow, ByVal prm_Jinin As Long)
        Try
            Dim strShoKeibango As String = ""
            Dim dblHaiki As Double = 0
            Dim dblZanRitsu As Double = 0
            Dim dblSiyouRyo As Double = 0
            Dim dblKounyuRo As Double = 0
            Dim dblKounyuKin As Double = 0
            Dim dblSesshu As Double = 0


            ' Waste is counted as 0 when 個付フラグ is set or 一人分量単位 is non-zero. Otherwise 廃棄率 is used
            ' as given.
            If prm_dtRow.Item("個付フラグ") = True Or prm_dtRow.Item("一人分量単位") <> 0 Then
                dblHaiki = 0
            Else
                dblHaiki = prm_dtRow.Item("廃棄率")
            End If
            ' 残食率 is rounded half-up to a whole number before it is shown and used in the 摂取量
            ' calculation.
            dblZanRitsu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow.Item("残食率"), 0))

            If prm_dtRow.Item("構成明細番号") = 0 Or prm_dtRow.Item("構成明細番号") = 1 Then
                If prm_dtRow.Item("構成明細番号") = 1 Then
                    Call subDataItemSet(c_list_col.kakou, pro_intRowCnt, 0)
                End If

                If prm_dtRow.Item("構成明細番号") = 0 Then
                    ' A 食品枝番 of "_" is printed as nothing. The code is built from the two-digit
                    ' 食品群, the three-digit 食品コード and the 枝番, so group 1, code 23 and 枝番 "_" give
                    ' "01023".
                    Dim strEda As String = IIf(prm_dtRow.Item("食品枝番").ToString = "_", "", prm_dtRow.Item("食品枝番").ToString)
                    strShoKeibango = Integer.Parse(prm_dtRow.Item("食品群")).ToString("00") & _
                                        Integer.Parse(prm_dtRow.Item("食品コード")).ToString("000") & strEda
                    Call subDataItemSet(c_list_col.shn_no, pro_intRowCnt, strShoKeibango)
                End If
                Call subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, prm_dtRow.Item("週報用食品名").ToString)
                Call subDataItemSet(c_list_col.sanchi, pro_intRowCnt, prm_dtRow.Item("産地略称").ToString)
                ' 実人数が１以上の場合
                If prm_Jinin > 0 Then
                    ' 個付がある場合
                    If prm_dtRow.Item("個付フラグ") = True Then
                        dblSiyouRyo = prm_dtRow.Item("個付一人分量g")    ' 個付一人分量
                    Else
                        dblSiyouRyo = prm_dtRow.Item("一人分量g1")    ' 一人分量        
                    End If
                Else
                    dblSiyouRyo = 0
                End If
                Call subDataItemSet(c_list_col.shiyou_ryo, pro_intRowCnt, dblSiyouRyo)
                pri_srtTotal.dblSiyouRyou += dblSiyouRyo

                Call subDataItemSet(c_list_col.haiki, pro_intRowCnt, dblHaiki)
                ' Purchase quantity is the portion grossed up for waste, rounded to 2 places. For
                ' example, a portion of 80 with 20 waste gives 80 / 80 × 100 = 100. A waste of
                ' exactly 100 is excluded so that the division never has a zero divisor, and that
                ' case uses the portion as is.
                If prm_dtRow.Item("一人分量単位") = 0 And dblHaiki <> 100.0 Then
                    dblKounyuRo = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblSiyouRyo / (100 - dblHaiki) * 100), 2))
                Else
                    dblKounyuRo = dblSiyouRyo
                End If

                Call subDataItemSet(c_list_col.kounyu_ryo, pro_intRowCnt, dblKounyuRo)

                pri_srtTotal.dblKounyuRyou += dblKounyuRo

                ' dblIrisu is the number of purchase units and dblTanka is the price per unit.
                ' Their product, rounded to 2 places, is the purchase amount before tax.
                Dim dblIrisu As Double = 0
                Dim dblTanka As Double = 0
                Dim dblTax As Double = 0

                ' 個付がある場合
                If prm_dtRow.Item("個付フラグ") = True Then
                    ' 個付があり、個付内容量に１以上が設定されていて、０以上の場合
                    If prm_dtRow.Item("個付内容量") > 0 Then
                        ' For example, a purchase quantity of 100 with a 個付内容量 of 50 gives 2
                        ' units, priced at 個付単価.
                        dblIrisu = dblKounyuRo / prm_dtRow.Item("個付内容量")
                    Else
                        dblIrisu = 0
                    End If
                    dblTanka = prm_dtRow.Item("個付単価")    ' 個付単価
                Else
                    If prm_dtRow.Item("使用量単位") > 0 Then
                        If prm_dtRow.Item("実績使用量換算") > 0 Then
                            dblIrisu = dblKounyuRo / prm_dtRow.Item("実績使用量換算")    ' 入数 = 数量（購入量） / 実績使用量(使用量単位)
                        Else
                            dblIrisu = 0
                        End If
                    Else
                        dblIrisu = 0
                    End If
                    ' When the delivery and usage units match, 納品単価 is used directly. Otherwise it
                    ' is converted to a per-usage-unit price, for example 500 × 実績使用量換算 1 / 納品量換算
                    ' 1000 = 0.5. Any non-positive unit or conversion sets the price to 0.
                    If prm_dtRow.Item("納品量単位") = prm_dtRow.Item("使用量単位") Then
                        dblTanka = prm_dtRow.Item("納品単価")    ' 単価　＝　納品単価　（直値）
                    Else
                        If prm_dtRow.Item("納品量単位") > 0 Then
                            If prm_dtRow.Item("納品量換算") > 0 Then
                                dblTanka = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (prm_dtRow.Item("納品単価") * prm_dtRow.Item("実績使用量換算")) / prm_dtRow.Item("納品量換算"), 2))
                            Else
                                dblTanka = 0
                            End If
                        Else
                            dblTanka = 0
                        End If
                    End If
                End If
                dblKounyuKin = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblIrisu * dblTanka, 2))

                ' 課税区分が外税の場合
                If prm_dtRow.Item("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                    dblTax = CDbl(pro_clsPrintFunc.fncGetTax(dblKounyuKin, clsEnum.e_hasu_mode.sisyagonyu, 2, _
                                                  CType(Integer.Parse(prm_dtRow.Item("消費税率区分")), clsEnum.e_tax_rate_kbn)))
                End If
                Call subDataItemSet(c_list_col.kounyu_kin, pro_intRowCnt, dblKounyuKin + dblTax)

                pri_srtTotal.dblKounyuKin += dblKounyuKin + dblTax

                Call subDataItemSet(c_list_col.zanshoku, pro_intRowCnt, dblZanRitsu)

                ' Intake is the portion less its leftover share, rounded to 2 places. For example,
                ' 80 with 残食率 10 gives 80 − 8 = 72.
                dblSesshu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblSiyouRyo - (dblSiyouRyo * dblZanRitsu / 100), 2))
                Call subDataItemSet(c_list_col.sesshu_ryo, pro_intRowCnt, dblSesshu)
                pri_srtTotal.dblSesshuRyou += dblSesshu

                ' Returns one value per slot of pro_srtEiyoInfo for this food and intake amount.
                ' Index i lines up with column 16 + i and with total slot i.
                Dim dblEiyokas() As Double = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, CStr(prm_dtRow.Item("食品群")), _
                                                                   CStr(prm_dtRow.Item("食品コード")), prm_dtRow.Item("食品枝番").ToString, dblSesshu, False, _
                                                                   pro_sys_inf.netu)
                For i As Integer = 0 To pro_intEiyoCnt - 1
                    Call subDataItemSet(c_list_col.eiyo_start + i, pro_intRowCnt, dblEiyokas(i))
                    pri_srtTotal.dblEiyoka(i) += dblEiyokas(i)
                Next

            End If

            ' 構成明細番号が0より大きい場合、明細を行追加し栄養価だけを集計する処理
            If prm_dtRow.Item("構成明細番号") > 0 Then
                ' For 構成明細番号 1, the first branch has already used the current row for the parent
                ' food. The counter moves down one so that the first component gets its own row.
                ' subOvrDataSet then advances past it as usual.
                If prm_dtRow.Item("構成明細番号") = 1 Then
                    pro_intRowCnt += 1
                End If
                Call subDataItemSet(c_list_col.kakou, pro_intRowCnt, 3)
                Dim strEda As String = IIf(prm_dtRow.Item("構成食品枝番").ToString = "_", "", prm_dtRow.Item("構成食品枝番").ToString)
                strShoKeibango = Integer.Parse(prm_dtRow.Item("構成食品群")).ToString("00") & _
                                    Integer.Parse(prm_dtRow.Item("構成食品コード")).ToString("000") & strEda
                Call subDataItemSet(c_list_col.shn_no, pro_intRowCnt, strShoKeibango)
                Call subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, prm_dtRow.Item("構成食品名").ToString)
                ' 実人数が１以上の場合
                If prm_Jinin > 0 Then
                    ' 個付がある場合
                    If prm_dtRow.Item("個付フラグ") = True Then
                        dblSiyouRyo = prm_dtRow.Item("個付一人分量g")    ' 個付一人分量
                    Else
                        dblSiyouRyo = prm_dtRow.Item("一人分量g1")    ' 一人分量        
                    End If
                Else
                    dblSiyouRyo = 0
                End If
                ' 数量（一人分量） = 　数量（一人分量） * 構成比率
                dblSiyouRyo = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblSiyouRyo * prm_dtRow.Item("構成比率")) / 100, 2))
                Call subDataItemSet(c_list_col.shiyou_ryo, pro_intRowCnt, dblSiyouRyo)

                ' 廃棄率
                Call subDataItemSet(c_list_col.haiki, pro_intRowCnt, dblHaiki)
                If prm_dtRow.Item("一人分量単位") = 0 And dblHaiki <> 100.0 Then
                    dblKounyuRo = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblSiyouRyo / (100 - dblHaiki) * 100), 2))
                Else
                    dblKounyuRo = dblSiyouRyo
                End If

                Call subDataItemSet(c_list_col.kounyu_ryo, pro_intRowCnt, dblKounyuRo)

                ' 残食率
                Call subDataItemSet(c_list_col.zanshoku, pro_intRowCnt, dblZanRitsu)

                dblSesshu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblSiyouRyo - (dblSiyouRyo * dblZanRitsu / 100), 2))
                Call subDataItemSet(c_list_col.sesshu_ryo, pro_intRowCnt, dblSesshu)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the day totals on the totals row, moving it down by the number of inserted rows. For
    ''' example, 45 detail lines give row 50 + 5 = 55. Two figures derived from the nutrient totals
    ''' go two rows lower. With no head count, the nutrient cells and both derived figures print 0.
    ''' </summary>
    Private Sub subSetFooter(ByVal prm_MeisaiCnt As Long, ByVal prm_strDate As String, ByVal prm_Jinin As Long)
        Try
            Dim intRow As Integer = 0
            Dim dblKeisu As Double = 0
            Dim dblKaku1 As Integer = 0
            Dim dblKaku2 As Integer = 0
            Dim dblKaku3 As Integer = 0
            If prm_MeisaiCnt > c_list.row_max Then
                intRow = CInt(c_list.row_start_footer + (prm_MeisaiCnt - c_list.row_max))
            Else
                intRow = c_list.row_start_footer
            End If

            Call subDataItemSet(c_list_col.shiyou_ryo, intRow, pri_srtTotal.dblSiyouRyou)
            Call subDataItemSet(c_list_col.kounyu_ryo, intRow, pri_srtTotal.dblKounyuRyou)
            Call subDataItemSet(c_list_col.kounyu_kin, intRow, pri_srtTotal.dblKounyuKin)
            Call subDataItemSet(c_list_col.sesshu_ryo, intRow, pri_srtTotal.dblSesshuRyou)
            If prm_Jinin > 0 Then
                For i As Integer = 0 To pro_intEiyoCnt - 1
                    Call subDataItemSet(c_list_col.eiyo_start + i, intRow, pri_srtTotal.dblEiyoka(i))
                Next
                ' Passes the totals in slots 2 and 0, that is the third and first numbers in
                ' pri_intEiyoNoList, to fncGetCalRatio. The result goes in the third nutrient
                ' column, two rows below the totals.
                dblKeisu = pro_clsPrintFunc.fncGetCalRatio(pri_srtTotal.dblEiyoka(2), pri_srtTotal.dblEiyoka(0), clsEnum.e_cal_ratio_kbn.sisitu)
                Call subDataItemSet(c_list_col.eiyo_start + 2, intRow + 2, dblKeisu)
                ' Multiplies the slot-3 total by clsShard.pub_strNa converted to a number, divides
                ' by 1000 and rounds to 1 place. The result goes in the fourth nutrient column.
                dblKeisu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (pri_srtTotal.dblEiyoka(3) * CDbl(clsShard.pub_strNa)) / 1000, 1))
                Call subDataItemSet(c_list_col.eiyo_start + 3, intRow + 2, dblKeisu)
            Else
                For i As Integer = 0 To pro_intEiyoCnt - 1
                    Call subDataItemSet(c_list_col.eiyo_start + i, intRow, 0)
                Next
                Call subDataItemSet(c_list_col.eiyo_start + 2, intRow + 2, 0)
                Call subDataItemSet(c_list_col.eiyo_start + 3, intRow + 2, 0)

            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up the 実人数 from the records returned by fncGetShs for the school, 枝番 and date. With
    ''' prm_All set, it returns only the value at index 0. Otherwise it adds from index 1 onward,
    ''' and the school's class from fncGetSstKbn picks which entries count.
    ''' </summary>
    Protected Function fncGetJinin(ByVal prm_SchoolNo As Integer, ByVal prm_Eda As Integer, ByVal prm_Date As String, _
                                   Optional ByVal prm_All As Boolean = False) As Long

        Try
            Dim strMsg As String = ""
            Dim intSstKbn As Integer = 0
            Dim lngJinin As Long = 0

            Dim srtShs() As clsShard.srtShs = pro_clsCom.fncGetShs(prm_SchoolNo, pro_timeKbn, pro_shokushuKbn, prm_Eda, prm_Date, clsEnum.e_kon_kind.jisseki)

            ' 1：栄養報告（小計）用 or ２：全体(総数)用 判断
            If prm_All = False Then
                intSstKbn = pro_clsPrintFunc.fncGetSstKbn(prm_SchoolNo)
                ' 栄養報告（小計）用　３（４，１２）以上の場合
                If intSstKbn = 3 Then
                    For i As Integer = 1 To srtShs.Length - 1
                        If srtShs(i).gakunen_no = 3 Or srtShs(i).gakunen_no = 4 Then
                            lngJinin = lngJinin + srtShs(i).jitu_nin
                        End If
                    Next
                    ' ２：全体(総数)用　５（１０，１４）以上の場合
                Else
                    For i As Integer = 1 To srtShs.Length - 1
                        If srtShs(i).gakunen_no = 13 Then
                        Else
                            lngJinin = lngJinin + srtShs(i).jitu_nin
                        End If
                    Next

                End If
            Else
                ' Index 0 is read without a length check, so fncGetShs must return at least one
                ' element when prm_All is True.
                lngJinin = lngJinin + srtShs(0).jitu_nin
            End If

            Return lngJinin

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
End Class
