' Builds a printed daily menu sheet. For each menu date it lists time-division headings, dishes
' and foods with per-person grams, unit amounts, allergy marks and nutrient values, plus a
' subtotal per time division. subSetCondition stores the search conditions, which
' fncOvrGetDataTable turns into a query and subOvrHeadItemSet prints in the header. subOvrDataSet
' walks the rows in order and collects one day's entries in pri_ListPrintInfo while counting rows
' per time division. subPageFormat then sizes the sheet's upper section (divisions 1, 3, 5) and
' lower section (2, 4, 6, 7), and subOutputData and subOutputListData write the day before the
' next page starts; pro_intRowCnt carries the current sheet row between these writers.
Option Explicit On

Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7

''' <summary>
''' Lays each day out as three 14-column blocks side by side, each split into an upper and a lower
''' section, so several time divisions share one page.
''' </summary>
Public Class clsHPrintKondate
    Inherits clsBasePrint

    '''=========================================================================
    '''<summary>印刷共通関数クラス</summary>
    '''=========================================================================
    Protected pro_clsHPrintFunc As clsHPrintFunc

#Region "Enum定義"

    ''' <summary>データ区分</summary>
    Private Enum c_data_kbn As Integer
        ''' <summary>
        ''' tmk marks a time-division heading, ryo a dish and shn a food item. The value decides how
        ''' subOutputListData labels, places and advances rows for each entry.
        ''' </summary>
        tmk = 1
        ryo
        shn
    End Enum

    ''' <summary>一覧の行開始位置</summary>
    Private Enum c_list
        row_start_header = 1         '行開始位置(食種)
        row_start_header_m = 6      '行開始位置(複数人)
        ''' <summary>
        ''' Row 8 is the first detail row of the upper section. fncOvrInitBefore passes the same 8,
        ''' and subOutputListData resets pro_intRowCnt to a literal 8 for each upper division.
        ''' </summary>
        row_start_item = 8
        ''' <summary>
        ''' Each section of the template holds three detail rows. subPageFormat inserts rows only
        ''' beyond this count, and the section heights it returns are never below it.
        ''' </summary>
        row_max = 3        '１日の１食の最大行数
        col_max = 41        '列数
        section_span = 7      '朝昼夕(夕夜)縦の間
    End Enum

    ''' <summary>一覧の列開始位置</summary>
    Private Enum c_list_col
        ryo_nm = 1          '料理名
        tani = 6            '単位
        hitorig = 7         '一人分量（ｇ）
        eiyo_start = 8
        eiyo_interval = 1
        ''' <summary>
        ''' Each time-division block is 14 columns wide and block n starts at offset n*14. Names sit
        ''' at n*14+1, units at n*14+6, grams at n*14+7 and nutrients from n*14+8; e.g. block 2 puts
        ''' its first nutrient in column 36.
        ''' </summary>
        time_interval = 14
    End Enum

    ''' <summary>ヘッダー項目のセル位置</summary>
    Private Enum c_header_col
        ''' <summary>
        ''' konday shares column 1 with shisetsu but is written on row 3 by subOutputData, while the
        ''' facility name goes on row 2.
        ''' </summary>
        title = 12
        shisetsu = 1
        konday = 1
        shurui = 8
        shokushu = 11
        sel = 18
        print_date = 41
        ouin = 33
    End Enum


#End Region

#Region "構造体定義"

    ''' <summary>献立日の表示項目</summary>
    Private Structure srtPrintInfo
        ''' <summary>
        ''' Which fields are filled depends on intKbn. Headings carry only the name and time
        ''' division, dishes add intRyoNo, and foods add grams, unit text, food key, heat-loss and
        ''' allergy flags.
        ''' </summary>
        Dim intKbn As c_data_kbn
        Dim strKonNm As String
        Dim blnAlrFlg As Boolean
        Dim dblHitoriBunG As Double
        ''' <summary>
        ''' Set only when the row's unit code is above 0. Otherwise it stays Nothing and intTaniCd
        ''' stays 0, which makes subOutputListData skip the unit cell.
        ''' </summary>
        Dim strHitoriBun As String
        Dim intTaniCd As Integer
        Dim shnKey As srtShnKey
        Dim blnNetsuFlg As Boolean
        Dim intTimeKbn As Integer
        Dim intRyoNo As Integer
    End Structure

    ''' <summary>検索項目</summary>
    Private Structure srtCdtn
        ''' <summary>
        ''' Filled by subSetCondition and read by the data query, the header and the subtotal
        ''' nutrient lookup.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        ''' <summary>
        ''' An array of exactly three elements makes subPageFormat remove the lower section rows and
        ''' return a lower height of 0.
        ''' </summary>
        Dim intTimeKbn() As Integer
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
        Dim blnAlrMark As Boolean
    End Structure
#End Region

#Region "public変数"
#End Region

