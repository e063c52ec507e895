''' <summary>
''' Prints a list of the residents of one facility as of a given date, optionally narrowed by ward,
''' room and a set of resident codes, with five rows per resident. subSetCondition stores the
''' conditions in pro_srtCdtn, and the overridden base hooks read them: fncOvrInitBefore sets the
''' first data row to 7, fncOvrGetDataTable fetches and filters the residents, and subOvrHeadItemSet
''' fills the three header rows. subOvrDataSet has subPageFormat copy extra blocks when more than
''' nine residents are printed, writes each block through subOutputData, and then draws page-bottom
''' lines. Private helpers turn day flags, meal-time flags, notes and allergy names into display
''' strings. Each Try block appends its class and method name to a ThrowException before rethrowing.
''' </summary>
Public Class clsHPrintNyushosha
    Inherits clsBasePrint


    Protected pro_clsHPrintFunc As clsHPrintFunc

    '設定項目
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Holds the conditions copied in by subSetCondition; fncOvrGetDataTable, subOvrHeadItemSet and
    ''' subOvrDataSet read them, so they must be set before printing runs.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No           '施設
        Dim srtDate As CdtnSub_RangeDt   '対象期間
        ''' <summary>
        ''' Holds the ward number as text, converted from the Integer in subSetCondition and parsed
        ''' back with Integer.Parse in fncOvrGetDataTable, so it must stay a plain integer such as
        ''' "3"; strRoom follows the same round trip.
        ''' </summary>
        Dim strTou As String
        Dim strRoom As String
        ''' <summary>
        ''' An empty array prints every fetched resident and a non-empty one keeps only the listed
        ''' codes; it must not be Nothing, because fncOvrGetDataTable reads its Length.
        ''' </summary>
        Dim intKojinCode() As Integer       '生活者コード
        ''' <summary>
        ''' Only decides how subOvrDataSet numbers page-bottom rows: a preview counts every page as
        ''' 51 rows, a print counts pages after the first as 45.
        ''' </summary>
        Dim printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>
    ''' Copies the arguments without checking them; the code array is stored by reference, so later
    ''' changes the caller makes to its elements reach the filter.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer,
                               ByVal prm_strShisetsuNm As String,
                               ByVal prm_strDateS As String,
                               ByVal prm_intTouNo As Integer,
                               ByVal prm_intRoomNo As Integer,
                               ByVal prm_kojin_code() As Integer,
                               ByVal prm_printkind As clsEnum.e_print_kind
                               )

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        ' Only the start date is set; it serves both as the fetch date and as the header date, and
        ' fncConvDateFormat slices it as eight digits of year, month and day.
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.strTou = prm_intTouNo
        pro_srtCdtn.strRoom = prm_intRoomNo
        pro_srtCdtn.intKojinCode = prm_kojin_code

        pro_srtCdtn.printKind = prm_printkind
    End Sub

    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' Header column positions; shisetsu and taisyo_date share column 1 because they sit on rows 2
    ''' and 3.
    ''' </summary>
    Private Enum c_header_col
        title = 5
        shisetsu = 1
        taisyo_date = 1
        print_date = 13

        ouin = 11
        ouin_offx = 12

    End Enum

    ''' <summary>
    ''' Rows 7 through 51 on the first page give 45 data rows, that is nine resident blocks of five
    ''' rows each; row_max 51 is also the preview page height used in subOvrDataSet.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 7

        row_max = 51
        col_max = 13

        row_item_row_max = 45
        row_item_cnt_max = 9

    End Enum

    ''' <summary>
    ''' Values repeat because each resident block stacks several fields in one column on different
    ''' rows; id, tou, hurigana and simei all use column 1, on block rows 1, 2, 3 and 4.
    ''' </summary>
    Private Enum c_list_col
        id = 1 '個人情報_個人ID

        tou = 1 '棟名
        heya = 1 '部屋名
        simei = 1 '氏名

        hurigana = 1 'フリガナ
        birth = 2 '生年月日
        sex = 2 '性別
        nenrei = 3 '年齢

        shokusyu = 2 '食種
        shippei = 2 '疾患名
        keijo = 2 '調理形状名

        kyusyoku_youbi = 4 '給食曜日
        nyusho_kubun = 4 '入所区分
        kyusyoku_time = 5

        shushoku_asa = 6
        shushoku_asa_t = 6
        shushoku_hiru = 7
        shushoku_hiru_t = 7
        shushoku_yu = 8
        shushoku_yu_t = 8

        kyotu_tokki = 9 '共通特記事項
        allergy = 9 'アレルギー

        bikou = 13

    End Enum

    ''' <summary>
    ''' Sets the first data row to 7, which subOvrDataSet reads back through fncGetRowStart as the
    ''' start of the first resident block.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            Call subSetRowStart(c_list.row_start_item)

            Return True

        Catch ue As clsShard.ThrowException
            ' Known exceptions get this class and method name appended to their path and are
            ' rethrown; any other exception is wrapped in a new ThrowException that carries the
            ' same names.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try

            ' Ward and room pass through Integer.Parse here, so a value stored from an Integer,
            ' such as 2, round-trips as "2" and then 2.
            Dim dt As System.Data.DataTable = pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo,
                                  pro_srtCdtn.srtDate.strS,
                                  False, False, True,
                                  -1, 0, "", "",
                                  Integer.Parse(pro_srtCdtn.strTou), Integer.Parse(pro_srtCdtn.strRoom),
                                  0, 0,
                                  7,
                                  "", False, False)
            ' Only the residents whose codes the caller selected are printed; an empty list keeps every resident of the ward and room.
            For Each dr As System.Data.DataRow In dt.Select()
                ' dt.Select() returns the rows as a separate array, so removing rows from dt.Rows
                ' inside this loop does not disturb the enumeration; CInt raises an error on a
                ' null code, which surfaces as a ThrowException.
                If pro_srtCdtn.intKojinCode.Length > 0 AndAlso Array.IndexOf(pro_srtCdtn.intKojinCode, CInt(dr("個人情報_個人コード"))) < 0 Then dt.Rows.Remove(dr)
            Next
            Return dt
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' Row 1 carries the title at column 5 and the seal area at column 11 with offset 12,
            ' row 2 the facility name, and row 3 the target date followed by 現在 and the print date
            ' at column 13.
            Dim row As Integer = 1

            Call subHeadItemSetTitle(c_header_col.title, row, "")
            Call subHeadItemSetOuin(c_header_col.ouin, row, c_header_col.ouin_offx, 0)

            row += 1

            Call subHeadItemSetItem(c_header_col.shisetsu, row, pro_srtCdtn.srtShisetsu.strNm, False)
            row += 1
            Call subHeadItemSetItem(c_header_col.taisyo_date, row, String.Format("{0} 現在", Me.fncConvDateFormat(pro_DateFormat.print_taisyo_date, pro_srtCdtn.srtDate.strS)), False)
            Call subHeadItemSetPrintDate(c_header_col.print_date, row)


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '2ページ目以降
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try

            Dim row_cnt As Integer = prm_RowCnt

            ' 52 is the first row below the nine blocks of page one, which end at row 51.
            Dim copy_start_row As Long = 4 * 13

            If row_cnt > c_list.row_item_cnt_max Then

                ' Runs row_cnt minus 9 times, one five-row block per extra resident; for 12
                ' residents the destinations are rows 52, 57 and 62, which are exactly the rows
                ' where subOvrDataSet writes residents 10, 11 and 12.
                For i As Long = 9 To row_cnt - 1
                    Call subDataCopyPaste(c_list_col.id, 7, c_list.col_max, 11, 1, copy_start_row, True)
                    copy_start_row += 5
                Next
            End If


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' print_taisyo_date reads year, month and day from the first eight characters; each part goes
    ''' through Integer.Parse, so a month "03" prints as 3, and the weekday name from pro_clsDate
    ''' follows; birthday is handed to pro_clsDate.fncGetWareki. A shorter string raises an
    ''' out-of-range error that is wrapped below.
    ''' </summary>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_Date As String) As String

        Try
            Dim rtn_date As String = ""

            Select Case prm_FormatKbn
                Case pro_DateFormat.print_taisyo_date
                    rtn_date = String.Format("{0}年{1}月{2}日{3}",
                          Integer.Parse(prm_Date.Substring(0, 4)),
                          Integer.Parse(prm_Date.Substring(4, 2)),
                          Integer.Parse(prm_Date.Substring(6, 2)),
                          pro_clsDate.fncGetYoubiName(prm_Date, clsEnum.e_week_fmt.kakko))


                Case pro_DateFormat.birthday
                    rtn_date = pro_clsDate.fncGetWareki(prm_Date, clsEnum.e_ymd_kind.gmd, True)

            End Select

            Return rtn_date

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '印刷内容設定
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            Dim prt_row As Integer = 0

            ' Blocks for residents beyond nine are copied before any writing, so every resident
            ' below has a prepared block; the count is that of the filtered table passed in.
            Call subPageFormat(prm_dt.Rows.Count)

            prt_row = fncGetRowStart()

            Dim item_no As Integer = 0

            For Each dr As System.Data.DataRow In prm_dt.Rows

                ' subOutputData leaves prt_row on the last of the five rows it wrote, so adding 1
                ' moves to the next block; item_no grows by five per resident and equals 5n after
                ' n residents.
                Call subOutputData(dr, prt_row)
                prt_row += 1
                item_no += 5

                ' When the progress call returns False the method leaves at once, and no bottom
                ' lines are drawn.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If


            Next

            ' After nine or more residents prt_row is at least 52, and prt_row - 1 is the last row
            ' written; 12 residents give prt_row 67 and a bottom line on row 66.
            If prt_row > 51 Then
                Call subSetLineBottom(c_list_col.id, 13, prt_row - 1)
            End If

            ' True for nine or more residents, once 45 rows are filled. Example: 12 residents give
            ' 60 / 45 = 1.33 with remainder 15, while 9 residents give exactly 1 with remainder 0.
            If item_no / 45 >= 1 Then
                Dim dcRemainder As Double = item_no / 45
                Dim dbRemainder As Double = item_no Mod 45

                If dbRemainder > 0 Then
                    dcRemainder = dcRemainder + 1
                End If
                ' Adding 1 and then taking it away leaves dcRemainder at item_no / 45 when rows
                ' spill past a page boundary, and one less when they fill pages exactly: 1.33
                ' stays 1.33 for 12 residents, and 1 becomes 0 for 9.
                dcRemainder = dcRemainder - 1

                ' This makes item_no 5n + 1 when rows spill past a page boundary and 5n - 44 when
                ' they fill pages exactly; 12 residents give 61 and 9 residents give 1.
                item_no = CInt(dcRemainder * 45) + 1


                Call subNewPageLine(c_list_col.shushoku_asa, 13, c_list.row_item_row_max, item_no, 0, False)

                Dim PageRowCount As Integer        '1ページの行数

                ' The Double upper bound is rounded to an Integer, so 12 residents (1.33) draw one
                ' line, 15 residents (75 / 45 = 1.67) draw two, and 9 residents (0) draw none.
                For RowCount As Integer = 1 To dcRemainder
                    If pro_srtCdtn.printKind = clsEnum.e_print_kind.preview Then
                        ' A preview counts every page as row_max rows, putting bottoms on 51, 102
                        ' and so on; a print counts pages after the first as 45 rows, putting
                        ' bottoms on 51, 96 and so on.
                        PageRowCount = RowCount * c_list.row_max
                    Else
                        PageRowCount = 51 + (45 * (RowCount - 1))
                    End If

                    Call subSetLineBottom(c_list_col.id, 13, PageRowCount)

                Next


            End If


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub

