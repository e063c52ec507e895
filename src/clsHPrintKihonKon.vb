''' <summary>
''' Prints a sheet of menu contents with up to seven menus side by side. Each menu gets its own
''' six-column band holding its time-category blocks, dish headings and food lines, with a nutrient
''' total at the foot. subSetCondition stores the plan, the menu range, the meal type and the
''' allergy-mark option, and looks up the plan name for the header. A subclass fills pro_PrintInfo
''' with one srtPrintInfo per menu, using fncCreatePrintInfo, fncCreatePrintInfoRow, subSumEiyo and
''' subSetTimekbnInfo, and then calls subOutputData. pro_intOutputCnt is the shared state behind the
''' layout: slots 1 to 7 hold the tallest line count per time category, and slot 0 holds their sum.
''' Page formatting, row placement and footer placement all read it.
''' </summary>
Public Class clsHPrintKihonKon
    Inherits clsBasePrint

    ''' <summary>
    ''' Print conditions written by subSetCondition and read by the header and query overrides.
    ''' intKondate holds an inclusive start/end pair (intS, intE), which the subclass uses as a
    ''' BETWEEN range.
    ''' </summary>
    Protected Structure srtCdtn
        Dim intKihonNo As CdtnSub_No
        Dim intKondate As CdtnSub_RangeNo
        Dim srtShokushu As CdtnSub_No
        '20160414 アレルギー記号追加 START
        Dim blnAlrMark As Boolean
        '20160414 アレルギー記号追加 END
    End Structure

    ''' <summary>
    ''' One printed menu band. strHeader goes at the top of the band. PrintInfo maps a time category
    ''' number to the ArrayList of srtPrintInfoRow values for that category. dblEiyo holds the
    ''' nutrient totals printed in the footer.
    ''' </summary>
    Protected Structure srtPrintInfo
        Dim strKey As String
        Dim strHeader As String
        Dim PrintInfo As System.Collections.Hashtable 'キーとListとする
        Dim dblEiyo As Double()
    End Structure

    ''' <summary>
    ''' One detail line, and which fields are filled depends on intKbn. Food rows set the amount
    ''' text, grams and allergy flag, time rows set intTimeKbn, and dish rows carry only the name.
    ''' </summary>
    Protected Structure srtPrintInfoRow
        Dim intKbn As c_data_kbn
        Dim strKonNm As String
        '20160414 アレルギー記号追加 START
        Dim blnAlrFlg As Boolean
        '20160414 アレルギー記号追加 END

        '食品
        Dim strHitoriBun As String
        Dim dblHitoriBunG As Double

        '時間区分
        Dim intTimeKbn As Integer
    End Structure


    Protected Enum c_header_col
        title = 12
        kondate_name = 1
        print_date = 42
        ouin = 32
        ouin_offx = 5
    End Enum

    ''' <summary>
    ''' Sheet layout: menu headers are on row 5 and detail starts at row 7. The nutrient footer sits
    ''' at row 62 unless the detail reaches row_max lines. col_max is also the number of menus per
    ''' page, and col_span is the width of each band.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        row_start_footer = 62
        row_max = 55
        col_max = 7
        col_span = 6
    End Enum

    ''' <summary>
    ''' Row kinds: tmk opens a time category, ryo is a dish heading, and shn is a food line.
    ''' </summary>
    Protected Enum c_data_kbn
        tmk = 1
        ryo = 2
        shn = 3
    End Enum

    Protected Enum c_list_col
        header = 1
        ryo_nm = 1
        hitoribun = 5
        hitoribung = 6
        eiyo_start = 1
        eiyo_col_cnt = 2
    End Enum

    ''' <summary>
    ''' Highest time category number handled; ReDim with this bound gives pro_intOutputCnt slots 0
    ''' to 7.
    ''' </summary>
    Protected Const pro_conTimekbnMax As Integer = 7
    Protected pro_clsHPrintFunc As clsHPrintFunc

    Protected pro_srtCdtn As srtCdtn
    Protected pro_PrintInfo As System.Collections.ArrayList
    ''' <summary>
    ''' Per time category, this keeps the largest line count among the menus on the current page, so
    ''' every menu's block for a category starts on the same row. Slot 0 becomes the total only
    ''' after subSetOutputCnt runs.
    ''' </summary>
    Protected pro_intOutputCnt() As Integer
    ''' <summary>
    ''' Maps a time category number to its display name; it is filled in fncOvrInitBefore and is
    ''' empty before that.
    ''' </summary>
    Private pri_TimeKbnNmList As System.Collections.Hashtable

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_PrintInfo = New System.Collections.ArrayList
        ReDim pro_intOutputCnt(pro_conTimekbnMax)
        pri_TimeKbnNmList = New Hashtable
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        '栄養素名略称設定
        subGetEiyoInfoRyaku()
    End Sub

    ''' <summary>
    ''' Reads 献立名 from T_献立基本 for the plan number and stores it with the other conditions. When no
    ''' row matches, the stored name stays empty and the header prints a blank name.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intKihonNo As Integer, _
                            ByVal prm_intKondateNoS As String, _
                            ByVal prm_intKondateNoE As String, _
                            ByVal prm_intShokushuNo As Integer, _
                            ByVal prm_strShokushuNm As String, _
                            ByVal prm_blnAlrMark As Boolean)

        Dim strKihonNm As String = ""

        Try
            '献立基本名取得

            Dim tbl As String = "T_献立基本"
            Dim strWhere As String = ""
            Dim strTemp As String = ""

            strTemp = "{1}.献立原案番号 = {0} " & System.Environment.NewLine
            ' With a plan number of 12, this yields the text "T_献立基本.献立原案番号 = 12".
            strWhere &= String.Format(strTemp, prm_intKihonNo, tbl)

            Dim dt As System.Data.DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print106_khn, _
                                                                      "", _
                                                                      strWhere, _
                                                                      "", _
                                                                      "", _
                                                                      "")
            ' The inner Finally disposes the table even when reading the name throws.
            Try
                If dt.Rows.Count > 0 Then
                    strKihonNm = dt.Rows(0)("献立名").ToString()
                End If
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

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

        pro_srtCdtn.intKihonNo.intNo = prm_intKihonNo
        pro_srtCdtn.intKihonNo.strNm = strKihonNm
        ' These CInt conversions run after the Try block, so a non-numeric range string raises the
        ' runtime conversion error itself rather than a ThrowException.
        pro_srtCdtn.intKondate.intS = CInt(prm_intKondateNoS)
        pro_srtCdtn.intKondate.intE = CInt(prm_intKondateNoE)
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        '20160414 アレルギー記号追加 START
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        '20160414 アレルギー記号追加 END
    End Sub

    ''' <summary>
    ''' Sets the detail start to row 7, which subOutputData later reads back through fncGetRowStart.
    ''' It also loads the formal time category names used in the block labels.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            subSetRowStart(c_list.Row_start_item)
            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分名正式")
            Return True
        Catch ex As clsShard.ThrowException
            '潜り専用
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exp As Exception
            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' An unknown time category yields an empty string, so its label prints as empty brackets.
    ''' </summary>
    Protected Function fncGetTimeKbnNm(ByVal prm_intTimeKbn As Integer) As String
        Dim strTimeKbnNm As String = ""

        If pri_TimeKbnNmList.ContainsKey(prm_intTimeKbn) = True Then
            strTimeKbnNm = pri_TimeKbnNmList(prm_intTimeKbn).ToString()
        End If

        Return strTimeKbnNm
    End Function

    ''' <summary>
    ''' Places the title and ouin box on row 1, the plan name at column 1 of row 2, and the print
    ''' date on row 3. The subclass writes further row-3 items after calling this.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim row As Integer = 0

            '----------------------------------------------------------------------
            '帳票見出し
            '----------------------------------------------------------------------
            row = c_list.Row_start_header
            subHeadItemSetTitle(c_header_col.Title, row)

            '----------------------------------------------------------------------
            '応印欄
            '----------------------------------------------------------------------
            subHeadItemSetOuin(c_header_col.Ouin, row, c_header_col.Ouin_offx, 0)

            row += 1

            '----------------------------------------------------------------------
            '献立名称
            '----------------------------------------------------------------------
            subHeadItemSetItem(c_header_col.Kondate_name, row, pro_srtCdtn.intKihonNo.strNm, False)

            row += 1

            '----------------------------------------------------------------------
            '出力日付
            '----------------------------------------------------------------------
            subHeadItemSetPrintDate(c_header_col.Print_date, row)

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
    ''' Each call creates its own zeroed nutrient array and empty Hashtable, so no two menus share
    ''' totals or row lists.
    ''' </summary>
    Protected Function fncCreatePrintInfo(ByVal prm_strKey As String, ByVal prm_strHeader As String) As srtPrintInfo
        Dim WorkSrt As New srtPrintInfo
        Dim dblEiyo(pro_intEiyoMax - 1) As Double


        Try

            WorkSrt.strKey = prm_strKey
            WorkSrt.strHeader = prm_strHeader
            WorkSrt.PrintInfo = New Hashtable
            WorkSrt.dblEiyo = dblEiyo

            Return WorkSrt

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
    ''' Builds one detail line from a data row, reading only the columns its kind needs. Every parse
    ''' failure, such as DBNull or non-numeric text, is rewrapped by the Catch and aborts the whole
    ''' data set.
    ''' </summary>
    Protected Function fncCreatePrintInfoRow(ByVal prm_strKonNm As String, _
                                          ByVal prm_intKbn As c_data_kbn, _
                                          ByVal prm_dtRow As DataRow) As srtPrintInfoRow
        Dim WorkSrt As New srtPrintInfoRow

        Try
            WorkSrt.intKbn = prm_intKbn
            WorkSrt.strKonNm = prm_strKonNm

            Select Case prm_intKbn
                Case c_data_kbn.shn
                    '食品情報
                    Dim dblTemp As Double
                    Dim strTani As String = prm_dtRow("一人分量単位名").ToString()
                    ' Without a unit name the amount text stays Nothing and only the gram value
                    ' prints. With a unit, 1.5 formats as "1.50" followed by the unit name.
                    If strTani <> "" Then
                        dblTemp = Double.Parse(prm_dtRow("一人分量"))
                        WorkSrt.strHitoriBun = dblTemp.ToString("#0.00") & strTani
                    End If
                    WorkSrt.dblHitoriBunG = Double.Parse(prm_dtRow("一人分量g"))
                    '20160414 アレルギー記号追加 START
                    WorkSrt.blnAlrFlg = False
                    ' The food is flagged when either its own flag or the compound-food flag
                    ' equals 1. Whether the mark actually prints also depends on blnAlrMark in
                    ' subOutputData.
                    If (Integer.Parse(prm_dtRow("アレルギーフラグ")) = 1 Or _
                        Integer.Parse(prm_dtRow("複合食品アレルギーフラグ")) = 1) Then
                        WorkSrt.blnAlrFlg = True
                    End If
                    '20160414 アレルギー記号追加 END
                Case c_data_kbn.tmk
                    '時間区分
                    WorkSrt.intTimeKbn = Integer.Parse(prm_dtRow("時間区分"))
            End Select

            Return WorkSrt

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exp As Exception

            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Function


    ''' <summary>
    ''' Gets the nutrient values for one menu of the current plan and meal type, then rounds them
    ''' with fncEiyoDecKetaFormat. It adds them element by element into prm_dblEiyoSum, and since
    ''' callers pass a fresh zeroed array, the result equals that menu's rounded values.
    ''' </summary>
    Protected Sub subSumEiyo(ByVal prm_intShokushu As Integer, ByVal prm_intKondateNo As Integer, ByRef prm_dblEiyoSum() As Double)

        Dim dblEiyo() As Double
        Dim cnt As Integer
        Try
            dblEiyo = pro_clsCom.fncGetGenEiyokaSisetu(pro_srtEiyoInfo, pro_srtCdtn.intKihonNo.intNo, 0, prm_intShokushu, -1, prm_intKondateNo, -1, pro_sys_inf.netu, 0, "", 0)
            dblEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)

            ' Both arrays must hold at least pro_intEiyoMax entries, or the loop throws and the
            ' Catch rewraps it.
            For cnt = 0 To pro_intEiyoMax - 1
                prm_dblEiyoSum(cnt) += dblEiyo(cnt)
            Next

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
    ''' Closes one time category block of a menu: stores the collected rows under the category key
    ''' and raises that category's height if this menu needs more lines. It then empties the
    ''' caller's list and counter, which are passed ByRef, for the next block.
    ''' </summary>
    Protected Sub subSetTimekbnInfo(ByVal prm_intTimeKbn As Integer, _
                                    ByRef prm_ListPrintInfoRow As ArrayList, _
                                    ByRef prm_PrintInfo As Hashtable, _
                                    ByRef prm_lngMeisaiCnt As Long)
        Try
            ' Clone is needed because the same list is cleared below and reused. Hashtable.Add
            ' throws when a category is stored twice for one menu, so input rows must be grouped
            ' by category within each menu.
            prm_PrintInfo.Add(prm_intTimeKbn, prm_ListPrintInfoRow.Clone)

            'アウトプットカウントを設定
            If pro_intOutputCnt(prm_intTimeKbn) < prm_lngMeisaiCnt Then
                pro_intOutputCnt(prm_intTimeKbn) = CInt(prm_lngMeisaiCnt)
            End If

            prm_ListPrintInfoRow.Clear()
            prm_lngMeisaiCnt = 0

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
    ''' Prepares the current page before any band is written. It grows the detail area when the
    ''' total height exceeds row_max, then copies the area at the top of the detail block to the
    ''' start of each later time category and draws a top line there.
    ''' </summary>
    Protected Sub subPageFormat()
        Dim flg As Boolean
        Dim StartRowS As Integer = c_list.Row_start_item
        Dim RowE As Integer = 42
        Dim EiyoCol As Integer = c_list.Col_max
        Dim StartEiyoCol As Integer = 1
        Dim StartRow As Integer
        Dim EndRow As Integer = c_list.Row_start_item
        Dim cntTime As Integer

        Try

            '時間区分の出力行数が一番多い所に合わせる。
            If pro_intOutputCnt(0) > c_list.Row_max Then
                For cnt As Long = c_list.Row_max + 1 To pro_intOutputCnt(0)
                    subRowInsertCopied(fncGetRowStart + 2, fncGetRowStart + 3)
                Next
            End If

            flg = True
            ' With heights 10, 0, 8 and 5 for categories 1 to 4, the first block ends at row 17.
            ' Category 2 is skipped, category 3 starts at row 17 and category 4 at row 25, with
            ' EndRow finishing at 30.
            For cntTime = 1 To pro_intOutputCnt.Length - 1
                If pro_intOutputCnt(cntTime) > 0 Then

                    If flg = True Then
                        '１つ目の処理であればEndRowを設定する。
                        EndRow = EndRow + pro_intOutputCnt(cntTime)
                        flg = False
                    Else
                        '前回のEndRowがスタートとなる。
                        StartRow = EndRow

                        '罫線作成用の領域コピー
                        subDataCopyPaste(StartEiyoCol, StartRowS, RowE, EiyoCol, StartEiyoCol, StartRow, True)
                        '罫線作成
                        subSetLineTop(StartEiyoCol, RowE, StartRow)

                        EndRow = EndRow + pro_intOutputCnt(cntTime)
                    End If
                End If
            Next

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
    ''' Adds slots 1 to 7 onto slot 0 rather than replacing it, so slot 0 must start at zero. That
    ''' holds after each ReDim of pro_intOutputCnt.
    ''' </summary>
    Protected Sub subSetOutputCnt()
        For tmk = 1 To pro_intOutputCnt.Length - 1
            pro_intOutputCnt(0) += pro_intOutputCnt(tmk)
        Next
    End Sub

    ''' <summary>
    ''' The footer stays at row 62 until the detail reaches row_max lines, then follows right after
    ''' it. For example, 40 lines gives 62 and 60 lines gives 67; at exactly 55 both rules give 62.
    ''' </summary>
    Protected Function fncGetFooterStartRow() As Integer
        Try
            Dim retRow As Integer = c_list.Row_start_footer
            If pro_intOutputCnt(0) >= c_list.Row_max Then
                retRow = c_list.Row_start_item + pro_intOutputCnt(0)
            End If
            Return retRow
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
    ''' Writes every menu in pro_PrintInfo, one band per menu. beforeRow holds the column offset of
    ''' the current band and pageCnt counts bands on the page. pro_intRowCnt walks down the shared
    ''' category blocks, so all bands line up row for row.
    ''' </summary>
    Protected Sub subOutputData(Optional ByVal prm_strDateH As String = "")

        Dim intRow As Integer
        Dim intCol As Integer
        Dim strData As String
        Dim srcPrintInfo As srtPrintInfo
        Dim cntTime As Integer
        Dim val As Double
        Dim flg As Boolean
        Dim listTimeHitoribun As ArrayList
        Dim Data As srtPrintInfoRow
        Dim tmp As String
        Dim pageCnt As Integer = 0
        Dim beforeRow As Integer = 0

        Try

            intCol = 0
            intRow = 0

            '出力行数設定
            subSetOutputCnt()

            '献立表１食分をMAX7セット出力
            pageCnt = 0
            beforeRow = 0
            ' Slot 0 was totalled just above, so subPageFormat and fncGetFooterStartRow see the
            ' full detail height for this set of menus.
            For Each srcPrintInfo In pro_PrintInfo
                '1ページ7サイクル
                If pageCnt Mod 7 = 0 Then
                    ' A page break is made only before the eighth, fifteenth and later menus. The
                    ' first page is formatted without one.
                    If pageCnt <> 0 Then
                        '改ページ
                        subNewPage("Sheet1")
                    End If
                    '罫線作成用の領域コピー
                    subPageFormat()
                    pageCnt = 0
                    beforeRow = 0
                End If

                '献立ヘッダー
                intRow = c_list.Row_start_header_m
                ' The header column is 1 plus the band offset; the third menu (offset 12) gets
                ' column 13.
                intCol = c_list_col.Header + beforeRow
                strData = srcPrintInfo.strHeader
                subDataItemSet(intCol, intRow, strData, False)

                ' Starts at row 7, as set in fncOvrInitBefore; each category then advances it by
                ' that category's shared height.
                pro_intRowCnt = fncGetRowStart()

                '時間区分
                For cntTime = 1 To pro_conTimekbnMax
                    intRow = pro_intRowCnt

                    ' Category labels and their bottom lines are shared by all bands. They are
                    ' written at column 1 only while handling the first menu of a page, and only
                    ' for categories that have lines.
                    If pro_intOutputCnt(cntTime) > 0 And (pageCnt Mod 7 = 0) Then        '出力行が0の場合は処理しない。
                        intCol = 1
                        strData = "＜" & fncGetTimeKbnNm(cntTime) & "＞"
                        subDataItemSet(intCol, intRow, strData, False)

                        '罫線を設定。
                        subSetLineBottom(c_list_col.Header, 42, intRow)
                    End If
                    If srcPrintInfo.PrintInfo.ContainsKey(cntTime) = True Then
                        'データあり
                        flg = True
                        listTimeHitoribun = CType(srcPrintInfo.PrintInfo(cntTime), ArrayList)
                        '時間kbn内のデータ部分
                        For Each Data In listTimeHitoribun
                            Select Case Data.intKbn
                                ' A tmk row prints nothing, but the increment below still moves
                                ' past the label row.
                                Case c_data_kbn.tmk
                                    '何もしない
                                Case c_data_kbn.ryo
                                    ' The first dish of a category prints on the line right after
                                    ' the label. Each later dish first skips one extra line,
                                    ' leaving a blank line between dishes.
                                    If flg = False Then     '２回目からは足す
                                        intRow += 1
                                    Else
                                        flg = False
                                    End If
                                    intCol = 1 + beforeRow
                                    strData = "【" & Data.strKonNm & "】"
                                    subDataItemSet(intCol, intRow, strData, False)
                                Case c_data_kbn.shn
                                    intCol = 1 + beforeRow
                                    '20160414 アレルギー記号追加 START
                                    tmp = "　"
                                    ' アレルギーマークを追加する場合
                                    If pro_srtCdtn.blnAlrMark And Data.blnAlrFlg Then
                                        tmp = clsShard.pub_strAryMark
                                    End If

                                    strData = tmp & Data.strKonNm
                                    '20160414 アレルギー記号追加 END
                                    subDataItemSet(intCol, intRow, strData, False)

                                    '一人当たり量
                                    intCol = 5 + beforeRow
                                    strData = Data.strHitoriBun
                                    subDataItemSet(intCol, intRow, strData, False)

                                    intCol = 6 + beforeRow
                                    val = Data.dblHitoriBunG
                                    ' The gram value is passed as a Double rather than text, using
                                    ' the numeric overload of subDataItemSet.
                                    subDataItemSet(intCol, intRow, val)
                            End Select
                            intRow += 1
                        Next

                    End If
                    ' Advancing by the category's shared height rather than this menu's own lines
                    ' keeps each category on the same rows in every band.
                    pro_intRowCnt = pro_intRowCnt + pro_intOutputCnt(cntTime)
                Next

                '栄養素
                intRow = fncGetFooterStartRow()
                intCol = 1 + beforeRow
                ' The nutrient totals go to the footer row in the band's first column.
                subDataItemSetEiyo(intCol, intRow, srcPrintInfo.dblEiyo, 2)

                pageCnt += 1
                ' The next menu's band starts col_span (6) columns to the right.
                beforeRow += c_list.Col_span
            Next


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

End Class