#Region "private変数"
    ''' <summary>
    ''' Must be filled through subSetCondition before printing starts, since the query, the header
    ''' and subPageFormat all read it.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Holds the entries of one 献立日 only. subOvrDataSet appends them in row order and clears the
    ''' list when the date changes after output, and subOutputListData reads them back in the same
    ''' order.
    ''' </summary>
    Private pri_ListPrintInfo As New ArrayList
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' The helper is created with this instance and is used by fncOvrGetDataTable to build the
        ' WHERE clause.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        ' Runs once here, so whatever it prepares is in place before the header, the cell formats
        ' and the nutrient values are written.
        Call subGetEiyoInfoRyaku()

    End Sub
#End Region

#Region "public関数"
    ''' <summary>
    ''' 検索条件セット処理
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_intShokushuNo"></param>
    ''' <param name="prm_strShokushuNm"></param>
    ''' <param name="prm_intSelNo"></param>
    ''' <param name="prm_strSelNm"></param>
    ''' <param name="prm_intTimeKbn"></param>
    ''' <param name="prm_intKonKind"></param>
    ''' <param name="prm_strKonKindNm"></param>
    ''' <param name="prm_blnAlrMark"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                                   ByVal prm_strShisetsuNm As String, _
                                   ByVal prm_strDateS As String, _
                                   ByVal prm_strDateE As String, _
                                   ByVal prm_intShokushuNo As Integer, _
                                   ByVal prm_strShokushuNm As String, _
                                   ByVal prm_intSelNo As Integer, _
                                   ByVal prm_strSelNm As String, _
                                   ByVal prm_intTimeKbn() As Integer, _
                                   ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                                   ByVal prm_strKonKindNm As String, _
                                   ByVal prm_blnAlrMark As Boolean)

        ' Values are stored as given without checks; the names are later printed in the header
        ' exactly as passed.
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm
        ' The array reference is kept, not copied, so its Length at print time decides whether the
        ' lower section is dropped.
        pri_srtCdtn.intTimeKbn = prm_intTimeKbn
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        pri_srtCdtn.blnAlrMark = prm_blnAlrMark

    End Sub
#End Region

#Region "protected Override関数"
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Sets the detail start row to 8, matching c_list.row_start_item and the row that
        ' subOutputListData resets to for upper divisions.
        Try
            '開始行位置設定
            subSetRowStart(8)
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this type and method name added to its route and is rethrown.
            ' Any other exception is wrapped into a ThrowException here once; every method in this
            ' class repeats the pattern.
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try
    End Function

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim dataKind As clsEnum.e_data_kind
        Dim strWhere As String
        Dim strTableNm As String

        Try
            ' Actual (jisseki) menus read the p_Print2_jsk data kind, and every other menu kind
            ' reads p_Print2_yti.
            dataKind = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print2_jsk, _
                                 clsEnum.e_data_kind.p_Print2_yti), clsEnum.e_data_kind)

            ' The table name is built from the menu kind's entry in pro_strKonKind, so the WHERE
            ' clause and the lot filter below both use the same table prefix.
            strTableNm = "T_献立" & pro_strKonKind(CType(pri_srtCdtn.intKonKind, Integer)) & "食品"


            strWhere = pro_clsHPrintFunc.fncGetSqlWhere(strTableNm, pri_srtCdtn.srtShisetsu.intNo, _
                                                         pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                                         pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, _
                                                         pri_srtCdtn.intTimeKbn)

            ' Only planned (yotei) menus are limited to rows with lot number 0; other kinds get no
            ' lot filter.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                strWhere = strWhere & " AND (" & strTableNm & ".ロット番号 = 0)" & Environment.NewLine
            End If

            ' subOvrDataSet treats any change of 献立日, 時間区分 or 料理番号 between consecutive rows as a
            ' new group. The rows must therefore arrive grouped by those columns, or a day or a
            ' dish is split.
            Return pro_clsDb.fncGetTblData(dataKind, "", strWhere, "", "", "")

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Function

    ''' <summary>
    ''' 帳票上部の設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim rowIdx As Integer
        Dim intCellStart As Integer

        Try
            rowIdx = 0
            intCellStart = 0

            ' Row 1 gets the title and ouin, row 2 the facility, and row 3 the print date, menu
            ' kind name, job type and selection name.
            rowIdx = 1
            'タイトル
            Call subHeadItemSetTitle(c_header_col.title, rowIdx, "")

            Call subHeadItemSetOuin(c_header_col.ouin, rowIdx)

            '施設
            rowIdx = rowIdx + 1
            Call subHeadItemSetItem(c_header_col.shisetsu, rowIdx, pri_srtCdtn.srtShisetsu.strNm)

            rowIdx = rowIdx + 1

            '作成日時
            Call subHeadItemSetPrintDate(c_header_col.print_date, rowIdx)

            Call subHeadItemSetItem(c_header_col.shurui, rowIdx, pri_srtCdtn.strKonKindNm)

            '職種
            Call subHeadItemSetItem(c_header_col.shokushu, rowIdx, pri_srtCdtn.srtShokushu.strNm)

            '献立表
            Call subHeadItemSetItem(c_header_col.sel, rowIdx, pri_srtCdtn.srtEda.strNm)

            ' Jumps from row 3 to row 6. The nutrient names on row 6 and units on row 7, both from
            ' column 8, are the block that subPageFormat copies into every time-division block and
            ' into row 13.
            rowIdx = rowIdx + 3

            Call subHeadItemSetEiyoNm(rowIdx, c_list_col.eiyo_start)
            rowIdx = rowIdx + 1
            Call subHeadItemSetEiyoTani(rowIdx, c_list_col.eiyo_start)


        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Sub

    ''' <summary>
    ''' DataTableのデータを一覧のデータと合わせる
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim row As DataRow
        Dim strPreDate As String
        Dim intPreTimeKbn As Integer
        Dim intPreRyoNo As Integer
        Dim printInfo As srtPrintInfo
        Dim strDate As String
        Dim intTimeKbn As Integer
        Dim intRyoNo As Integer

        Dim blnLineFlg As Boolean

        Dim lngMeisaiCntUp As Long
        Dim lngMeisaiCntDown As Long

        Dim lngRowCnt() As Long

        Try
            strPreDate = ""
            intPreTimeKbn = -1
            intPreRyoNo = -1
            printInfo = New srtPrintInfo()

            '時間区分ごとの行数カウント
            ReDim lngRowCnt(7)
            lngMeisaiCntUp = 0
            lngMeisaiCntDown = 0

            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                row = prm_dt.Rows(ii)

                ' Kept as text so a day change is detected by plain string inequality with the
                ' previous row.
                strDate = row.Item("献立日").ToString

                ' Both values are parsed from their text form, so a value that is not an integer
                ' raises and is wrapped by the catch below.
                intTimeKbn = Integer.Parse(CType(row.Item("時間区分"), String))
                intRyoNo = Integer.Parse(CType(row.Item("料理番号"), String))

                '日付、時間区分、料理名コードが違えば
                If strDate <> strPreDate _
                    Or intTimeKbn <> intPreTimeKbn _
                    Or intRyoNo <> intPreRyoNo Then

                    '前回と異なる日付なら
                    If strDate <> strPreDate Then
                        '１日の献立を出力するための改ページ処理
                        If strPreDate <> "" Then
                            '定時以外の最大行数を算出（その他欄の有無）
                            Call subPageFormat(lngRowCnt, lngMeisaiCntUp, lngMeisaiCntDown)

                            ' The gap flag is True only when the day has both time division 6 and
                            ' 7 entries, which are stacked in the third block's lower section.
                            blnLineFlg = False
                            If lngRowCnt(6) > 0 And lngRowCnt(7) > 0 Then blnLineFlg = True

                            ' Uses the previous date, because the current row already belongs to
                            ' the next day.
                            Call subOutputData(strPreDate, lngMeisaiCntUp, blnLineFlg, lngMeisaiCntDown)

                            ' Each day after the first starts on a new page of Sheet1.
                            Call subNewPage("Sheet1")
                        End If

                        intPreTimeKbn = -1
                        intPreRyoNo = -1
                        ' lngMeisaiCntDown is not reset here, because subPageFormat sets it to 0
                        ' before computing it.
                        lngMeisaiCntUp = 0
                        ' ReDim without Preserve gives a fresh array of eight zeros (indexes 0 to
                        ' 7), one slot per time-division value.
                        ReDim lngRowCnt(7)

                        ' Clearing after output keeps entries from the previous day out of the
                        ' next page.
                        pri_ListPrintInfo.Clear()
                    End If

                    '前回と異なる時間区分なら
                    If strDate <> strPreDate Or intTimeKbn <> intPreTimeKbn Then
                        '抽出する献立日を設定
                        printInfo = fncCreatePrintInfo(row.Item("時間区分名正式").ToString(), c_data_kbn.tmk)

                        '時間区分
                        printInfo.intTimeKbn = intTimeKbn
                        ' A heading entry is added once per time division per day, before its
                        ' first dish.
                        pri_ListPrintInfo.Add(printInfo)

                        '朝朝間食、夕夕間食なら
                        Select Case intTimeKbn
                            ' Headings of divisions 6 and 7 count two rows, because their name is
                            ' printed on its own row besides the subtotal row. Other headings
                            ' count one row, for the subtotal only, since their name is not
                            ' printed in the list.
                            Case 6, 7
                                lngRowCnt(intTimeKbn) = lngRowCnt(intTimeKbn) + 2

                            Case Else
                                lngRowCnt(intTimeKbn) = lngRowCnt(intTimeKbn) + 1
                        End Select

                    End If

                    ' A dish entry is added whenever the date, time division or dish number
                    ' changes, even when the dish number matches a dish in another division.
                    printInfo = fncCreatePrintInfo(row.Item("料理名").ToString(), c_data_kbn.ryo)

                    '時間区分
                    printInfo.intTimeKbn = intTimeKbn

                    '料理番号
                    printInfo.intRyoNo = intRyoNo
                    pri_ListPrintInfo.Add(printInfo)

                    ' Each dish name takes one row. Example: division 1 with two dishes of three
                    ' foods each counts 1 + 2 + 6 = 9 rows.
                    lngRowCnt(intTimeKbn) = lngRowCnt(intTimeKbn) + 1

                End If

                '食品
                printInfo = fncCreatePrintInfo(row.Item("呼び名").ToString(), c_data_kbn.shn)
                ' Grams are read for every food and used both as the printed amount and as the
                ' basis of the per-food nutrient calculation.
                printInfo.dblHitoriBunG = Double.Parse(CType(row.Item("一人分量g"), String))
                ' Only a unit code above 0 fills the unit text and code; otherwise both keep the
                ' defaults from fncCreatePrintInfo and the unit cell stays blank.
                If row.Item("一人分量単位") > 0 Then
                    ' The amount is parsed to Double and turned back into text before the unit
                    ' name is appended, so trailing zeros drop; e.g. 1.50 prints as 1.5.
                    printInfo.strHitoriBun = CType(Double.Parse(CType(row.Item("一人分量"), String)), String) & row.Item("一人分量単位名").ToString()
                    printInfo.intTaniCd = Integer.Parse(CType(row.Item("一人分量単位"), String))
                End If

                '食品コード
                printInfo.shnKey = fncCreateShnKey(row)

                '熱損耗フラグ
                printInfo.blnNetsuFlg = Boolean.Parse(CType(row.Item("熱損耗フラグ"), String))

                '#######################
                '### アレルギー対応　#####
                '#######################
                printInfo.blnAlrFlg = False
                ' The food is marked when either its own allergy flag or its compound-food allergy
                ' flag is 1. The mark is printed only when blnAlrMark was requested.
                If Integer.Parse(CType(row.Item("アレルギーフラグ"), String)) = 1 _
                    Or Integer.Parse(CType(row.Item("複合食品アレルギーフラグ"), String)) = 1 Then
                    printInfo.blnAlrFlg = True
                End If

                pri_ListPrintInfo.Add(printInfo)

                ' Each food takes one row in its time division's count.
                lngRowCnt(intTimeKbn) = lngRowCnt(intTimeKbn) + 1

                ' Stored after the row is handled, so the next row compares against it.
                strPreDate = strDate
                intPreTimeKbn = intTimeKbn
                intPreRyoNo = intRyoNo

                '################################################################
                '進捗バー更新
                If fncPrgrsBarCountUp() = False Then
                    ' When the progress counter returns False the method returns at once, and the
                    ' day being collected is not laid out or printed.
                    Exit Sub
                End If
            Next 'ループの最後

            '１日の献立を出力するための改ページ処理
            '定時以外の最大行数を算出（その他欄の有無）
            Call subPageFormat(lngRowCnt, lngMeisaiCntUp, lngMeisaiCntDown)

            ' After the loop, the last day collected is laid out and printed with the same steps
            ' as a day change.
            blnLineFlg = False
            If lngRowCnt(6) > 0 And lngRowCnt(7) > 0 Then blnLineFlg = True

            Call subOutputData(strPreDate, lngMeisaiCntUp, blnLineFlg, lngMeisaiCntDown)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Sub
#End Region

#Region "private関数"

    ''' <summary>
    ''' 印刷情報作成処理
    ''' </summary>
    ''' <param name="prm_strKonNm"></param>
    ''' <param name="prm_intKbn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncCreatePrintInfo(ByVal prm_strKonNm As String, _
                                     ByVal prm_intKbn As c_data_kbn) As srtPrintInfo

        Try

            ' All other fields keep their defaults (0, False, Nothing); e.g. intTaniCd 0 tells
            ' subOutputListData to skip the unit cell.
            Return New srtPrintInfo With {.intKbn = prm_intKbn, _
                                          .strKonNm = prm_strKonNm}

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try


    End Function

    ''' <summary>
    ''' 改ページ処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt() As Long, _
                              ByRef prm_RowCntUp As Long, _
                              ByRef prm_RowCntDown As Long)

        Dim lngCntTmp As Long

        Dim lngMeisaiCntDown As Long
        Dim intIdx As Integer

        Dim intLoopIdx As Integer

        Dim lngIdx As Long

        Try

            ' Stays 0 when exactly three time divisions are selected, since the lower height is
            ' only assigned otherwise.
            prm_RowCntDown = 0

            '罫線設定
            For intLoopIdx = 0 To 2
                ' For each of the three blocks, each nutrient column gets its decimal digits. The
                ' column is passed twice, with 8 and time_interval + 4 - 1 = 17 as the other
                ' bounds; e.g. nutrient 2 of block 1 is column 1*14 + 8 + 2 = 24.
                For intIdx = 0 To pro_intEiyoMax - 1
                    Call subCellFormat((intLoopIdx * c_list_col.time_interval) + c_list_col.eiyo_start + intIdx, _
                                       c_list_col.eiyo_start, _
                                       (intLoopIdx * c_list_col.time_interval) + c_list_col.eiyo_start + intIdx, _
                                       c_list_col.time_interval + 4 - 1, _
                                       pro_srtEiyoInfo(intIdx).deci_keta)

                Next intIdx

                ' Copies the nutrient name and unit block, columns 8 to 8 + pro_intEiyoMax - 1 on
                ' rows 6 and 7, to each block's upper header at row 6; block 0 copies onto itself.
                Call subDataCopyPaste(c_list_col.eiyo_start, _
                                      c_list_col.hitorig - 1, _
                                      c_list_col.eiyo_start + pro_intEiyoMax - 1, _
                                      c_list_col.hitorig, _
                                      (intLoopIdx * c_list_col.time_interval) + c_list_col.eiyo_start, _
                                      c_list_col.hitorig - 1, _
                                      False)

                ' Copies the same block to row time_interval - 1 = 13 of each block, as the lower
                ' section's header.
                Call subDataCopyPaste(c_list_col.eiyo_start, _
                                      c_list_col.hitorig - 1, _
                                      c_list_col.eiyo_start + pro_intEiyoMax - 1, _
                                      c_list_col.hitorig, _
                                      (intLoopIdx * c_list_col.time_interval) + c_list_col.eiyo_start, _
                                      c_list_col.time_interval - 1, _
                                      False)

            Next

            ' Exactly three selected time divisions remove the rows given to subRowDelete as 12
            ' and 17. The lower section is also not grown or sized below.
            If pri_srtCdtn.intTimeKbn.Length = 3 Then

                Call subRowDelete(12, 17)

            End If

            ' Upper height is the largest row count among divisions 1, 3 and 5, which share the
            ' upper rows of blocks 0, 1 and 2.
            lngCntTmp = CType(IIf(prm_RowCnt(1) > prm_RowCnt(3), prm_RowCnt(1), prm_RowCnt(3)), Long)
            lngCntTmp = CType(IIf(lngCntTmp > prm_RowCnt(5), lngCntTmp, prm_RowCnt(5)), Long)

            ' Lower height is the largest of divisions 2 and 4 and the third block, where 6 and 7
            ' are stacked with one extra gap row when 7 exists. E.g. counts 2=5, 4=4, 6=3, 7=4
            ' give max(5, 4, 3 + 5) = 8.
            lngMeisaiCntDown = CType(IIf(prm_RowCnt(2) > prm_RowCnt(4), prm_RowCnt(2), prm_RowCnt(4)), Long)

            lngMeisaiCntDown = CType(IIf(lngMeisaiCntDown > IIf(prm_RowCnt(6) > 0, prm_RowCnt(6), 0) _
                                                            + IIf(prm_RowCnt(7) > 0, prm_RowCnt(7) + 1, 0), lngMeisaiCntDown, _
                                                            IIf(prm_RowCnt(6) > 0, prm_RowCnt(6), 0) _
                                                            + IIf(prm_RowCnt(7) > 0, prm_RowCnt(7) + 1, 0)), Long)


            If pri_srtCdtn.intTimeKbn.Length <> 3 Then
                ' The template already has row_max rows, so the loop from 4 inserts one copied row
                ' per extra row; e.g. a height of 8 inserts 5 rows.
                If lngMeisaiCntDown > c_list.row_max Then
                    For lngIdx = 4 To lngMeisaiCntDown

                        ' The lower insert point lies row_start_item - 1 = 7 rows below the upper
                        ' one, which places it inside the lower section.
                        Call subRowInsertCopied(c_list.row_start_item - 1 _
                                                     + fncGetRowStart + 1, _
                                                c_list.row_start_item - 1 _
                                                     + fncGetRowStart + 2)

                    Next
                End If
            End If

            ' The upper section is grown after the lower one. Inserting upper rows first would
            ' push the lower section down, and the fixed offset used above would no longer point
            ' into it.
            If lngCntTmp > c_list.row_max Then
                For lngIdx = 4 To lngCntTmp

                    Call subRowInsertCopied(fncGetRowStart + 1, _
                                            fncGetRowStart + 2)

                Next
            End If

            ' Returned heights are never below row_max (3); they fix where subOutputListData
            ' starts the lower section and ends each section.
            prm_RowCntUp = CType(IIf(lngCntTmp > c_list.row_max, lngCntTmp, c_list.row_max), Long)
            If pri_srtCdtn.intTimeKbn.Length <> 3 Then
                prm_RowCntDown = CType(IIf(lngMeisaiCntDown > c_list.row_max, lngMeisaiCntDown, c_list.row_max), Long)
            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Sub

    ''' <summary>
    ''' データ出力処理
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <param name="prm_blnKeiSonotaFlg"></param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_strDate As String, _
                              ByVal prm_lngMeisaiCnt As Long, _
                              ByVal prm_blnKeiSonotaFlg As Boolean, _
                              ByVal prm_lngMeisaiCntDown As Long)

        ' The date is written to column 1 of row 3, formatted by pro_clsDate.fncGetYmdJp, before
        ' the list itself.
        Try
            'ヘッダー部の出力
            Call subDataItemSet(c_header_col.konday, _
                                3, _
                                pro_clsDate.fncGetYmdJp(prm_strDate, True, True), _
                                False, _
                                clsEnum.e_clr.none)

            Call subOutputListData(prm_strDate, _
                                   prm_lngMeisaiCnt, _
                                   prm_blnKeiSonotaFlg, _
                                   prm_lngMeisaiCntDown)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Sub

    ''' <summary>
    ''' 献立一覧出力処理
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <param name="prm_blnKeiSonotaFlg"></param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_strDate As String, _
                                  ByVal prm_lngMeisaiCnt As Long, _
                                  ByVal prm_blnKeiSonotaFlg As Boolean, _
                                  ByVal prm_lngMeisaiCntDown As Long)
        Dim strKonNm As String

        Dim intPreTimeKbn As Integer
        Dim intPreRyoNo As Integer
        Dim intSetCol As Integer
        Dim intColPos As Integer

        Dim strMark As String

        Dim eiyoSetData() As Double

        Dim idx As Integer

        Dim printInfo As srtPrintInfo

        Dim lngRowMax As Long 'NO193
        Dim OmitFlg As Boolean

        Try
            strKonNm = ""
            intPreTimeKbn = -1
            intPreRyoNo = -1

            intSetCol = 0
            intColPos = 0

            lngRowMax = 0

            ' True draws a bottom line under a subtotal; it is recomputed before every subtotal.
            OmitFlg = True

            For Each printInfo In pri_ListPrintInfo
                ' A heading first closes the previous division, then chooses the block and start
                ' row for the new one.
                Select Case printInfo.intKbn

                    Case c_data_kbn.tmk
                        '前回フラグが立っていたら小計とデータを出力して行開始位置をずらす
                        If intPreTimeKbn <> -1 Then
                            ' The previous division is closed with its subtotal on the current
                            ' row, using the previous block's columns because intColPos is not yet
                            ' updated. lngRowMax is the last row of that division's section: upper
                            ' ends at 8 + up - 1, lower at 8 + up + 4 + down - 1; e.g. up 9 and
                            ' down 8 end the lower section at row 28.
                            Select Case intPreTimeKbn
                                Case 1, 3, 5
                                    lngRowMax = prm_lngMeisaiCnt + c_list.row_start_item - 1

                                Case 2, 4, 6, 7
                                    lngRowMax = prm_lngMeisaiCntDown + prm_lngMeisaiCnt _
                                                                     + c_list.row_start_item - 1 _
                                                                     + 4
                            End Select

                            'NO193
                            If pro_intRowCnt = lngRowMax Then
                                ' A subtotal on the section's last row gets no bottom line. A
                                ' subtotal above empty rows gets one, closing the block.
                                OmitFlg = False
                            Else
                                OmitFlg = True
                            End If

                            Call subOutputListShoukeiData(prm_strDate, intPreTimeKbn, intColPos, OmitFlg)

                        End If

                        ' Divisions 1 and 2 go to block 0, 3 and 4 to block 1, and any other value
                        ' to block 2. When 6 and 7 both exist, 7 continues in block 2 two rows
                        ' below 6's subtotal: the subtotal row plus the gap row counted for 7 in
                        ' subPageFormat. This relies on 6 coming just before 7 in the list.
                        Select Case printInfo.intTimeKbn
                            Case 1, 2
                                intSetCol = 0

                            Case 3, 4
                                intSetCol = 1

                            Case Else
                                intSetCol = 2
                        End Select

                        '[4/5]ただし書き
                        If prm_blnKeiSonotaFlg = True And printInfo.intTimeKbn = 7 Then
                            '献立独自メモ欄では２行加算する
                            pro_intRowCnt = pro_intRowCnt + 2
                        Else
                            '先頭のオフセット
                            pro_intRowCnt = 8

                            '###########################
                            '##### 他時間区分行数加算
                            Select Case printInfo.intTimeKbn
                                Case 2, 4, 6, 7
                                    ' Lower divisions start below the upper section plus 4 rows
                                    ' for the lower header area; e.g. an upper height of 3 gives
                                    ' row 8 + 3 + 4 = 15.
                                    pro_intRowCnt = CInt(pro_intRowCnt + (prm_lngMeisaiCnt + 4))
                            End Select
                        End If

                        ' Dish markers restart with each division, so the first dish of a division
                        ' never gets a separator line.
                        intPreRyoNo = -1

                End Select

                '各カラム開始位置
                intColPos = (intSetCol * c_list_col.time_interval)

                ' A thin white top line is drawn above every dish except the first in its
                ' division, across all 14 columns of the block.
                If printInfo.intKbn = c_data_kbn.ryo And intPreRyoNo <> -1 Then

                    Call subSetLineTop(1 + intColPos, _
                                       intColPos + c_list_col.time_interval - 1, _
                                       pro_intRowCnt, _
                                       clsEnum.e_xl_border.xlThin, _
                                       clsEnum.e_xl_color.white, _
                                       True)
                End If

                Select Case printInfo.intKbn
                    Case c_data_kbn.tmk
                        ' Headings are wrapped in ＜＞ and dish names in 【】, so entry kinds can be
                        ' told apart in the single name column.
                        strKonNm = "＜" & printInfo.strKonNm & "＞"

                    Case c_data_kbn.ryo
                        strKonNm = "【" & printInfo.strKonNm & "】"

                    Case c_data_kbn.shn
                        ' Food names start with a full-width space, replaced by the allergy mark
                        ' when marks are requested and the food is flagged, so names stay aligned
                        ' either way.
                        strMark = "　"
                        If pri_srtCdtn.blnAlrMark And printInfo.blnAlrFlg Then
                            strMark = clsShard.pub_strAryMark
                        End If
                        strKonNm = strMark & printInfo.strKonNm

                End Select

                ' Headings of divisions other than 6 and 7 print no name and do not advance the
                ' row (see below). This matches the single subtotal row subOvrDataSet counts for
                ' them.
                If printInfo.intKbn <> c_data_kbn.tmk _
                                Or (printInfo.intTimeKbn = 6 Or printInfo.intTimeKbn = 7) Then
                    'タイトルは設定しない　 2014/05/07 NO40
                    Call subDataItemSet(c_list_col.ryo_nm + intColPos, _
                                       pro_intRowCnt, _
                                       strKonNm, _
                                       False, _
                                       clsEnum.e_clr.none)
                End If

                If printInfo.intKbn = c_data_kbn.shn Then
                    Call subDataItemSet(c_list_col.hitorig + intColPos, _
                                        pro_intRowCnt, _
                                        printInfo.dblHitoriBunG, _
                                        xlColor.Automatic)

                    ' The unit amount text is written only for foods whose unit code is above 0.
                    If printInfo.intTaniCd > 0 Then
                        Call subDataItemSet(c_list_col.tani + intColPos, _
                                            pro_intRowCnt, _
                                            printInfo.strHitoriBun, _
                                            False, _
                                            clsEnum.e_clr.none)
                    End If
                End If

                If printInfo.intKbn = c_data_kbn.shn Then

                    ' Starts empty; nutrient cells are written only when nutrient information
                    ' exists.
                    ReDim eiyoSetData(-1)

                    If Not pro_srtEiyoInfo Is Nothing Then

                        ' Per-food values come from the food key, the printed grams, the heat-loss
                        ' flag and the system's netu setting.
                        eiyoSetData = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, _
                                                              printInfo.shnKey.intGun, _
                                                              printInfo.shnKey.intCode, _
                                                              printInfo.shnKey.strEda, _
                                                              printInfo.dblHitoriBunG, _
                                                              printInfo.blnNetsuFlg, _
                                                              pro_sys_inf.netu)

                        ' Writes pro_intEiyoMax values from column 8 of the block, so the returned
                        ' array must hold at least that many entries.
                        For idx = 0 To pro_intEiyoMax - 1

                            Call subDataItemSet(intColPos + c_list_col.eiyo_start + idx, _
                                                pro_intRowCnt, _
                                                eiyoSetData(idx), _
                                                xlColor.Automatic)
                        Next

                    End If

                End If

                ' Markers are updated after the row is written, so the separator check above
                ' compares against the dish before.
                Select Case printInfo.intKbn
                    Case c_data_kbn.tmk
                        intPreTimeKbn = printInfo.intTimeKbn
                    Case c_data_kbn.ryo
                        intPreRyoNo = printInfo.intRyoNo
                End Select

                '[4/5]ただし書き、並び順
                If printInfo.intKbn <> c_data_kbn.tmk Or (printInfo.intTimeKbn = 6 Or printInfo.intTimeKbn = 7) Then
                    ' Only rows that printed something move the counter; hidden headings leave the
                    ' next entry on the same row.
                    pro_intRowCnt = pro_intRowCnt + 1
                End If
            Next

            ' The last division in the list is closed the same way, since no later heading
            ' triggers its subtotal.
            Select Case intPreTimeKbn
                Case 1, 3, 5
                    lngRowMax = prm_lngMeisaiCnt + c_list.row_start_item - 1

                Case 2, 4, 6, 7
                    lngRowMax = prm_lngMeisaiCntDown + prm_lngMeisaiCnt _
                                                     + c_list.row_start_item - 1 _
                                                     + 4
            End Select

            'NO193
            If pro_intRowCnt = lngRowMax Then
                OmitFlg = False
            Else
                OmitFlg = True
            End If


            Call subOutputListShoukeiData(prm_strDate, intPreTimeKbn, intColPos, OmitFlg)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try
    End Sub

    ''' <summary>
    ''' 小計の獲得からの出力処理
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_intTimeKbn"></param>
    ''' <param name="prm_intColPos"></param>
    ''' <remarks></remarks>
    Private Sub subOutputListShoukeiData(ByVal prm_strDate As String, _
                                         ByVal prm_intTimeKbn As Integer, _
                                         ByVal prm_intColPos As Integer, _
                                         ByVal prm_blnLineBottomFlg As Boolean)

        Dim dblHitoriBunG As Double
        Dim eiyoSetData() As Double
        Dim strKonNm As String
        Dim idx As Integer


        Try
            strKonNm = ""
            strKonNm = "小　計"


            Call subCellAlignHzn(c_list_col.ryo_nm + prm_intColPos, _
                                 pro_intRowCnt, _
                                 c_list_col.ryo_nm + prm_intColPos, _
                                 pro_intRowCnt, _
                                 clsEnum.e_alm_hzn.center)

            Call subDataItemSet(c_list_col.ryo_nm + prm_intColPos, _
                                pro_intRowCnt, _
                                strKonNm, _
                                False, _
                                clsEnum.e_clr.none)

            '栄養価獲得
            eiyoSetData = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, prm_intTimeKbn, pro_sys_inf.netu, , dblHitoriBunG)

            '小計の一人分量欄に合計値を出力
            Call subDataItemSet(c_list_col.hitorig + prm_intColPos, _
                               pro_intRowCnt, _
                               dblHitoriBunG, _
                               xlColor.Automatic)

            '栄養価データ出力
            For idx = 0 To pro_intEiyoMax - 1

                Call subDataItemSet(prm_intColPos + c_list_col.eiyo_start + idx, _
                                    pro_intRowCnt, _
                                    eiyoSetData(idx), _
                                    xlColor.Automatic)

            Next

            ' The top line separates the subtotal from the items above. pro_intRowCnt is not
            ' advanced here, so the caller's next heading either resets the row or steps 2 past
            ' it.
            Call subSetLineTop(1 + prm_intColPos, _
                               prm_intColPos + c_list_col.time_interval - 1, _
                               pro_intRowCnt, _
                               clsEnum.e_xl_border.xlThin, _
                               clsEnum.e_xl_color.white, _
                               False)

            ' The bottom line is drawn only when the caller found the subtotal short of the
            ' section's last row.
            If prm_blnLineBottomFlg = True Then
                Call subSetLineBottom(1 + prm_intColPos, _
                                   prm_intColPos + c_list_col.time_interval - 1, _
                                   pro_intRowCnt, _
                                   clsEnum.e_xl_border.xlThin, _
                                   clsEnum.e_xl_color.white, _
                                   True)
            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

    End Sub

    ''' <summary>
    ''' 小計の獲得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, _
                                ByVal prm_strDate As String, _
                                ByVal prm_intTimeKbn As Integer, _
                                ByVal prm_blnNetu As Boolean, _
                                Optional ByVal prm_intRyoNo As Integer = -1, _
                                Optional ByRef prm_hitoriBunG As Double = 0) As Double()
        ' Totals are looked up for the whole date and time division using the stored facility, job
        ' type, selection and menu kind. The dish number is -1 unless given, the summed grams come
        ' back through prm_hitoriBunG, and the values are then formatted per nutrient decimal
        ' digits.
        Try
            '####################################
            '## 栄養価取得
            '####################################

            fncGetEiyo = pro_clsCom.fncGetKonEiyokaSisetu(prm_strEiyoInfo, _
                                                          pri_srtCdtn.srtShisetsu.intNo, _
                                                          prm_intTimeKbn, _
                                                          pri_srtCdtn.srtShokushu.intNo, _
                                                          pri_srtCdtn.srtEda.intNo, _
                                                          prm_strDate, _
                                                          prm_intRyoNo, _
                                                          prm_blnNetu, _
                                                          prm_hitoriBunG, _
                                                          pri_srtCdtn.intKonKind)

            '小数点以下桁数ごとの栄養価データフォーマットする
            fncGetEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(fncGetEiyo, prm_strEiyoInfo)
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                              Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try
    End Function

#End Region

End Class