#Region "入院者設定"

    ''' <summary>
    ''' Writes one resident into five consecutive rows starting at prm_intRow and returns the fifth
    ''' row through the ByRef argument. Every value is read by column name, so a column missing from
    ''' the table raises an error.
    ''' </summary>
    Protected Sub subOutputData(ByVal prm_dtRow As System.Data.DataRow, ByRef prm_intRow As Integer)

        Dim strItem As String = ""
        Dim col As Integer = 0
        Dim rowBase As Integer = 0

        Try

            rowBase = prm_intRow

            '=====1列目=====
            col = c_list_col.id
            ' The ID is wrapped in 【】 and written only when it is non-empty; otherwise the cell is
            ' left untouched.
            If prm_dtRow.Item("個人情報_個人ID").ToString.Length > 0 Then
                strItem = "【" & prm_dtRow.Item("個人情報_個人ID").ToString & "】"
                Call subDataItemSet(col, rowBase, strItem)
            End If

            col = c_list_col.birth
            ' The birth date is converted by the birthday branch of fncConvDateFormat, and 生 is
            ' appended.
            strItem = String.Format("{0}生", fncConvDateFormat(pro_DateFormat.birthday, prm_dtRow.Item("生年月日").ToString))
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.kyusyoku_youbi
            ' Needs at least seven flag characters; see GetDispKyushokuYoubi.
            strItem = Me.GetDispKyushokuYoubi(prm_dtRow.Item("給食曜日").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_asa
            strItem = prm_dtRow.Item("主食朝").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_hiru
            strItem = prm_dtRow.Item("主食昼").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_yu
            strItem = prm_dtRow.Item("主食夕").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.allergy
            ' The six allergy names are joined with commas, and empty ones are skipped.
            strItem = Me.GetDispArrelgy(prm_dtRow.Item("アレルギー項目名1").ToString,
                                         prm_dtRow.Item("アレルギー項目名2").ToString,
                                         prm_dtRow.Item("アレルギー項目名3").ToString,
                                         prm_dtRow.Item("アレルギー項目名4").ToString,
                                         prm_dtRow.Item("アレルギー項目名5").ToString,
                                         prm_dtRow.Item("アレルギー項目名6").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            '=====2行目=====
            rowBase += 1

            col = c_list_col.tou
            ' Ward and room share one cell, separated by a space.
            strItem = String.Format("{0} {1}", prm_dtRow.Item("棟名").ToString, prm_dtRow.Item("部屋名").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.sex
            ' 1 prints 男性 and any other number prints 女性; a null value fails to parse and raises
            ' an error.
            strItem = IIf(Integer.Parse(prm_dtRow.Item("性別")) = 1, "男性", "女性")
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.nenrei
            strItem = String.Format("{0}歳", prm_dtRow.Item("年齢").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            '=====3行目=====
            rowBase += 1

            col = c_list_col.hurigana
            strItem = prm_dtRow.Item("フリガナ").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shokusyu
            strItem = prm_dtRow.Item("食種名").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.nyusho_kubun
            strItem = prm_dtRow.Item("入所区分名").ToString
            ' Only the first character of the admission category is printed, and an empty value
            ' leaves the cell untouched.
            If strItem.Length > 0 Then
                Call subDataItemSet(col, rowBase, strItem.Substring(0, 1))
            End If


            col = c_list_col.kyusyoku_time
            strItem = Me.GetDispKyushokuTime(prm_dtRow.Item("給食時間").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_asa_t
            strItem = prm_dtRow.Item("特記事項朝").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_hiru_t
            strItem = prm_dtRow.Item("特記事項昼").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shushoku_yu_t
            strItem = prm_dtRow.Item("特記事項夕").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.kyotu_tokki
            ' The six common notes are joined with commas, and empty ones are skipped.
            strItem = Me.GetDispTokkiJikou(prm_dtRow.Item("特記事項1").ToString,
                                           prm_dtRow.Item("特記事項2").ToString,
                                           prm_dtRow.Item("特記事項3").ToString,
                                           prm_dtRow.Item("特記事項4").ToString,
                                           prm_dtRow.Item("特記事項5").ToString,
                                           prm_dtRow.Item("特記事項6").ToString)
            Call subDataItemSet(col, rowBase, strItem)

            '=====4行目=====
            rowBase += 1

            col = c_list_col.simei
            strItem = prm_dtRow.Item("氏名").ToString
            Call subDataItemSet(col, rowBase, strItem)

            col = c_list_col.shippei
            strItem = prm_dtRow.Item("疾病名").ToString
            Call subDataItemSet(col, rowBase, strItem)

            '=====5行目=====
            rowBase += 1

            col = c_list_col.keijo
            strItem = prm_dtRow.Item("調理形状名").ToString
            Call subDataItemSet(col, rowBase, strItem)


            ' rowBase is now prm_intRow + 4, the last row of this block.
            prm_intRow = rowBase


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    'DBに格納されている給食曜日を一覧表示用文字列にする
    Private Function GetDispKyushokuYoubi(ByVal prm_strKyushokuYoubi As String) As String
        Dim RtnVal As String = ""

        Dim strDbKyushokuYoubi As String = ""
        Dim strDispKyushokuYoubi As String = ""
        Dim i As Integer = 0

        Try
            strDbKyushokuYoubi = ""

            ' Reads the first seven characters as flags for Sunday through Saturday; "0" skips a
            ' day, and any other character adds its name followed by ・. "0100010" gives 月・金 once
            ' the trailing ・ is cut. Fewer than seven characters raise an out-of-range error.
            For i = 0 To 6
                strDbKyushokuYoubi = prm_strKyushokuYoubi.Substring(i, 1)

                If strDbKyushokuYoubi = "0" Then
                Else
                    Select Case i
                        Case 0
                            strDispKyushokuYoubi += "日・"
                        Case 1
                            strDispKyushokuYoubi += "月・"
                        Case 2
                            strDispKyushokuYoubi += "火・"
                        Case 3
                            strDispKyushokuYoubi += "水・"
                        Case 4
                            strDispKyushokuYoubi += "木・"
                        Case 5
                            strDispKyushokuYoubi += "金・"
                        Case 6
                            strDispKyushokuYoubi += "土・"
                    End Select
                End If
            Next

            ' When every flag is "0" nothing was added, and an empty string is returned.
            If strDispKyushokuYoubi.Length > 0 Then
                RtnVal = strDispKyushokuYoubi.Substring(0, strDispKyushokuYoubi.Length - 1)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return RtnVal
    End Function

    'DBに格納されている食事を時間一覧表示用文字列にする
    Private Function GetDispKyushokuTime(ByVal prm_strKyushokuTime As String) As String
        Dim RtnVal As String = ""

        Dim strDbKyushokuTime As String = ""
        Dim strDispKyushokuTime As String = ""
        Dim i As Integer = 0

        Try
            strDbKyushokuTime = ""

            ' Works like GetDispKyushokuYoubi over seven meal-time flags in the order shown;
            ' "1010100" gives 朝・昼・夕.
            For i = 0 To 6
                strDbKyushokuTime = prm_strKyushokuTime.Substring(i, 1)

                If strDbKyushokuTime = "0" Then
                Else
                    Select Case i
                        Case 0
                            strDispKyushokuTime += "朝・"
                        Case 1
                            strDispKyushokuTime += "10・"
                        Case 2
                            strDispKyushokuTime += "昼・"
                        Case 3
                            strDispKyushokuTime += "３・"
                        Case 4
                            strDispKyushokuTime += "夕・"
                        Case 5
                            strDispKyushokuTime += "軽・"
                        Case 6
                            strDispKyushokuTime += "そ・"
                    End Select
                End If
            Next

            If strDispKyushokuTime.Length > 0 Then
                RtnVal = strDispKyushokuTime.Substring(0, strDispKyushokuTime.Length - 1)
            End If
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return RtnVal
    End Function

    '共通特記事項
    Private Function GetDispTokkiJikou(ByVal prm_strTokki1 As String,
                                       ByVal prm_strTokki2 As String,
                                       ByVal prm_strTokki3 As String,
                                       ByVal prm_strTokki4 As String,
                                       ByVal prm_strTokki5 As String,
                                       ByVal prm_strTokki6 As String) As String
        Dim RtnVal As String = ""

        Try

            Dim strTokki As String = ""

            ' Non-empty notes are joined in argument order, each followed by a comma; "A", "", "B"
            ' and three empty strings give "A,B" once the trailing comma is cut, and all empty
            ' gives an empty string.
            If prm_strTokki1.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki1)
            End If

            If prm_strTokki2.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki2)
            End If

            If prm_strTokki3.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki3)
            End If

            If prm_strTokki4.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki4)
            End If

            If prm_strTokki5.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki5)
            End If

            If prm_strTokki6.Length > 0 Then
                strTokki += String.Format("{0},", prm_strTokki6)
            End If

            If strTokki.Length > 0 Then
                RtnVal = strTokki.Substring(0, strTokki.Length - 1)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return RtnVal

    End Function

    'アレルギー
    Private Function GetDispArrelgy(ByVal prm_strArrelgy1 As String,
                                    ByVal prm_strArrelgy2 As String,
                                    ByVal prm_strArrelgy3 As String,
                                    ByVal prm_strArrelgy4 As String,
                                    ByVal prm_strArrelgy5 As String,
                                    ByVal prm_strArrelgy6 As String) As String
        Dim RtnVal As String = ""

        Try

            Dim strArrelgy As String = ""

            ' Joins non-empty allergy names the same way as GetDispTokkiJikou, in argument order
            ' with commas and no trailing comma.
            If prm_strArrelgy1.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy1)
            End If

            If prm_strArrelgy2.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy2)
            End If

            If prm_strArrelgy3.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy3)
            End If

            If prm_strArrelgy4.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy4)
            End If

            If prm_strArrelgy5.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy5)
            End If

            If prm_strArrelgy6.Length > 0 Then
                strArrelgy += String.Format("{0},", prm_strArrelgy6)
            End If

            If strArrelgy.Length > 0 Then
                RtnVal = strArrelgy.Substring(0, strArrelgy.Length - 1)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return RtnVal

    End Function


#End Region

    '格式変換区分
    Protected Enum pro_DateFormat
        ''' <summary>
        ''' Selects the branch in fncConvDateFormat: print_taisyo_date for the header date, birthday
        ''' for each resident's birth date.
        ''' </summary>
        print_taisyo_date
        birthday
    End Enum

End Class
