' Fills a worksheet named Sheet1 with per-menu output records, six groups side by side per page,
' on top of the layout and helpers inherited from clsHPrintShikomi2. The constructor pushes this
' layout's header column positions and sheet name into inherited fields. subOvrMakeWkTbl only
' delegates to the base class. subOvrDataCompSum folds the amounts of matching groups into one
' group and flags the folded items with blnSum. subOvrOutputData2 then writes each record page by
' page, leaving flagged items without name or amounts. Each method catches
' clsShard.ThrowException, appends its own type and name to the route with subAddKeiro and
' rethrows; other exceptions are wrapped into that type.
Imports System.Reflection
Public Class clsHPrintShikomi3
    Inherits clsHPrintShikomi2
    Private Enum c_list21
        row_start_header = 3
        row_start_m_header_sks = 6
        row_start_item = 8
    End Enum
    ''' <summary>
    ''' Column offsets inside one six-column group block; the group's real column is offset + 6 *
    ''' (group index - 1). ryo_nm and shn_nm share column 1, because dish names and item names go in
    ''' the same column on different rows.
    ''' </summary>
    Private Enum c_list21_col
        ryo_nm = 1
        shn_nm = 1
        shs1_kasyoku = 4
        shs1_tsiyou = 5
        shs1_tsiyou_tani = 6
    End Enum
    ''' <summary>
    ''' Header column positions for this layout. col_max 36 is six groups of six columns each.
    ''' </summary>
    Private Enum c_list21_header_col
        title = 10
        shisetsu = 2
        kondate = 2
        koneda = 8
        print_date = 31
        ouin = 29
        ouin_offx = 5
        ouin_offy = 0
        col_max = 36
    End Enum
    ''' <summary>
    ''' Column offsets for the time-division row; start_syokusu and start_tshiyouryou also get the 6
    ''' * (group - 1) offset.
    ''' </summary>
    Private Enum c_list21_m_header_col
        start_syokusyu = 1
        start_timekbn = 2
        start_syokusu = 3
        start_kasyokuryou = 4
        start_tshiyouryou = 5
    End Enum
    ''' <summary>
    ''' Passed to subNewPage for every page after the first, and also stored in the inherited
    ''' sheet-name field.
    ''' </summary>
    Private Const pri_cSheetNm As String = "Sheet1"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New( _
        ByVal prm_form As frmBasePrintOrg _
        )
        ' The base constructor runs first, so the assignments below override whatever column
        ' values it sets.
        MyBase.New( _
            prm_form _
        )
        ' Copies this layout's header columns into the inherited pro_ fields, which the inherited
        ' header logic reads.
        pro_intCol_title = c_list21_header_col.title
        pro_intCol_shisetsu = c_list21_header_col.shisetsu
        pro_intCol_kondate = c_list21_header_col.kondate
        pro_intCol_koneda = c_list21_header_col.koneda
        pro_intCol_print_date = c_list21_header_col.print_date
        pro_intCol_ouin = c_list21_header_col.ouin
        pro_intCol_ouin_offx = c_list21_header_col.ouin_offx
        pro_intCol_ouin_offy = c_list21_header_col.ouin_offy
        pro_intCol_max = c_list21_header_col.col_max
        pro_strSheetNm = pri_cSheetNm
    End Sub


    '****************************************
    ' * 関数名       subOvrMakeWkTbl
    ' * スーパークラスのメソッドをオーバーライド
    ' ****************************************
    Protected Overrides Sub subOvrMakeWkTbl( _
                ByVal prm_WkSumTblName As String, _
                ByVal prm_hachu_grp_no As Integer, _
                ByVal prm_term_from As String, _
                ByVal prm_term_to As String, _
                ByVal prm_kon_eda As Integer, _
                ByVal prm_blnSum As Boolean _
            )
        ' Adds nothing to the base work-table step; it only records this override in the exception
        ' route.
        Try
            'スーパークラスのメソッドの呼び出し
            Call MyBase.subOvrMakeWkTbl(prm_WkSumTblName, prm_hachu_grp_no, prm_term_from, prm_term_to, prm_kon_eda, prm_blnSum)
        Catch ex As clsShard.ThrowException
            ' Appends this class and method to the route already carried by the exception, then
            ' rethrows the same exception object.
            ex.subAddKeiro( _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name _
                )
            Throw
        Catch ex As Exception
            ' Wraps any other exception, keeping it as the inner exception, so callers only need
            ' to handle clsShard.ThrowException.
            Throw New clsShard.ThrowException( _
                    ex.Message(), ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try

    End Sub
    '****************************************
    ' * 機能        2014/08/25 項目追加（副菜/献立実施表(一般))
    ' ****************************************
    Protected Overrides Sub subOvrOutputData2( _
            ByVal prm_strOutput As clsHPrintShikomi2_3.strOutPut _
        )
        '個数
        Dim strKosu As String
        ' Writes every output record k to the sheet. Its groups are split into pages of six. Each
        ' page gets the menu name and group names, then one block per meal division 1 to 7 that
        ' has rows. A block has a time row with counts and labels, followed by dish and item rows.
        ' The row cursor intSyokusyu moves down through the page as rows are written.
        Dim intKosu As Integer

        Dim intKbn As Integer
        Dim intSyokusu As Integer
        Dim intTimeOut As Integer
        Dim intRow As Integer
        Dim intRowHead As Integer
        Dim intPage As Integer
        Dim intShokushuCnt As Integer
        Dim intStartRow As Integer

        Dim intShonyu As Integer
        Dim intShokusu As Integer
        Dim strKbn As String
        Dim strKosuDisp As String

        Dim intHojiSyokusu As Integer
        Dim intHaniStart As Integer
        Dim intHaniEnd As Integer
        Dim intMaxRowCnt As Integer

        Dim strKondateKey As String

        Dim intSyokusyu As Integer
        Dim intSyokusyuMax As Integer
        Dim intIndex As Integer
        Dim intBaikaCnt As Integer
        Dim intShnMax As Integer
        Dim intAddRow As Integer

        Dim strHead As String
        Dim blnExistLine As Boolean
        Dim intLoopMAx As Integer
        Dim k As Integer
        Try

            intIndex = 0
            intRowHead = 0
            intTimeOut = 0
            intSyokusyu = 0
            intShonyu = 0
            intMaxRowCnt = 0
            intKosu = 0
            intShokusu = 0
            strKosu = ""
            strKbn = ""
            blnExistLine = False
            intLoopMAx = 0
            intSyokusyuMax = 0
            intRow = 0
            ' intStartRow is the row just above the first data row. The cursor is incremented
            ' before each write, so data starts at row 8.
            intStartRow = 7
            intHojiSyokusu = 0
            intShokushuCnt = 0
            strKondateKey = ""
            ' strKosu keeps its "" value until a meal division section is written. The item rows
            ' check it before writing usage and unit.
            strKosuDisp = "0"


            ' Records are read from index 1 up, so element 0 of strOutPutData is never printed.
            For k = 1 To UBound(prm_strOutput.strOutPutData)

                intShokushuCnt = pro_srtKonSyokushu(k).intShokushuCnt
                ' Ceiling of the group count divided by 6. For example, 14 groups give 2 + 1 = 3
                ' pages, and 0 groups give no pages, so that record prints nothing.
                intLoopMAx = (intShokushuCnt \ 6) + If(intShokushuCnt Mod 6 > 0, 1, 0)

                For intPage = 0 To intLoopMAx - 1

                    ' intRow counts pages across all records. Only the first page uses the sheet
                    ' as it stands; every later page is started with subNewPage.
                    intRow += 1
                    If intRow > 1 Then
                        Call subNewPage(pri_cSheetNm)
                    End If

                    Call subPageFormat(prm_strOutput.strOutPutData(k).intOutRow)

                    ' Index offset of this page's first group. Page 0 shows groups 1 to 6, and
                    ' page 1 shows groups 7 to 12.
                    intSyokusyuMax = 6 * intPage

                    ' Full pages hold 6 groups and the last page holds the rest. With 14 groups,
                    ' the third page holds 14 - 12 = 2.
                    If intPage < intLoopMAx - 1 Then
                        intHojiSyokusu = 6
                    Else
                        '最終行ならば最大行数－（6*行数-1)
                        intHojiSyokusu = intShokushuCnt - intSyokusyuMax
                    End If


                    intIndex = 0

                    '献立名
                    Call subDataItemSet(pro_intCol_kondate, 5, prm_strOutput.strOutPutData(k).strKonDate)

                    ' Group names go on row 6 at columns 1, 7, 13 and so on, one per six-column
                    ' block.
                    For intIndex = 1 To intHojiSyokusu
                        Call subDataItemSet(1 + ((intIndex - 1) * 6), 6, prm_strOutput.strOutPutData(k).strSyokusyuNm(intIndex + intSyokusyuMax))
                    Next
                    ' The cursor restarts at row 7 on every page, because each page is laid out
                    ' from the top of its own sheet area.
                    intSyokusyu = intStartRow
                    ' Meal divisions 1 to 7. A division is printed only if the intMaxRowCnt values
                    ' over all its display ranges and dishes add up to more than zero.
                    For intKbn = 1 To 7
                        intTimeOut = 0

                        For intHaniStart = 1 To pro_ChouriDispMax

                            ' The key combines the normalised menu date, the division and the
                            ' display range, for example "<date>-3-2" for division 3, range 2. It
                            ' looks up how many dish slots that range has.
                            strKondateKey = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(k).strKonDateNormal, intKbn, intHaniStart)

                            For intHaniEnd = 1 To pro_TimeRyoMax(strKondateKey)
                                intTimeOut += prm_strOutput.strOutPutData(k).strTimeInfo(intKbn, intHaniStart).intMaxRowCnt(intHaniEnd)
                            Next

                        Next


                        ' The section starts with one time row; the cursor moves to it here.
                        If intTimeOut > 0 Then
                            intSyokusyu += 1

                            '時間区分の表示設定
                            For intHaniStart = 1 To pro_ChouriDispMax
                                ' Only the first non-empty time name among the ranges is shown, in
                                ' column 2.
                                If prm_strOutput.strOutPutData(k).strTimeInfo(intKbn, intHaniStart).strTimeNm <> "" Then

                                    Call subDataItemSet(c_list21_m_header_col.start_timekbn, intSyokusyu, prm_strOutput.strOutPutData(k).strTimeInfo(intKbn, intHaniStart).strTimeNm)

                                    Exit For
                                End If
                            Next

                            '食数
                            For intSyokusu = 1 To intHojiSyokusu

                                ' Count column for this group: 3 for the first group, 9 for the
                                ' second, and so on.
                                intShonyu = c_list21_m_header_col.start_syokusu + (6 * (intSyokusu - 1))
                                intKosu = 0


                                ' Takes the first positive meal count found over ranges and
                                ' dishes, searched in order. If none is found, the count stays 0
                                ' and shows as "0食".
                                For intHaniStart = 1 To pro_ChouriDispMax
                                    strKondateKey = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(k).strKonDateNormal, intKbn, intHaniStart)
                                    For intHaniEnd = 1 To pro_TimeRyoMax(strKondateKey)
                                        If prm_strOutput.strOutPutData(k).strTimeInfo(intKbn, intHaniStart).strRyouri(intHaniEnd).intSyokusu(intSyokusu + intSyokusyuMax) > 0 Then
                                            intKosu = prm_strOutput.strOutPutData(k).strTimeInfo(intKbn, intHaniStart).strRyouri(intHaniEnd).intSyokusu(intSyokusu + intSyokusyuMax)
                                            Exit For
                                        End If
                                    Next
                                    If intKosu > 0 Then
                                        Exit For
                                    End If
                                Next
                                strKosu = intKosu.ToString & "食"

                                strKosuDisp = strKosu

                                ' When the facility's count basis is per dish, the time row shows
                                ' no count. The per-dish counts are then printed on the dish rows
                                ' instead.
                                If pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo, 1, "") = clsEnum.e_kijun_shokusuu.ryouri Then
                                    strKosuDisp = ""
                                End If

                                Call subDataItemSet(intShonyu, intSyokusyu, strKosuDisp)
                                Call subCellAlignHzn(intShonyu, intSyokusyu, intShonyu, intSyokusyu, clsEnum.e_alm_hzn.right)

                                intShonyu += 1
                                ' The next column gets the per-person label and the one after it
                                ' the usage label, merged across two columns to cover usage and
                                ' unit.
                                Call subDataItemSet(intShonyu, intSyokusyu, pro_cMH_Kasyokuryou)
                                Call subSetColumnFit(intShonyu, intSyokusyu)

                                intShonyu += 1
                                Call subDataItemSet(intShonyu, intSyokusyu, pro_cMH_TShiyouryou)
                                Call subCellAlignHzn(intShonyu, intSyokusyu, intShonyu, intSyokusyu, clsEnum.e_alm_hzn.center)
                                Call subMergeCells(intShonyu, intSyokusyu, intShonyu + 1, intSyokusyu)

                            Next

                            'フォント設定
                            Call subSetFont(1, intSyokusyu, pro_intCol_max, intSyokusyu, , 11)

                            ' After the whole row is set to size 11, only the usage label cells
                            ' are set to size 10.
                            For intSyokusu = 1 To intHojiSyokusu
                                intShonyu = c_list21_m_header_col.start_tshiyouryou + (6 * (intSyokusu - 1))

                                Call subSetFont(intShonyu, intSyokusyu, intShonyu, intSyokusyu, , 10)

                            Next

                            '行高の設定
                            Call subSetRowHeight(intSyokusyu, 15)
                            '罫線(ページごとに行う)
                            Call subSetLineBottom(1, pro_intCol_max, intSyokusyu)

                            '食事区分
                            For intHaniStart = 1 To pro_ChouriDispMax

                                strKondateKey = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(k).strKonDateNormal, intKbn, intHaniStart)

                                For intHaniEnd = 1 To pro_TimeRyoMax(strKondateKey)
                                    ' Each dish slot takes intMaxRowCnt rows. Every group's block
                                    ' in the slot is padded to that height so the groups line up
                                    ' side by side.
                                    Dim srtTimeInfo(,) As clsHPrintShikomi2_3.strOutPut3 = prm_strOutput.strOutPutData(k).strTimeInfo

                                    intMaxRowCnt = srtTimeInfo(intKbn, intHaniStart).intMaxRowCnt(intHaniEnd)

                                    Dim strSyokusyu() As clsHPrintShikomi2_3.strOutPut5 = srtTimeInfo(intKbn, intHaniStart).strRyouri(intHaniEnd).strSyokusyu

                                    blnExistLine = False

                                    For intSyokusu = 1 To intHojiSyokusu
                                        Dim syokusyuIdx As Integer = intSyokusu + intSyokusyuMax

                                        ' Groups without data write nothing here, but they still
                                        ' pass through the padding below.
                                        If strSyokusyu(syokusyuIdx).blnExist = True Then

                                            For intBaikaCnt = 1 To UBound(strSyokusyu(syokusyuIdx).strShn)
                                                ' Dish-level cells are written only once, with the
                                                ' first item. The first group with data opens a new
                                                ' row and records it in intRowHead. Later groups
                                                ' jump back to that row so their dishes sit on the
                                                ' same line.
                                                If intBaikaCnt = 1 Then     '最初の1つ目のみ処理する
                                                    If blnExistLine = False Then
                                                        intSyokusyu += 1
                                                        intRowHead = intSyokusyu
                                                        blnExistLine = True
                                                    Else
                                                        intSyokusyu = intRowHead
                                                    End If


                                                    '料理名
                                                    intShonyu = c_list21_col.ryo_nm + (6 * (intSyokusu - 1))
                                                    ' The dish name covers three columns of the group
                                                    ' block, and subSetColumnFit keeps the text from
                                                    ' being cut off.
                                                    Call subDataItemSet(intShonyu, intSyokusyu, strSyokusyu(syokusyuIdx).strRyouriNm)
                                                    '料理名 3コマ分
                                                    Call subMergeCells(intShonyu, intSyokusyu, intShonyu + 3 - 1, intSyokusyu)
                                                    '文字を省略しない
                                                    Call subSetColumnFit(intShonyu, intSyokusyu)

                                                    '食数
                                                    intShonyu = c_list21_col.shs1_kasyoku + (6 * (intSyokusu - 1))
                                                    intShokusu = strSyokusyu(syokusyuIdx).intSyokusu
                                                    ' The count is left blank when the first item was
                                                    ' folded into another group by subOvrDataCompSum.
                                                    If strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).blnSum = False Then
                                                        strKbn = intShokusu.ToString & "食"
                                                    Else
                                                        strKbn = ""
                                                    End If
                                                    Call subDataItemSet(intShonyu, intSyokusyu, strKbn)
                                                    Call subCellAlignHzn(intShonyu, intSyokusyu, intShonyu, intSyokusyu, clsEnum.e_alm_hzn.right)

                                                End If

                                                '品名
                                                intSyokusyu += 1
                                                ' Each item takes its own row below the dish row.
                                                ' Folded items (blnSum) get an empty row, so the
                                                ' layout keeps its height.
                                                If strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).blnSum = False Then
                                                    If strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).strSyokuhinNm <> "" Then
                                                        '商品名の前に全角空白
                                                        strHead = "　"
                                                        ' Items are indented with a full-width space. The
                                                        ' allergy mark replaces that space only when the
                                                        ' print condition asks for marks and the item is
                                                        ' flagged.
                                                        If pro_srtCdtn.blnAlrMark = True And strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).blnAlrFlg = True Then
                                                            strHead = clsShard.pub_strAryMark
                                                        End If


                                                        intShonyu = c_list21_col.ryo_nm + (6 * (intSyokusu - 1))
                                                        Call subDataItemSet(intShonyu, intSyokusyu, strHead & strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).strSyokuhinNm)
                                                        Call subMergeCells(intShonyu, intSyokusyu, intShonyu + 3 - 1, intSyokusyu)
                                                        Call subSetColumnFit(intShonyu, intSyokusyu)
                                                    End If

                                                    '1/1人分
                                                    intShonyu = c_list21_col.shs1_kasyoku + (6 * (intSyokusu - 1))
                                                    Call subDataItemSet(intShonyu, intSyokusyu, strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).dblHitoriBun)

                                                    If strKosu <> "" Then
                                                        intShonyu = c_list21_col.shs1_tsiyou + (6 * (intSyokusu - 1))
                                                        ' Usage is converted to Double before it is written
                                                        ' to the cell.
                                                        Call subDataItemSet(intShonyu, intSyokusyu, CDbl(strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).decSiyoryo))
                                                        intShonyu = c_list21_col.shs1_tsiyou_tani + (6 * (intSyokusu - 1))
                                                        Call subDataItemSet(intShonyu, intSyokusyu, strSyokusyu(syokusyuIdx).strShn(intBaikaCnt).strTani)
                                                    End If
                                                End If

                                            Next

                                        End If

                                        ' Pads the block to intMaxRowCnt rows. For example, with 3
                                        ' items and intMaxRowCnt 6, the dish row and items use 4
                                        ' rows and the loop runs from 5 to 6, adding 2 more, so
                                        ' the block ends 6 rows below where it started.
                                        intShnMax = UBound(strSyokusyu(syokusyuIdx).strShn)
                                        If intShnMax > 0 Then
                                            intShnMax += 2
                                            For intAddRow = intShnMax To intMaxRowCnt
                                                intSyokusyu += 1
                                            Next
                                        End If

                                    Next

                                    ' If no group had data in this slot, the slot's full height is
                                    ' skipped as blank rows, so the next slot starts at the same
                                    ' depth as on a filled page.
                                    If blnExistLine = False Then
                                        '品名が全てなしの場合
                                        intSyokusyu += srtTimeInfo(intKbn, intHaniStart).intMaxRowCnt(intHaniEnd)
                                    End If
                                    '罫線(ページごとに行う)
                                    Call subSetLineBottom(1, pro_intCol_max, intSyokusyu)

                                Next
                            Next
                        End If

                    Next

                    ' Template rows past the printed data are deleted. With intOutRow 40, rows 48 to
                    ' 65 are removed (the second argument is the last row), and the bottom border goes under row 47. Values
                    ' outside 1 to 56 leave the rows in place.
                    If prm_strOutput.strOutPutData(k).intOutRow > 0 And prm_strOutput.strOutPutData(k).intOutRow < 57 Then
                        Call subRowDelete((prm_strOutput.strOutPutData(k).intOutRow) + intStartRow + 1, 57 + intStartRow + 1)

                        Call subSetLineBottom(1, pro_intCol_max, prm_strOutput.strOutPutData(k).intOutRow + intStartRow)
                    End If

                    '縦線
                    Call subNewPageLine(7, pro_intCol_max, 57, prm_strOutput.strOutPutData(k).intOutRow)

                    ' A False result stops all remaining pages and records, and returns without
                    ' raising an error.
                    If fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If
                Next

            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
                    MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    MethodInfo.GetCurrentMethod.Name _
                )
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message(), ex, _
                    MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    MethodInfo.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' Merges groups whose dish data match. Elements n+1 to 2n of strSyokusyu are compared with
    ''' each other, and each match moves the amounts of element i1-n into element i2-n, where n is
    ''' prm_intSyokusyuCnt. The outer index runs downward, so chained matches add up in the lowest
    ''' matching group.
    ''' </summary>
    Protected Overrides Sub subOvrDataCompSum( _
            ByVal prm_SyokusyuNm() As String, _
            ByVal prm_intSyokusyuCnt As Integer, _
            ByRef prm_Output4 As clsHPrintShikomi2_3.strOutPut4 _
        )
        Dim intRet As Integer
        Dim intSyokusyu1 As Integer
        Dim intSyokusyu2 As Integer
        Dim intCnt As Integer

        '一覧表側で生成した場合
        Try

            intRet = 0

            '表示されている大分類をさがす　＊（＊）
            For intSyokusyu1 = prm_intSyokusyuCnt * 2 To prm_intSyokusyuCnt + 1 Step -1
                ' Each upper element is compared only with the elements above n and below it. With
                ' n = 3, element 6 is checked against 4 and 5, element 5 against 4, and element 4
                ' against none.
                For intSyokusyu2 = prm_intSyokusyuCnt + 1 To intSyokusyu1 - 1

                    ' Only a result of 1 counts as a match; any other value leaves both groups as
                    ' they are.
                    intRet = fncCompRyoriCommon(prm_Output4.strSyokusyu(intSyokusyu1), prm_Output4.strSyokusyu(intSyokusyu2))

                    ' Worked case for n = 3 where 6 matches 5 and 5 matches 4. First group 3 is
                    ' folded into group 2, then group 2, which already includes group 3's amounts,
                    ' is folded into group 1.
                    If intRet = 1 Then
                        '集計された
                        '料理名
                        prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).strRyouriNm = "※" & prm_SyokusyuNm(intSyokusyu2 - prm_intSyokusyuCnt)

                        With prm_Output4.strSyokusyu(intSyokusyu2 - prm_intSyokusyuCnt)
                            ' The folded group's meal count is added to the target group and then
                            ' set to 0, so the total is counted only once.
                            .intSyokusu = .intSyokusu + prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).intSyokusu
                        End With

                        prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).intSyokusu = 0

                        ' Items are paired by position, so item i of the folded group is added to
                        ' item i of the target group.
                        For intCnt = 1 To UBound(prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).strShn)

                            With prm_Output4.strSyokusyu(intSyokusyu2 - prm_intSyokusyuCnt).strShn(intCnt)
                                .decSiyoryo = .decSiyoryo + prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).strShn(intCnt).decSiyoryo
                            End With
                            ' blnSum makes subOvrOutputData2 print no count, name or amounts for
                            ' this item.
                            prm_Output4.strSyokusyu(intSyokusyu1 - prm_intSyokusyuCnt).strShn(intCnt).blnSum = True


                        Next

                        ' Only the first match (the lowest index) is used for each element.
                        Exit For
                    End If
                Next
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
                    MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    MethodInfo.GetCurrentMethod.Name _
                )
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message(), ex, _
                    MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    MethodInfo.GetCurrentMethod.Name())
        End Try

    End Sub

End Class
