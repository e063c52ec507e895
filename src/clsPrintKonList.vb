''' <summary>
''' Prints a per-day list of dishes with their eiyo values and, optionally, a per-person unit price,
''' followed by a subtotal for each day and a footer of totals, averages and rates against reference
''' values. Callers store the filter through subSetCondition first, because every overridden step
''' reads it: setting the first item row, fetching the 実績 or 予定 food rows, writing the heading and
''' walking the rows. subOvrDataSet groups consecutive rows by date and dish. It calls subSetMeisai
''' for each dish, subSetShokei for each day and subSetFooter once, while the shared counter
''' pro_intRowCnt moves down the sheet and triggers page breaks at row 58. Subclasses can change the
''' layout through the protected row and column fields and the subOvrOutputFirstLine hook.
''' </summary>
Public Class clsPrintKonList
    Inherits clsBasePrint
    ''' <summary>
    ''' Fixed rows on a sheet: heading from row 1, items from row 8, footer from row 58. With 50
    ''' item rows, 8 + 50 = 58, so the item area runs from row 8 to row 57 and ends just above the
    ''' footer.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 8
        row_start_footer = 58
        row_max = 50
    End Enum
    ''' <summary>
    ''' Sheet columns for heading and detail cells. Several members share a number because heading
    ''' and detail cells use the same columns: shurui and konday use 1, eda and ryo_nm use 4,
    ''' zanshoku and hitorig use 5.
    ''' </summary>
    Private Enum c_list_col
        title = 8
        shurui = 1
        eda = 4
        zanshoku = 5
        school = 19
        printymd = 21

        ouin = 17

        konday = 1
        ryo_nm = 4
        hitorig = 5
        eiyo_start = 6
        eiyo_interval = 1
        tanka = 21
    End Enum
    ''' <summary>
    ''' Filter set by subSetCondition and read by the data query, the heading, the eiyo lookups and
    ''' the footer counts.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No 'School
        Dim srtEda As CdtnSub_No 'Edaban
        Dim srtDate As CdtnSub_RangeDt 'Date
        Dim intKonKind As e_kon_kind 'KonKind(予定・実績)
        Dim strKonKindNm As String
        Dim intZanshoku As e_zanshoku
        Dim blnTanka As Boolean 'Tanka
    End Structure
    ''' <summary>
    ''' Printed at row 64, below the footer rows 58 to 63, only when blnTanka is on.
    ''' </summary>
    Private pri_conComment As String = "※一人あたりの単価は実人数を使用しています"
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' These protected copies of the enum rows and columns are used by the page-break checks and by
    ''' subSetMeisai and subSetShokei, so subclasses can reassign them. The footer and the heading
    ''' still use the enums.
    ''' </summary>
    Protected pro_intRowStartItem As Integer = 8
    Protected pro_intRowMax As Integer = 50
    ''' <summary>
    ''' Last row that subPageFormat gives eiyo number formats, so the format covers the item rows
    ''' and footer rows 58 to 62.
    ''' </summary>
    Protected pro_intRowEndEiyoFmt As Integer = 62
    Protected pro_intCol_konday_m As Integer = 1
    Protected pro_intCol_konday_d As Integer = 2
    Protected pro_intCol_konday_w As Integer = 3
    Protected pro_intCol_ryo_nm As Integer = 4
    Protected pro_intCol_hitorig As Integer = 5
    Protected pro_intCol_eiyo_start As Integer = 6
    Protected pro_intCol_eiyo_interval As Integer = 1
    Protected pro_intCol_tanka As Integer = 21


    ''' <summary>
    ''' The form is passed straight to the base class.
    ''' </summary>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    Sub subSetCondition( _
                        ByVal prm_intSchoolNo As Integer, _
                        ByVal prm_strSchoolNm As String, _
                        ByVal prm_intEdaNo As Integer, _
                        ByVal prm_strEdaNm As String, _
                        ByVal prm_strDateS As String, _
                        ByVal prm_strDateE As String, _
                        ByVal prm_intKonKind As e_kon_kind, _
                        ByVal prm_strKonKindNm As String, _
                        ByVal prm_intZanshoku As e_zanshoku, _
                        ByVal prm_blnTanka As Boolean _
        )
        ' Only stores the values. Nothing is validated, and the date strings are passed on
        ' unchanged to the query and to the count lookups.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        pri_srtCdtn.intZanshoku = prm_intZanshoku
        pri_srtCdtn.blnTanka = prm_blnTanka
    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Passes the first item row (8) to the base class before any rows are written.
            Call subSetRowStart(pro_intRowStartItem)
            Return True
        Catch ex As ThrowException
            ' A ThrowException is rethrown unchanged after this class and method are recorded on
            ' it. Any other exception is wrapped into a ThrowException that carries the same
            ' location, so callers only ever receive ThrowException. Every method below follows
            ' the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim intDataKind As e_data_kind
            Dim strTableName As String

            ' Any kind other than jisseki takes the 予定 branch, so the data kind and the table name
            ' always change together.
            If pri_srtCdtn.intKonKind = e_kon_kind.jisseki Then
                intDataKind = e_data_kind.p_Print2_jsk
                strTableName = "T_献立実績食品"
            Else
                intDataKind = e_data_kind.p_Print2_yti
                strTableName = "T_献立予定食品"
            End If
            Dim strWhere As String = ""
            ' The school, eda number and date range all come from the stored filter.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere(strTableName, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' The appended text starts with "AND (" and has no leading space, so it relies on the
            ' returned clause already holding a condition and ending in whitespace or a line
            ' break. Only rows whose 個付番号 is 0 are fetched.
            strWhere = strWhere & "AND (" & strTableName & ".個付番号 = 0)" & Environment.NewLine
            Return pro_clsDb.fncGetTblData(intDataKind, , strWhere)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 0
            ' Heading layout: row 1 holds the title and ouin, row 2 the date range, row 3 the
            ' print date, kind, eda, zanshoku and school, row 5 the eiyo names and row 7 their
            ' units. Rows 5 and 7 sit just above item row 8.
            intRow = c_list.row_start_header
            Call subHeadItemSetTitle(c_list_col.title, intRow)
            Call subHeadItemSetOuin(c_list_col.ouin, intRow)
            intRow += 1
            Call subHeadItemSetItem(c_list_col.shurui, intRow, fncGetYmdJp(pri_srtCdtn.srtDate))
            intRow += 1
            Call subHeadItemSetPrintDate(c_list_col.printymd, intRow)
            Call subHeadItemSetItem(c_list_col.shurui, intRow, pri_srtCdtn.strKonKindNm)
            Call subHeadItemSetItem(c_list_col.eda, intRow, pri_srtCdtn.srtEda.strNm)
            ' The zanshoku label appears only when that option is yes, and its cell is otherwise
            ' left as it is.
            If pri_srtCdtn.intZanshoku = e_zanshoku.yes Then
                Call subHeadItemSetItem(c_list_col.zanshoku, intRow, pro_conZanshoku)
            End If
            Call subHeadItemSetItem(c_list_col.school, intRow, pri_srtCdtn.srtSchool.strNm)
            intRow = intRow + 2
            Call subHeadItemSetEiyoNm(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)
            intRow = intRow + 2
            Call subHeadItemSetEiyoTani(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)
            If pri_srtCdtn.blnTanka Then
                ' Row 64 is hard-coded, one row below the last footer row (58 + 5 = 63).
                Call subHeadItemSetItem(c_list_col.shurui, 64, pri_conComment)
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim strKonYmd As String = ""
            Dim strNextKonYmd As String = ""
            Dim intRyoNo As Integer = 0
            Dim intNextRyoNo As Integer = 0
            Dim dblTotalHitoriG As Double = 0
            ' VB array bounds are inclusive, so each array has pro_intEiyoMax + 1 elements. Only
            ' indexes 0 through pro_intEiyoMax - 1 are filled, by subSetShokei.
            Dim dblTotalEiyo(pro_intEiyoMax) As Double
            Dim dblTotalEiyoNetu(pro_intEiyoMax) As Double
            ' In this loop the variable holds the current dish's summed per-person price, which is
            ' passed to subSetMeisai as prm_dblOneTanka. It does not hold a weight.
            Dim dblHitoriG As Double = 0
            ' Per-person price for the current day, printed on that day's subtotal row and then
            ' reset.
            Dim dblDayOneTanka As Double = 0
            ' Per-person price for the whole range, never reset, and passed to the footer.
            Dim dblOneTanka As Double = 0
            ' Head count for the current day, read from srtShs when a day starts and only when
            ' blnTanka is on. It is the divisor in subCalcOneTanka.
            Dim lngTotalJitunin As Long = 0
            Dim strNextRyoNm As String = ""

            ' The first page needs its eiyo formats before any detail row is written. Every later
            ' page is formatted right after subNewPage.
            Call subPageFormat()

            '１レコード読込
            For intDataCnt As Integer = 0 To prm_dt.Rows.Count - 1
                Dim row As DataRow = prm_dt.Rows(intDataCnt)
                ' 献立日 must be exactly yyyyMMdd. Otherwise ParseExact throws, and the error is
                ' wrapped by the catch below. The substrings at 4 and 6 take the month and the
                ' day.
                strKonYmd = row("献立日").ToString
                intRyoNo = Integer.Parse(CStr(row("料理番号")))
                Dim dtKonYmd As Date = Date.ParseExact(strKonYmd, "yyyyMMdd", Nothing)

                ' Only adjacent rows are compared, so the rows must arrive with each day's rows
                ' and each dish's rows together. If a day reappears later, it gets a second block
                ' and a second subtotal.
                If strKonYmd <> strNextKonYmd Then
                    ' strNextKonYmd is empty only before the first record, so the month is written
                    ' once at the top without closing any earlier day.
                    If strNextKonYmd = "" Then
                        '初回
                        Call subDataItemSet(c_list_col.konday, pro_intRowCnt, Integer.Parse(strKonYmd.Substring(4, 2)))
                    Else
                        'ひと前の日の明細
                        Call subSetMeisai(strNextRyoNm, intNextRyoNo, strNextKonYmd, dblHitoriG)
                        dblHitoriG = 0
                        'ひと前の日の小計
                        pro_intRowCnt += 1
                        ' The subtotal row sits directly under the previous day's last dish row.
                        ' It adds that day's values into the running totals through ByRef.
                        Call subSetShokei(strNextKonYmd, dblTotalHitoriG, dblTotalEiyo, dblTotalEiyoNetu, dblDayOneTanka)
                        dblHitoriG = 0
                        dblDayOneTanka = 0
                        pro_intRowCnt += 1
                        '月が変わるときに月を出力
                        If strKonYmd.Substring(0, 6) <> strNextKonYmd.Substring(0, 6) Then
                            ' pro_intRowCnt - 1 is the previous day's subtotal row. The month is
                            ' printed on the first row of each page and again when it changes, with
                            ' a rule under the old month's last day.
                            Call subSetLineBottom(c_list_col.konday, c_list_col.tanka, pro_intRowCnt - 1)
                        End If
                        ' This check runs after the subtotal row has been used. For example, a
                        ' subtotal on row 57 moves the counter to 58 (8 + 50), which starts a new
                        ' page whose first row repeats the month.
                        If pro_intRowCnt = pro_intRowStartItem + pro_intRowMax Then
                            Call subNewPage("Sheet1")
                            Call subPageFormat()
                            ' The month is repeated on every new page even when it has not
                            ' changed. The ElseIf below writes it mid-page only when it changes.
                            Call subDataItemSet(c_list_col.konday, pro_intRowCnt, Integer.Parse(strKonYmd.Substring(4, 2)))
                            Call subOvrOutputFirstLine()
                        ElseIf strKonYmd.Substring(0, 6) <> strNextKonYmd.Substring(0, 6) Then
                            '月が変わった時
                            Call subDataItemSet(c_list_col.konday, pro_intRowCnt, Integer.Parse(strKonYmd.Substring(4, 2)))
                        End If
                    End If
                    ' The day and weekday go on the row that the new day's first dish will take.
                    ' subSetMeisai writes the dish on that same row later. Columns 2 and 3 match
                    ' the defaults of pro_intCol_konday_d and pro_intCol_konday_w.
                    Call subDataItemSet(2, pro_intRowCnt, Integer.Parse(strKonYmd.Substring(6, 2)))
                    Call subDataItemSet(3, pro_intRowCnt, pro_clsDate.fncGetYoubiName(dtKonYmd, e_week_fmt.str1), False)
                    '献立が変わった時
                    If pri_srtCdtn.blnTanka Then
                        '単価取得
                        Dim srtShsInfo() As srtShs = pro_clsCom.fncGetShs( _
                         pri_srtCdtn.srtSchool.intNo, _
                         pro_timeKbn, _
                         pro_shokushuKbn, _
                         pri_srtCdtn.srtEda.intNo, _
                         strKonYmd, _
                         pri_srtCdtn.intKonKind _
                         )
                        ' Only the first element of the returned array is read, and its jitu_nin
                        ' divides every food row of this day.
                        lngTotalJitunin = srtShsInfo(0).jitu_nin
                    End If

                    ' The dish and its price restart for the new day. The previous dish has
                    ' already been written above, so nothing is lost here.
                    intNextRyoNo = 0
                    dblHitoriG = 0
                End If
                ' The date test stops a second write on a new day's first row, because the
                ' day-change branch already wrote the previous dish. It also stops a write on the
                ' very first record, where the previous date is empty. For example, the dishes 1,
                ' 1, 2 on one day write dish 1 when the first 2 arrives.
                If intRyoNo <> intNextRyoNo And strNextKonYmd = strKonYmd Then
                    Call subSetMeisai(strNextRyoNm, intNextRyoNo, strNextKonYmd, dblHitoriG)
                    dblHitoriG = 0

                    pro_intRowCnt += 1
                End If
                ' Each food row's per-person price is added to three running totals at once: the
                ' dish, the day and the whole range.
                If pri_srtCdtn.blnTanka Then
                    Dim dblOneEiyo As Double = 0
                    dblOneEiyo = subCalcOneTanka(row, lngTotalJitunin)
                    dblHitoriG += dblOneEiyo
                    dblDayOneTanka += dblOneEiyo
                    dblOneTanka += dblOneEiyo
                End If


                '次のループ用に退避
                strNextKonYmd = strKonYmd
                ' These become the "previous" values that the next row is compared with and that
                ' the later flushes print.
                intNextRyoNo = intRyoNo
                strNextRyoNm = row("料理名").ToString
                ' If the progress bar reports False, the method returns at once, and the last
                ' dish, the last subtotal and the footer are never written.
                If Not fncPrgrsBarCountUp() Then 'ﾌﾟﾛｸﾞﾚｽﾊﾞｰ
                    Exit Sub
                End If
            Next

            ' The loop writes each dish only when the next one starts, so the final dish and day
            ' are written here.
            Call subSetMeisai(strNextRyoNm, intNextRyoNo, strNextKonYmd, dblHitoriG)
            pro_intRowCnt += 1
            ' After the loop strKonYmd equals the last row's date, which is the day this subtotal
            ' closes.
            Call subSetShokei(strKonYmd, dblTotalHitoriG, dblTotalEiyo, dblTotalEiyoNetu, dblDayOneTanka)
            ' The closing rule goes under the final subtotal row itself, not under the row before
            ' the counter.
            Call subSetLineBottom(c_list_col.konday, c_list_col.tanka, pro_intRowCnt)
            Call subSetFooter(dblTotalHitoriG, dblTotalEiyo, dblTotalEiyoNetu, dblOneTanka)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Protected Sub subPageFormat()
        Try
            ' Each eiyo column is given its own decimal places from deci_keta for the whole range
            ' of rows from the item start to pro_intRowEndEiyoFmt.
            For i As Integer = 0 To pro_intEiyoMax - 1
                Call subCellFormat(pro_intCol_eiyo_start + i, pro_intRowStartItem, pro_intCol_eiyo_start + i, pro_intRowEndEiyoFmt, pro_srtEiyoInfo(i).deci_keta)
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches eiyo values for one day, or for one dish when prm_intRyoNo is given. subSetShokei
    ''' leaves it at -1 for the day row, and subSetMeisai passes a dish number. prm_hitoriBunG is
    ''' passed ByRef to fncGetKonEiyoka, so the caller receives the value that subSetMeisai and
    ''' subSetShokei print in the hitorig column.
    ''' </summary>
    Protected Overridable Function fncGetEiyo( _
                                ByVal prm_strDate As String, _
                                ByVal prm_blnNetu As Boolean, _
                                Optional ByVal prm_intRyoNo As Integer = -1, _
                                Optional ByRef prm_hitoriBunG As Double = 0 _
                                ) As Double()
        Dim dblEiyo() As Double
        Try
            dblEiyo = pro_clsCom.fncGetKonEiyoka( _
                                pro_srtEiyoInfo, _
                                pri_srtCdtn.srtSchool.intNo, _
                                pro_timeKbn, _
                                pro_shokushuKbn, _
                                pri_srtCdtn.srtEda.intNo, _
                                prm_strDate, _
                                prm_intRyoNo, _
                                prm_blnNetu, _
                                prm_hitoriBunG, _
                                pri_srtCdtn.intKonKind, _
                                pri_srtCdtn.intZanshoku)
            ' The raw values are rounded per item using the deci_keta of pro_srtEiyoInfo before
            ' they are returned, so printed values and the totals built from them match.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


    ''' <summary>
    ''' Returns one food row's price per person, rounded to 2 places, or 0 when the head count is 0,
    ''' which avoids dividing by zero. For example, 使用量 1.5 at a price of 120 gives 180.00, and
    ''' 180.00 with no tax over 60 people gives 3.00.
    ''' </summary>
    Private Function subCalcOneTanka(ByVal prm_dtRow As DataRow, ByVal prm_Jitunin As Long) As Double
        Try
            Dim dblOneTanka As Double = 0
            Dim dblTanka As Double = 0
            Dim decZei As Decimal = 0
            If prm_Jitunin = 0 Then
                Return 0
            End If
            ' Only 実績 rows convert the price between units. 予定 rows use 単価 as it is.
            If pri_srtCdtn.intKonKind = e_kon_kind.jisseki Then
                '実績は納品量単位と使用量単位が同じなら基本単価をそのまま合計に使用、100gとかは納品量単位が0のため単価で商品の単価計算（納品量換算が0なら単価を設定しない）
                If prm_dtRow("納品量単位") = prm_dtRow("使用量単位") Then
                    dblTanka = prm_dtRow("単価")
                Else
                    '単価は納品量単位の税抜単価なので１．０５で割らない
                    If prm_dtRow("納品量単位") > 0 Then
                        ' For example, 単価 200, 実績使用量換算 3 and 納品量換算 2 give 200 × 3 / 2 = 300.00. A
                        ' 納品量換算 of 0 gives a price of 0 instead of a division by zero.
                        If prm_dtRow("納品量換算") <> 0 Then
                            dblTanka = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, prm_dtRow("単価") * prm_dtRow("実績使用量換算") / prm_dtRow("納品量換算"), 2)
                        Else
                            dblTanka = 0
                        End If
                    Else
                        dblTanka = 0
                    End If
                End If
            Else
                dblTanka = prm_dtRow("単価")
            End If
            ' Rows whose 個付フラグ is False are priced as 使用量 × price. Otherwise the amount comes from
            ' fncGetKozukeKin, which also receives decZei.
            If prm_dtRow("個付フラグ") = False Then
                Dim dblShiyo As Double = 0
                dblShiyo = Double.Parse(CStr(prm_dtRow("使用量")))
                dblOneTanka = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, CDec(dblShiyo * dblTanka), 2)
                '消費税
                If prm_dtRow("課税区分") = e_tax_kbn.soto_tax Then
                    decZei = pro_clsPrintFunc.fncGetTax(dblOneTanka, e_hasu_mode.kirisute, 2, CType(Integer.Parse(CStr(prm_dtRow("消費税率区分"))), e_tax_rate_kbn))
                End If
            Else
                dblOneTanka = pro_clsPrintFunc.fncGetKozukeKin(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, CStr(prm_dtRow("献立日")), CInt(prm_dtRow("連番")), pri_srtCdtn.intKonKind, decZei)
            End If
            ' The amount and the tax are added before dividing by the head count, and the result
            ' is rounded once more to 2 places.
            Return pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, CDec((dblOneTanka + CDbl(decZei)) / prm_Jitunin), 2)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Writes one dish row on the current counter row. The caller advances the counter afterwards.
    ''' </summary>
    Protected Sub subSetMeisai( _
                        ByVal prm_strRyoNm As String, _
                        ByVal prm_intRyoNo As Integer, _
                        ByVal prm_strDate As String, _
                        ByVal prm_dblOneTanka As Double)
        Dim dblHitoriG As Double
        Try
            ' When the counter has reached 8 + 50, a new page starts, and the date is rewritten on
            ' its first row so the continued day stays readable.
            If pro_intRowCnt = pro_intRowStartItem + pro_intRowMax Then
                Call subNewPage("Sheet1")
                Call subPageFormat()
                Call subDataItemSet(pro_intCol_konday_m, pro_intRowCnt, Integer.Parse(prm_strDate.Substring(4, 2)))
                Call subDataItemSet(pro_intCol_konday_d, pro_intRowCnt, Integer.Parse(prm_strDate.Substring(6, 2)))
                Dim dateKonDay As Date = Date.ParseExact(prm_strDate, "yyyyMMdd", Nothing)
                Call subDataItemSet(pro_intCol_konday_w, pro_intRowCnt, pro_clsDate.fncGetYoubiName(dateKonDay, e_week_fmt.str1), False)
                Call subOvrOutputFirstLine()
            End If
            Call subDataItemSet(pro_intCol_ryo_nm, pro_intRowCnt, prm_strRyoNm, False)

            ' The ByRef dblHitoriG receives the dish's value for the hitorig column. The netu flag
            ' comes from pro_sys_inf.
            Dim dblValue() As Double = fncGetEiyo(prm_strDate, pro_sys_inf.netu, prm_intRyoNo, dblHitoriG)
            Call subDataItemSet(pro_intCol_hitorig, pro_intRowCnt, dblHitoriG)
            ' Eiyo values fill consecutive columns from 6. For example, 15 items would fill
            ' columns 6 to 20, just before the tanka column 21.
            For i As Integer = 0 To pro_intEiyoMax - 1
                Call subDataItemSet(pro_intCol_eiyo_start + i, pro_intRowCnt, dblValue(i))
            Next

            ' prm_dblOneTanka holds the summed per-person price of the dish's food rows.
            If pri_srtCdtn.blnTanka Then
                Call subDataItemSet(pro_intCol_tanka, pro_intRowCnt, prm_dblOneTanka)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the day's subtotal row and adds its values into the running totals passed ByRef. The
    ''' optional parameters let a caller supply values for the day, and this class never passes
    ''' them.
    ''' </summary>
    Protected Sub subSetShokei( _
                        ByVal prm_strDate As String, _
                        ByRef prm_dblTotalHitoriG As Double, _
                        ByRef prm_dblTotalEiyo() As Double, _
                        ByRef prm_dblTotalEiyoNetu() As Double, _
                        ByVal prm_dblOneTanka As Double, _
                        Optional ByVal prm_dblDayHitoriG As Double = -1, _
                        Optional ByVal prm_dblDayEiyo() As Double = Nothing, _
                        Optional ByVal prm_dblDayEiyoNetu() As Double = Nothing _
        )
        Dim dblHitoriG As Double
        Try
            ' This is the same page-break check as in subSetMeisai, so a subtotal that falls on
            ' row 58 opens a new page with its date.
            If pro_intRowCnt = pro_intRowStartItem + pro_intRowMax Then
                Call subNewPage("Sheet1")
                Call subPageFormat()
                Call subDataItemSet(pro_intCol_konday_m, pro_intRowCnt, Integer.Parse(prm_strDate.Substring(4, 2)))
                Call subDataItemSet(pro_intCol_konday_d, pro_intRowCnt, Integer.Parse(prm_strDate.Substring(6, 2)))
                Dim dateKonDay As Date = Date.ParseExact(prm_strDate, "yyyyMMdd", Nothing)
                Call subDataItemSet(pro_intCol_konday_w, pro_intRowCnt, pro_clsDate.fncGetYoubiName(dateKonDay, e_week_fmt.str1), False)
                Call subOvrOutputFirstLine()
            End If
            Call subDataItemSet(pro_intCol_ryo_nm, pro_intRowCnt, "      小      計", False)

            ' IIf evaluates both arguments, so both fncGetEiyo calls run even when arrays for the
            ' day are supplied. The first call fills dblHitoriG through ByRef.
            Dim dblValue() As Double = IIf(IsNothing(prm_dblDayEiyo), fncGetEiyo(prm_strDate, False, , dblHitoriG), prm_dblDayEiyo)
            Dim dblNetuValue() As Double = IIf(IsNothing(prm_dblDayEiyoNetu), fncGetEiyo(prm_strDate, pro_sys_inf.netu, , 0), prm_dblDayEiyoNetu)
            ' -1 means that no value for the day was given. Any other value, including 0, replaces
            ' the fetched one.
            If prm_dblDayHitoriG <> -1 Then
                dblHitoriG = prm_dblDayHitoriG
            End If
            Call subDataItemSet(pro_intCol_hitorig, pro_intRowCnt, dblHitoriG)
            prm_dblTotalHitoriG = prm_dblTotalHitoriG + dblHitoriG
            For i As Integer = 0 To pro_intEiyoMax - 1
                ' The row prints the values that honour the netu setting. The two totals keep the
                ' plain and the netu values apart for the footer.
                Call subDataItemSet(pro_intCol_eiyo_start + i, pro_intRowCnt, dblNetuValue(i))
                prm_dblTotalEiyo(i) += dblValue(i)
                prm_dblTotalEiyoNetu(i) += dblNetuValue(i)
            Next

            If pri_srtCdtn.blnTanka Then
                Call subDataItemSet(pro_intCol_tanka, pro_intRowCnt, prm_dblOneTanka)
            End If

            ' The first rule separates the dish rows from the subtotal above it, starting at the
            ' dish column. The second rule closes the day under the subtotal and starts at the day
            ' column.
            Call subSetLineBottom(pro_intCol_ryo_nm, pro_intCol_tanka, pro_intRowCnt - 1)
            Call subSetLineBottom(pro_intCol_konday_d, pro_intCol_tanka, pro_intRowCnt)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '-「小計」の上に罫線出力していないため追加
    Protected Overridable Sub subOvrOutputFirstLine()
    End Sub

    ''' <summary>
    ''' The footer uses rows 58 to 63. Row 58 holds the netu total and row 59 the total. Row 60
    ''' holds the netu average and row 61 the average. Row 62 holds the reference value and row 63
    ''' the rate. Averages divide by the menu count for the filtered range.
    ''' </summary>
    Private Sub subSetFooter(ByVal prm_TotalHitoriG As Double, ByVal prm_TotalEiyo() As Double, ByVal prm_TotalEiyoNetu() As Double, ByVal prm_dblOneTanka As Double)
        Dim dblHitoriGKijun As Double
        Try
            Dim dblHitoriG1kichi() As Double
            Dim dblAverage As Double = 0
            Dim dblJusokuRitu As Double = 0
            Dim lngKonCnt As Long = 0
            '献立数取得
            lngKonCnt = pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, _
             pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.intKonKind)
            '1人1基準栄養量取得
            dblHitoriG1kichi = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, Nothing, dblHitoriGKijun, 0)

            ' The hitorig column uses the enum columns, so it does not follow changes to the
            ' protected column fields.
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 1, prm_TotalHitoriG)
            dblAverage = pro_clsPrintFunc.fncGetHeikin(prm_TotalHitoriG, lngKonCnt, 2)
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 3, dblAverage)
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 4, dblHitoriGKijun)
            ' The rate compares the average on row 61 with the reference value on row 62.
            dblJusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblAverage, CDec(dblHitoriGKijun))
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 5, dblJusokuRitu)
            ' Rows 59, 61, 62 and 63 are written for every eiyo item. The netu block below adds
            ' rows 58 and 60 only for items whose netu_no is above 0.
            For ic As Integer = 0 To pro_intEiyoMax - 1
                '総計
                Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 1, prm_TotalEiyo(ic))
                '平均
                dblAverage = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyo(ic), lngKonCnt, pro_srtEiyoInfo(ic).deci_keta)
                Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 3, dblAverage)
                '1人1基準栄養量
                Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 4, dblHitoriG1kichi(ic))
                dblJusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblAverage, CDec(dblHitoriG1kichi(ic)))
                Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 5, dblJusokuRitu)
                If pro_sys_inf.netu Then
                    If pro_srtEiyoInfo(ic).netu_no > 0 Then
                        '総計
                        Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer, prm_TotalEiyoNetu(ic))
                        '平均
                        dblAverage = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyoNetu(ic), lngKonCnt, pro_srtEiyoInfo(ic).deci_keta)
                        Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 2, dblAverage)
                        '充足率
                        dblJusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblAverage, CDec(dblHitoriG1kichi(ic)))
                        ' This overwrites the rate on row 63 with one based on the netu average
                        ' whenever netu applies to the item.
                        Call subDataItemSet(c_list_col.eiyo_start + ic, c_list.row_start_footer + 5, dblJusokuRitu)
                    End If
                End If
            Next
            ' The price total goes on row 59 and its average over the menu count on row 61, both
            ' in column 21.
            If pri_srtCdtn.blnTanka Then
                Call subDataItemSet(c_list_col.tanka, c_list.row_start_footer + 1, prm_dblOneTanka)
                '１日あたり
                dblAverage = pro_clsPrintFunc.fncGetHeikin(prm_dblOneTanka, lngKonCnt, 2)
                ' The average is rounded to 2 places, like the per-person prices.
                Call subDataItemSet(c_list_col.tanka, c_list.row_start_footer + 3, dblAverage)
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
             System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' This setter and the next let subclasses change one filter value after subSetCondition
    ''' without restating the rest.
    ''' </summary>
    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As e_zanshoku)
        pri_srtCdtn.intZanshoku = prm_intZanshoku
    End Sub
    Protected Sub subSetCdtnTanka(ByVal prm_blnTanka As Boolean)
        pri_srtCdtn.blnTanka = prm_blnTanka
    End Sub
End Class
