''' <summary>
''' Builds an all-times cooking sheet with one page per menu date and meal type. subOvrDataSet walks
''' the detail rows, which must arrive grouped by date, meal type, time and dish, and turns them
''' into an ordered list of time-header, dish, item and spacer entries while counting rows per time
''' kind. At each change of date or meal type it calls subPageFormat to grow the sheet template to
''' fit the largest count. It then calls subOutputData, which writes the page header, the
''' per-resident-class head counts (subSetOutputNinzuu, with positions from subSetRowColInfo) and
''' the list (subOutputListData), and then it starts a new page. Times 1, 3 and 5 fill the upper
''' section and times 2, 4, 6 and 7 fill the lower one, each pair sharing one of three 26-column
''' bands. Screen 25232 adds cooking-instruction lines beside each dish, and screen 25233 prints the
''' cut method in that column instead.
''' </summary>
Public Class clsHPrintChouriShiji_2
    Inherits clsHPrintChouriShiji

#Region "定数(ローカル)"
    'シート名-------------------------------------------------------------------------------------------------------
    Private Const pri_conSheet As String = "全時間"

    '調理方法
    Private Const pri_conChouriShiji As String = "調理方法等"
    ''' <summary>
    ''' These two strings are the alternative headings of the right-hand list column:
    ''' pri_conChouriShiji when the screen number is 25232, pri_conKirikata otherwise (see
    ''' subPageFormat).
    ''' </summary>
    Private Const pri_conKirikata As String = "切り方"

    ''' <summary>
    ''' Passed to subSetRowStart before printing and added again in subPageFormat when locating the
    ''' row of the meal-type comment, so both must stay in step.
    ''' </summary>
    Private Const pri_AddRowCnt As Integer = 12
#End Region

#Region "enum"
    ''' <summary>ヘッダー項目名セル</summary>
    Private Enum c_header_col
        ''' <summary>
        ''' The constructor copies title, shisetsu, sel, print_date, ouin and ouin_offx into the
        ''' base class; konDate and shokushu are written on row 3 by subOutputData.
        ''' </summary>
        title = 25
        shisetsu = 1
        konDate = 1
        shokushu = 13
        sel = 24
        print_date = 77
        ouin = 60
        ouin_offx = 2
    End Enum

    ''' <summary>一覧項目セル</summary>
    Private Enum c_list
        ''' <summary>
        ''' row_start_item is the first list row of the upper section, and row_max is the default
        ''' number of list rows the template holds before subPageFormat inserts more.
        ''' </summary>
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 12
        row_max = 3
        section_span = 11
    End Enum

    ''' <summary>一覧項目セル(列)</summary>
    Private Enum c_list_col
        ''' <summary>
        ''' Column offsets inside one band; subOutputListData adds band index times time_interval
        ''' (0, 26 or 52) to each, so the item name lands in column 1, 27 or 53.
        ''' </summary>
        ryo_nm = 1
        hitori = 10
        hitoritani = 12
        shiyouryo = 13
        shiyoutani = 16
        kiri_chou = 17
        nyusho_start = 2
        nyusho_interval = 4
        keijou_start = 2
        keijou_interval = 2
        time_interval = 26
    End Enum

    ''' <summary>人数セル</summary>
    Private Enum c_ninzuu
        ''' <summary>
        ''' Fixed rows of the upper head-count block: class names on row 5, cooking-form rows from
        ''' row 6, per-class totals on row 9.
        ''' </summary>
        row_start_nyushoshanm_t = 5
        row_start_ninzuu_t = 6
        row_start_ninzuu_kei_t = 9
        row_max = 3
        col_num = 4
    End Enum

    ''' <summary>人数セル(列)</summary>
    Private Enum c_ninzuu_col
        'bf
        chourikeijoryaku_bf_1 = 2
        ''' <summary>
        ''' Each resident class takes four columns: form name, count, form name, count; the two form
        ''' names sit side by side, so forms are laid out two per row.
        ''' </summary>
        ninzuu_bf_1 = 3
        chourikeijoryaku_bf_2 = 4
        ninzuu_bf_2 = 5
        ninzuu_bf_kei = 5
        ''' <summary>
        ''' The _Kei value 24 is the cell for the grand total, written on the totals row rather than
        ''' beside the per-form totals in columns 22 to 25.
        ''' </summary>
        total_ryaku_bf_1 = 22
        total_ninzuu_bf_1 = 23
        total_ryaku_bf_2 = 24
        total_ninzuu_bf_2 = 25
        total_ninzuu_bf_Kei = 24
        '10時間
        chourikeijoryaku_10_1 = 2
        ninzuu_10_1 = 3
        chourikeijoryaku_10_2 = 4
        ninzuu_10_2 = 5
        ninzuu_10_kei = 5
        total_Ryaku_10_1 = 22
        total_Ninzuu_10_1 = 23
        total_Ryaku_10_2 = 24
        total_Ninzuu_10_2 = 25
        total_ninzuu_10_Kei = 24
        'l
        chourikeijoryaku_l_1 = 28
        ''' <summary>
        ''' Pairs that share a band (bf/10, l/3, d/ko) repeat the same columns; only the rows chosen
        ''' in subSetRowColInfo tell the upper and lower sections apart.
        ''' </summary>
        ninzuu_l_1 = 29
        chourikeijoryaku_l_2 = 30
        ninzuu_l_2 = 31
        ninzuu_l_kei = 31
        total_Ryaku_l_1 = 48
        total_Ninzuu_l_1 = 49
        total_Ryaku_l_2 = 50
        total_Ninzuu_l_2 = 51
        total_ninzuu_l_Kei = 50
        '3時
        chourikeijoryaku_3_1 = 28
        ninzuu_3_1 = 29
        chourikeijoryaku_3_2 = 30
        ninzuu_3_2 = 31
        ninzuu_3_kei = 31
        total_Ryaku_3_1 = 48
        total_Ninzuu_3_1 = 49
        total_Ryaku_3_2 = 50
        total_Ninzuu_3_2 = 51
        total_ninzuu_3_Kei = 50
        'd
        chourikeijoryaku_d_1 = 54
        ninzuu_d_1 = 55
        chourikeijoryaku_d_2 = 56
        ninzuu_d_2 = 57
        ninzuu_d_kei = 57
        total_Ryaku_d_1 = 74
        total_Ninzuu_d_1 = 75
        total_Ryaku_d_2 = 76
        total_Ninzuu_d_2 = 77
        total_ninzuu_d_Kei = 76
        '後期
        chourikeijoryaku_ko_1 = 54
        ninzuu_ko_1 = 55
        chourikeijoryaku_ko_2 = 56
        ninzuu_ko_2 = 57
        ninzuu_ko_kei = 57
        total_Ryaku_ko_1 = 74
        total_Ninzuu_ko_1 = 75
        total_Ryaku_ko_2 = 76
        total_Ninzuu_ko_2 = 77
        total_ninzuu_ko_Kei = 76

    End Enum

    ''' <summary>入所者名称セル(列)</summary>
    Private Enum c_nyushoshanm_col
        'bf
        nyushoshanm_bf_1 = 2
        ''' <summary>
        ''' Columns step by 4 per resident class; subSetOutputNinzuu derives that stride from
        ''' nyushoshanm_ko_2 minus nyushoshanm_ko_1 and uses it for every band.
        ''' </summary>
        nyushoshanm_bf_2 = 6
        nyushoshanm_bf_3 = 10
        nyushoshanm_bf_4 = 14
        nyushoshanm_bf_5 = 18
        'pm10
        nyushoshanm_10_1 = 2
        nyushoshanm_10_2 = 6
        nyushoshanm_10_3 = 10
        nyushoshanm_10_4 = 14
        nyushoshanm_10_5 = 18
        'l
        nyushoshanm_l_1 = 28
        nyushoshanm_l_2 = 32
        nyushoshanm_l_3 = 36
        nyushoshanm_l_4 = 40
        nyushoshanm_l_5 = 44
        'pm3
        nyushoshanm_3_1 = 28
        nyushoshanm_3_2 = 32
        nyushoshanm_3_3 = 36
        nyushoshanm_3_4 = 40
        nyushoshanm_3_5 = 44
        'd
        nyushoshanm_d_1 = 54
        nyushoshanm_d_2 = 58
        nyushoshanm_d_3 = 62
        nyushoshanm_d_4 = 66
        nyushoshanm_d_5 = 70
        '後期
        nyushoshanm_ko_1 = 54
        nyushoshanm_ko_2 = 58
        nyushoshanm_ko_3 = 62
        nyushoshanm_ko_4 = 66
        nyushoshanm_ko_5 = 70
    End Enum

#End Region

#Region "メンバ変数"
    ''' <summary>
    ''' Cell coordinates for the head-count block of one time kind; subSetRowColInfo fills it and
    ''' subSetOutputNinzuu reads it right after.
    ''' </summary>
    Private Structure strRowColInfo
        ''' <summary>入所者区分列開始</summary>
        Dim intColStart_Nkbn As Integer
        ''' <summary>入所者区分行数</summary>
        Dim intRowCount_Nkbn As Integer

        ''' <summary>調理形状列開始１</summary>
        Dim intColStart_Ckr_1 As Integer
        ''' <summary>調理形状列開始２</summary>
        Dim intColStart_Ckr_2 As Integer
        ''' <summary>調理形状行開始</summary>
        Dim intRowStart_Ckr As Integer

        ''' <summary>調理形状計列開始</summary>
        Dim intColStartKei As Integer
        ''' <summary>調理形状計行開始</summary>
        Dim intRowStartKei As Integer

        ''' <summary>人数列開始１</summary>
        Dim intColStart_Ckn_1 As Integer
        ''' <summary>人数列開始２</summary>
        Dim intColStart_Ckn_2 As Integer
        ''' <summary>人数行開始</summary>
        Dim intRowStart_Ckn As Integer

        ''' <summary>人数計列開始１</summary>
        Dim intColStart_Ttl_1 As Integer
        ''' <summary>人数計列開始２</summary>
        Dim intColStart_Ttl_2 As Integer
        ''' <summary>人数計行開始</summary>
        Dim intRowStart_Ttl As Integer

        ''' <summary>人数計列開始２</summary>
        Dim intColStart_Ttl_Kei As Integer
        ''' <summary>人数計行開始</summary>
        Dim intRowStart_Ttl_kei As Integer

    End Structure

    ''' <summary>
    ''' Shared between subSetRowColInfo and subSetOutputNinzuu; it only holds the values of the most
    ''' recent time kind, so it must be refilled before each use.
    ''' </summary>
    Private pri_strRowColInfo As strRowColInfo

#End Region


#Region "メソッド"

    ''' <summary>
    ''' Newメソッド
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, then the sheet name and the header columns of this
        ' layout replace whatever the base set.
        MyBase.New(prm_form)
        pro_strSheetNm = pri_conSheet
        pro_intCol_title = c_header_col.title
        pro_intCol_shisetsu = c_header_col.shisetsu
        pro_intCol_sel = c_header_col.sel
        pro_intCol_print_date = c_header_col.print_date
        pro_intCol_ouin = c_header_col.ouin
        pro_intCol_ouin_offx = c_header_col.ouin_offx
    End Sub

    ''' <summary>
    ''' 印刷初期処理[オーバーライドメソッド]
    ''' </summary>
    ''' <returns>True:正常終了 False:異常終了</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Sets the list start row to pri_AddRowCnt before any page is built; subPageFormat's row
        ' insertions are positioned relative to that start.
        Try
            '該当画面に付随するSPREADのマージン等を初期化
            '無い場合、当関数をオーバーライドし、 Return True と記述
            subSetRowStart(pri_AddRowCnt)

            Return True

        Catch ee As clsShard.ThrowException
            ' A ThrowException from deeper calls gets this method appended to its call route and
            ' is rethrown; any other exception is wrapped into a new ThrowException. Every method
            ' here follows the same pattern.
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' データセット[オーバーライドメソッド]
    ''' </summary>
    ''' <param name="prm_dt">顧客データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Control-break pass over the detail rows that fills pro_ListPrintInfo and flushes a page
        ' at every change of date or meal type, and once more after the loop for the last group.
        Try
            Dim strKonDatePre As String = ""
            Dim intShokushuKbnPre As Integer = -1
            Dim intTimeKbnPre As Integer = -1
            Dim intRyoNoPre As Integer = -1
            ' 明細数 of the previous row, i.e. the minimum number of item positions the previous dish
            ' must occupy.
            Dim intMaxMeisaiNoPre As Integer = -1
            Dim strPrintInfo As New clsHPrintChouriShiji.srtPrintInfo
            ' Indexed by time kind 1 to 7 (index 0 unused): rows each time kind needs on the
            ' current page, including its header entry.
            Dim lngArrayRowCnt(7) As Long
            Dim lngRowMax As Long = 0
            ' intMeisaiCnt holds the instruction-line count of the current dish,
            ' intMeisaiCnt_kaishi_Cal the rows emitted for it including the dish line, and
            ' intMeisaiCnt_Cal the item positions filled so far, excluding the dish line.
            Dim intMeisaiCnt As Integer = 0
            Dim intMeisaiCnt_kaishi_Cal As Integer = 0
            Dim intMeisaiCnt_Cal As Integer = 0
            Dim strNinzuuKey As New clsHPrintChouriShiji.strNinzuuKey
            Dim intShisetsu As Integer = 0
            Dim intKonEda As Integer = 0
            ' True only when both time 6 and time 7 have rows; subOutputListData then stacks time
            ' 7 under time 6 instead of restarting at the top of the lower section.
            Dim blnMark As Boolean

            ' Rows are expected to be sorted by date, meal type, time, dish and in-dish display
            ' number; each comparison below only looks at the previous row.
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(i)
                Dim strKonDate As String = dr("献立日").ToString
                Dim intShokushuKbn As Integer = Integer.Parse(dr("食種区分"))
                Dim intTimeKbn As Integer = Integer.Parse(dr("時間区分"))
                Dim intRyoNo As Integer = Integer.Parse(dr("料理番号"))

                ' The facility and sub-number come from the first row and are reused for every
                ' page's head-count query.
                If i = 0 Then
                    intShisetsu = Integer.Parse(dr("施設番号"))
                    intKonEda = Integer.Parse(dr("献立枝番"))
                End If

                ' A new dish starts whenever any key from the date down to the dish number
                ' changes.
                If strKonDate <> strKonDatePre _
                    Or intShokushuKbn <> intShokushuKbnPre _
                    Or intTimeKbn <> intTimeKbnPre _
                    Or intRyoNo <> intRyoNoPre Then

                    '料理が変わったタイミングで、空行が必要な場合は追加する
                    If Not intTimeKbnPre = -1 Then
                        '料理の最大明細数に満たない場合にスペース行を追加
                        Do Until intMeisaiCnt_Cal = intMaxMeisaiNoPre
                            ' Pads the finished dish with spacers until its item positions reach
                            ' 明細数; for example, 明細数 4 with items at positions 1 and 3 ends with
                            ' one extra spacer.
                            strPrintInfo = fncCreatePrintInfo("", c_data_kbn.spc)
                            pro_ListPrintInfo.Add(strPrintInfo)
                            intMeisaiCnt_kaishi_Cal += 1
                            intMeisaiCnt_Cal += 1
                        Loop

                        ' A dish takes as many rows as it emitted or as many instruction lines as
                        ' it has, whichever is larger; for example, dish line plus 2 items is 3
                        ' rows, but 5 instruction lines make it 5.
                        lngArrayRowCnt(intTimeKbnPre) += IIf(intMeisaiCnt_kaishi_Cal > intMeisaiCnt, intMeisaiCnt_kaishi_Cal, intMeisaiCnt)
                        intMeisaiCnt_kaishi_Cal = 0
                        intMeisaiCnt = 0
                        intMeisaiCnt_Cal = 0
                    End If

                    If strKonDate <> strKonDatePre _
                        Or intShokushuKbn <> intShokushuKbnPre Then

                        '食種が変わった場合は、型紙を追加し、
                        'intShokushuKbnPreを今回のものに書き換え
                        If Not strKonDatePre = "" Then
                            ' Flushes the finished page. This runs before the resets below because
                            ' subPageFormat and subOutputData use the counts and lists of the old
                            ' group.
                            Call subPageFormat(lngArrayRowCnt, lngRowMax)

                            blnMark = False
                            ' Uses the non-short-circuit And; both counts are simple array reads,
                            ' so either form gives the same result.
                            If lngArrayRowCnt(6) > 0 And lngArrayRowCnt(7) > 0 Then
                                blnMark = True
                            End If

                            ' The key carries the previous group's values because the current row
                            ' already belongs to the next page.
                            strNinzuuKey.intShisetsu = intShisetsu
                            strNinzuuKey.intTimeKbn = intTimeKbnPre
                            strNinzuuKey.intShokushuKbn = intShokushuKbnPre
                            strNinzuuKey.intKonEda = intKonEda
                            strNinzuuKey.strKonDate = strKonDatePre

                            Call subOutputData(strKonDatePre, intShokushuKbnPre, lngRowMax, blnMark, strNinzuuKey)
                            ' Opens the next page from the same template sheet so the next group's
                            ' format starts from a fresh copy.
                            Call subNewPage(pro_strSheetNm)
                        End If

                        ' Setting the previous values to -1 forces the time-header condition below
                        ' to be true, so every new page starts with a header entry.
                        intShokushuKbnPre = -1
                        intTimeKbnPre = -1
                        intRyoNoPre = -1
                        lngRowMax = 0
                        ' ReDim without Preserve zeroes all eight counters.
                        ReDim lngArrayRowCnt(7)
                        pro_ListPrintInfo.Clear()
                        pro_ListPrintInfo_Chouri.Clear()

                    End If

                    If strKonDate <> strKonDatePre _
                            Or intShokushuKbn <> intShokushuKbnPre _
                            Or intTimeKbn <> intTimeKbnPre Then
                        'イベントデータ出力
                        strPrintInfo = fncCreatePrintInfo(dr("時間区分名正式").ToString, c_data_kbn.tmk)
                        ' The header entry carries its time kind; subOutputListData uses it to
                        ' pick the band and section and counts it as one row here.
                        strPrintInfo.intTimeKbn = intTimeKbn
                        pro_ListPrintInfo.Add(strPrintInfo)
                        lngArrayRowCnt(intTimeKbn) += 1
                    End If

                    ' The dish line counts toward the dish's emitted rows but not toward its item
                    ' positions.
                    strPrintInfo = fncCreatePrintInfo(dr("料理名").ToString, c_data_kbn.ryo)
                    strPrintInfo.intTimeKbn = intTimeKbn
                    strPrintInfo.intRyoNo = intRyoNo
                    pro_ListPrintInfo.Add(strPrintInfo)
                    ' The dish line counts toward the dish's emitted rows but not toward its item
                    ' positions.
                    intMeisaiCnt_kaishi_Cal += 1

                    If pro_GmnInfo.sgGmnNo = 25232 Then
                        ' The key concatenates time and dish digits; time 2 and dish 15 give 215.
                        ' subOutputListData looks up pro_ListPrintInfo_Chouri with the same key,
                        ' and the returned count feeds the row calculation above.
                        intMeisaiCnt = fncGetChouriShijiInfo(dr("調理指示").ToString, Integer.Parse(intTimeKbn & intRyoNo))
                    End If

                End If

                '空行出力
                Do Until intMeisaiCnt_Cal = Integer.Parse(dr("料理内表示番号")) - 1
                    ' Fills gaps so each item sits at its 料理内表示番号; for display number 4 with one
                    ' position filled, two spacers are added.
                    strPrintInfo = fncCreatePrintInfo("", c_data_kbn.spc)
                    pro_ListPrintInfo.Add(strPrintInfo)
                    intMeisaiCnt_kaishi_Cal += 1
                    intMeisaiCnt_Cal += 1
                Loop

                ' Builds the item entry from the row; Integer.Parse and Double.Parse on
                ' non-numeric column values throw, and the Catch below wraps the exception.
                strPrintInfo = fncCreatePrintInfo(dr("呼び名").ToString, c_data_kbn.shn)
                strPrintInfo.dblHitoriBunG = Double.Parse(dr("一人分量g"))
                strPrintInfo.dblHitoriBun = Double.Parse(dr("一人分量"))
                strPrintInfo.intHitoriTaniCd = Integer.Parse(dr("一人分量単位"))

                Dim strHitoriTaniNm As String = ""

                ' Unit code 0 means grams, printed with a full-width ｇ; any other code takes its
                ' name from the row.
                If dr("一人分量単位") = 0 Then
                    strHitoriTaniNm = "ｇ"
                Else
                    strHitoriTaniNm = dr("一人分量単位名").ToString
                End If

                strPrintInfo.strHitoriTaniNm = strHitoriTaniNm

                Dim dblShiyouryo As Double
                ' Usage is the sum of the five usage columns; subOutputListData divides it by the
                ' conversion factor stored next.
                dblShiyouryo = Double.Parse(dr("使用量g1")) _
                        + Double.Parse(dr("使用量g2")) _
                        + Double.Parse(dr("使用量g3")) _
                        + Double.Parse(dr("使用量g4")) _
                        + Double.Parse(dr("使用量g5"))

                strPrintInfo.dblShiyouryo = dblShiyouryo
                strPrintInfo.dblKanzan = dr("使用量換算")
                strPrintInfo.strShiyouTani = dr("使用量単位名").ToString
                strPrintInfo.strKirikata = dr("切り方名").ToString
                strPrintInfo.shnKey = fncCreateShnKey(dr)

                strPrintInfo.blnAlrFlg = False

                ' Either the direct or the compound allergy flag marks the item; the mark is only
                ' printed if the print condition enables it.
                If Integer.Parse(dr("アレルギーフラグ")) = 1 _
                    Or Integer.Parse(dr("複合食品アレルギーフラグ")) = 1 Then
                    strPrintInfo.blnAlrFlg = True
                End If

                pro_ListPrintInfo.Add(strPrintInfo)
                ' An item advances both counters, unlike spacers added for the dish line.
                intMeisaiCnt_kaishi_Cal += 1
                intMeisaiCnt_Cal += 1

                intShokushuKbnPre = intShokushuKbn
                strKonDatePre = strKonDate
                intTimeKbnPre = intTimeKbn
                intRyoNoPre = intRyoNo
                ' Kept so that the next dish change can pad this dish to its full item count.
                intMaxMeisaiNoPre = Integer.Parse(dr("明細数"))

                'プログレスバーカウントアップ
                If Not fncPrgrsBarCountUp() Then
                    ' When the progress step reports false, the method returns at once; the group
                    ' in progress is neither formatted nor output.
                    Exit Sub
                End If
            Next

            '最後の料理の行数加算
            If Not intTimeKbnPre = -1 Then
                ' The loop only flushes on a change, so the last dish's rows are added here.
                lngArrayRowCnt(intTimeKbnPre) += IIf(intMeisaiCnt_kaishi_Cal > intMeisaiCnt, intMeisaiCnt_kaishi_Cal, intMeisaiCnt)
            End If

            'データ出力
            Call subPageFormat(lngArrayRowCnt, lngRowMax)

            ' Same mark rule as inside the loop, applied to the final page; no new page follows
            ' it.
            blnMark = False
            If lngArrayRowCnt(6) > 0 And lngArrayRowCnt(7) > 0 Then
                blnMark = True
            End If

            strNinzuuKey.intShisetsu = intShisetsu
            strNinzuuKey.intTimeKbn = intTimeKbnPre
            strNinzuuKey.intShokushuKbn = intShokushuKbnPre
            strNinzuuKey.intKonEda = intKonEda
            strNinzuuKey.strKonDate = strKonDatePre

            ' Writes the last group using the values left from the final row.
            Call subOutputData(strKonDatePre, intShokushuKbnPre, lngRowMax, blnMark, strNinzuuKey)

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ページフォーマット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt() As Long, ByRef prm_RowCntUp As Long)
        ' Prepares the current page: copies the band headings, sizes both sections to the largest
        ' row counts of their time kinds, and returns through prm_RowCntUp the row count used to
        ' place the lower section.
        Dim strTemp As String = ""

        Try
            ' The heading of the right-hand list column must match what subOutputListData writes
            ' there: instructions for 25232, cut method otherwise.
            If pro_GmnInfo.sgGmnNo = 25232 Then
                strTemp = pri_conChouriShiji
            Else
                strTemp = pri_conKirikata
            End If

            '時間区分ごとの見出し部をコピーし、項目名を設定
            For intTime As Integer = 0 To 2
                ' Copies the same heading block into all three bands (columns 2, 28 and 54), once
                ' for the upper section and once for the lower section at template row 16.
                subDataCopyPaste(2, 5, 25, 8, intTime * c_list_col.time_interval + 2, 5, False)
                subDataCopyPaste(2, 5, 25, 8, intTime * c_list_col.time_interval + 2, 16, False)
                ' The column heading goes on rows 10 and 21 of each band.
                subDataItemSet(intTime * c_list_col.time_interval + c_list_col.kiri_chou, 10, strTemp)
                subDataItemSet(intTime * c_list_col.time_interval + c_list_col.kiri_chou, 21, strTemp)
            Next

            If pro_srtCdtn.intTimeKbn.Length = 3 Then
                ' With exactly three time kinds selected, the lower section (template rows 16 to
                ' 25) is removed and subSetOutputNinzuu skips times 2, 4 and 6.
                subRowDelete(16, 25)
            End If

            Dim FirstRowMeisaiMax As Long
            Dim SecondRowMeisaiMax As Long

            '--------------------------------------------------------------------------
            ' ①- Sheet全体の処理
            '--------------------------------------------------------------------------
            '1物件ごとのRow件数を取得。3を規定行として比較
            FirstRowMeisaiMax = IIf(prm_RowCnt(1) > prm_RowCnt(3), prm_RowCnt(1), prm_RowCnt(3))
            ' Upper section rows are the largest count among times 1, 3 and 5; counts 4, 6 and 2
            ' give 6.
            FirstRowMeisaiMax = IIf(FirstRowMeisaiMax > prm_RowCnt(5), FirstRowMeisaiMax, prm_RowCnt(5))
            '2物件ごとのRow件数を取得。3を規定行として比較
            SecondRowMeisaiMax = IIf(prm_RowCnt(2) > prm_RowCnt(4), prm_RowCnt(2), prm_RowCnt(4))
            ' Times 6 and 7 share the third lower band, so their counts are stacked, each adding 1
            ' when present; counts 5 and 4 give 6+5=11, compared with times 2 and 4.
            SecondRowMeisaiMax = IIf(SecondRowMeisaiMax > (IIf(prm_RowCnt(6) > 0, prm_RowCnt(6) + 1, 0) + IIf(prm_RowCnt(7) > 0, prm_RowCnt(7) + 1, 0)), SecondRowMeisaiMax, (IIf(prm_RowCnt(6) > 0, prm_RowCnt(6) + 1, 0) + IIf(prm_RowCnt(7) > 0, prm_RowCnt(7) + 1, 0)))

            '右側の項目を改行または空白行で追加する場所の特定とセット
            If pro_srtCdtn.intTimeKbn.Length <> 3 Then
                If SecondRowMeisaiMax > 3 Then
                    For lngSpc As Long = 4 To SecondRowMeisaiMax
                        ' The template holds 3 rows per section, so Second-3 copied rows are
                        ' inserted (7 gives 4). The lower section goes first because its insertion
                        ' point is a fixed 11 rows below the upper one, and upper insertions would
                        ' move it down.
                        subRowInsertCopied(c_list_col.time_interval - 15 + fncGetRowStart + 1, c_list_col.time_interval - 15 + fncGetRowStart + 2)
                    Next
                End If
            End If

            If FirstRowMeisaiMax > 3 Then
                For lngSpc As Long = 4 To FirstRowMeisaiMax
                    ' One copied row is inserted per row beyond the template's 3; for example, a
                    ' count of 5 inserts 2 rows.
                    subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)
                Next
            End If

            ' Never less than 3, because the template keeps 3 rows even when fewer are used; the
            ' lower section rows in subSetRowColInfo and subOutputListData are offset by this
            ' value.
            prm_RowCntUp = IIf(FirstRowMeisaiMax > 3, FirstRowMeisaiMax, c_list.row_max)

            '2食種
            If pro_srtCdtn.kijun_shokusuu = clsEnum.e_kijun_shokusuu.shokusyu Then

                ' In meal-type count mode, a comment line is placed below the last section.
                Dim lngRow As Integer = 0
                Dim lngTimeSyumoku As Integer = 1
                Dim lngTimeL As Integer = 3

                ' For example, First=5 and Second=4 give 5+12=17; the lower section adds 4+11-3=8
                ' for 25, and the final +1 gives row 26.
                lngRow = CInt(If(FirstRowMeisaiMax < lngTimeL, lngTimeL, FirstRowMeisaiMax) + pri_AddRowCnt)
                If pro_srtCdtn.intTimeKbn.Length <> 3 Then
                    lngRow += CInt(If(SecondRowMeisaiMax < lngTimeL, lngTimeL, SecondRowMeisaiMax) + c_list.section_span - 3)
                End If
                ' The extra 1 leaves one row between the list and the comment; that row is shrunk
                ' below.
                lngRow += 1

                subDataItemSet(lngTimeSyumoku, lngRow, pro_conShijiRyoShokuComment)
                ' The comment row is set to height 16 and the row above it to 3, so the gap row is
                ' nearly invisible.
                Call subSetRowHeight(lngRow, 16)
                Call subSetRowHeight(lngRow - 1, 3)
            End If

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' データ出力処理
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_intShokushu"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <param name="prm_strNinzuuKey"></param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_strDate As String, _
                              ByVal prm_intShokushu As Integer, _
                              ByVal prm_lngMeisaiCnt As Long, _
                              ByVal prm_blnKeiSonotaFlg As Boolean, _
                              ByVal prm_strNinzuuKey As clsHPrintChouriShiji.strNinzuuKey)
        ' Writes the date in Japanese form and the meal-type name on row 3, then the head-count
        ' blocks and the list; prm_lngMeisaiCnt is the upper section's row count from
        ' subPageFormat.
        Try
            '献立日付出力
            subDataItemSet(c_header_col.konDate, 3, pro_clsDate.fncGetYmdJp(prm_strDate, True, True))

            '食種
            subDataItemSet(c_header_col.shokushu, 3, pro_clsCom.fncGetShokushuNm(prm_intShokushu))

            ' Writes the date in Japanese form and the meal-type name on row 3, then the
            ' head-count blocks and the list; prm_lngMeisaiCnt is the upper section's row count
            ' from subPageFormat.
            Call subSetOutputNinzuu(prm_strNinzuuKey, prm_lngMeisaiCnt)

            Call subOutputListData(prm_strDate, prm_lngMeisaiCnt, prm_blnKeiSonotaFlg)

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 一覧データ出力処理
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_strDate As String, ByVal prm_lngMeisaiCnt As Long, ByVal prm_blnKeiSonotaFlg As Boolean)
        ' Writes pro_ListPrintInfo onto the sheet in order, moving pro_intRowCnt down as it goes
        ' and switching band and section at each time header.
        Try
            Dim strRyoNm As String = ""
            Dim intTimeKbnCtl As Integer = -1
            Dim intRyoNoCtl As Integer = -1
            Dim intTimeKbnCnt As Integer = 0
            Dim intColNum As Integer = 0
            ' intMeisaiCnt is the number of instruction lines of the current dish;
            ' intMeisaiCnt_kaishi is the number of rows printed since that dish began.
            Dim intMeisaiCnt As Integer = 0
            Dim intMeisaiCnt_kaishi As Integer = 0
            Dim strPrintInfo As clsHPrintChouriShiji.srtPrintInfo

            Dim intRow As Integer

            Dim objAry As ArrayList
            Dim lngRowCnt As Integer

            Dim strMark As String
            Dim decKiriTmp As Decimal
            Dim decKiri As Decimal

            For Each strPrintInfo In pro_ListPrintInfo

                If strPrintInfo.intKbn = clsHPrintChouriShiji.c_data_kbn.tmk Then

                    ' Band index: times 1 and 2 go to the left band, 3 and 4 to the middle, and
                    ' all others (5 to 7) to the right.
                    Select Case strPrintInfo.intTimeKbn

                        Case 1, 2

                            intTimeKbnCnt = 0

                        Case 3, 4

                            intTimeKbnCnt = 1

                        Case Else

                            intTimeKbnCnt = 2

                    End Select

                    '出力イベント区分で、かつ、表示区分が1またはイベント区分が変わった時
                    If (Not prm_blnKeiSonotaFlg) Or _
                       (Not strPrintInfo.intTimeKbn = 7) Then

                        ' Each time restarts at row 12; lower-section times 2, 4, 6 and 7 move
                        ' down by the upper row count plus 8, so an upper count of 3 gives row 23.
                        pro_intRowCnt = c_list.row_start_item
                        Select Case strPrintInfo.intTimeKbn

                            Case 2, 4, 6, 7

                                pro_intRowCnt += prm_lngMeisaiCnt + 8

                        End Select

                    Else

                        ' Time 7 after time 6 continues in the same band: one blank row, plus any
                        ' instruction lines of time 6's last dish that ran past its printed rows.
                        pro_intRowCnt += 1

                        If intMeisaiCnt > intMeisaiCnt_kaishi Then
                            pro_intRowCnt += (intMeisaiCnt - intMeisaiCnt_kaishi)
                        End If

                    End If

                    ' Resetting the dish control means the first dish of a new time draws no
                    ' divider and adds no instruction overflow.
                    intRyoNoCtl = -1

                End If

                ' Band column offset: 0, 26 or 52.
                intColNum = intTimeKbnCnt * c_list_col.time_interval

                If strPrintInfo.intKbn = clsHPrintChouriShiji.c_data_kbn.ryo Then

                    If Not intRyoNoCtl = -1 Then
                        '調理指示以外で料理が切り替わった時
                        If intMeisaiCnt > intMeisaiCnt_kaishi Then
                            ' Moves below the previous dish's instruction lines when they
                            ' outnumber its printed rows; 5 lines against 3 rows moves 2 rows.
                            pro_intRowCnt += (intMeisaiCnt - intMeisaiCnt_kaishi)
                        End If

                        ' Draws a thin top border across the band's 25 columns to separate dishes.
                        Call subSetLineTop(1 + intColNum, intColNum + c_list_col.time_interval - 1, pro_intRowCnt _
                                           , AdvanceSoftware.VBReport7.BorderStyle.Thin, 1879048200, True)
                    End If

                    If pro_GmnInfo.sgGmnNo = 25232 Then
                        '料理の場合は調理指示行の取得とカウントクリア
                        intRow = pro_intRowCnt
                        ' Instruction lines start on the dish's own row in the right-hand column,
                        ' and their count is kept for the overflow check at the next dish or time
                        ' 7 header.
                        intMeisaiCnt = 0

                        ' Same key as in subOvrDataSet: time digits followed by dish digits.
                        If pro_ListPrintInfo_Chouri.ContainsKey(Integer.Parse(strPrintInfo.intTimeKbn & strPrintInfo.intRyoNo)) Then
                            '条件:格納されてる時

                            'コレクション格納
                            objAry = pro_ListPrintInfo_Chouri(Integer.Parse(strPrintInfo.intTimeKbn & strPrintInfo.intRyoNo))
                            '配列数分出力
                            For lngRowCnt = 0 To objAry.Count - 1
                                subDataItemSet(c_list_col.kiri_chou + intColNum, intRow, objAry(lngRowCnt).ToString)
                                intRow = intRow + 1
                            Next lngRowCnt

                            'ページ計算後の行数を出力
                            intMeisaiCnt = objAry.Count

                        End If

                    End If

                    ' Restarts the printed-row count for each dish; the dish line itself is
                    ' counted at the end of this pass.
                    intMeisaiCnt_kaishi = 0
                End If

                Select Case strPrintInfo.intKbn

                    Case c_data_kbn.tmk

                        ' A time header is wrapped in ＜＞ and a dish in 【】; the dish text also goes
                        ' through fncConvMaeRyoName.
                        strRyoNm = "＜" & strPrintInfo.strKonNm & "＞"

                    Case c_data_kbn.ryo

                        strRyoNm = "【" & strPrintInfo.strKonNm & "】"
                        strRyoNm = fncConvMaeRyoName(strRyoNm)

                    Case c_data_kbn.shn

                        strMark = "　"
                        ' The allergy mark replaces the leading full-width space only when both
                        ' the print option and the item flag are on.
                        If pro_srtCdtn.blnAlrMark And strPrintInfo.blnAlrFlg Then
                            strMark = clsShard.pub_strAryMark
                        End If

                        strRyoNm = strMark & strPrintInfo.strKonNm


                    Case c_data_kbn.spc

                        strRyoNm = ""

                End Select

                '緑線残し対応
                If Not strPrintInfo.intKbn = clsHPrintChouriShiji.c_data_kbn.tmk _
                  Or (strPrintInfo.intTimeKbn = 6 _
                  Or strPrintInfo.intTimeKbn = 7) Then

                    ' Headers of times 1 to 5 are neither printed nor given a row; only time 6 and
                    ' 7 headers occupy a line, since those two share a band.
                    subDataItemSet(1 + intColNum, pro_intRowCnt, strRyoNm)
                End If


                If strPrintInfo.intKbn = clsHPrintChouriShiji.c_data_kbn.shn Then
                    ' With a non-zero unit code, the per-person value in that unit is printed;
                    ' otherwise the gram value.
                    If strPrintInfo.intHitoriTaniCd > 0 Then
                        subDataItemSet(c_list_col.hitori + intColNum, pro_intRowCnt, strPrintInfo.dblHitoriBun)
                    Else
                        subDataItemSet(c_list_col.hitori + intColNum, pro_intRowCnt, strPrintInfo.dblHitoriBunG)
                    End If
                    subDataItemSet(c_list_col.hitoritani + intColNum, pro_intRowCnt, strPrintInfo.strHitoriTaniNm)

                    ' Divides total usage by the conversion factor and rounds half-up to 2
                    ' decimals; a factor of 0 throws, and the Catch wraps the exception.
                    decKiriTmp = Decimal.Parse(strPrintInfo.dblShiyouryo) / Decimal.Parse(strPrintInfo.dblKanzan)
                    decKiri = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKiriTmp, 2)

                    ' A positive amount that rounds to 0.00 (for example 0.004) is shown as 0.01
                    ' so it does not look empty.
                    If decKiri = 0 AndAlso decKiriTmp > 0 Then
                        decKiri = 0.01D
                    End If

                    subDataItemSet(c_list_col.shiyouryo + intColNum, pro_intRowCnt, CDbl(decKiri))
                    subDataItemSet(c_list_col.shiyoutani + intColNum, pro_intRowCnt, strPrintInfo.strShiyouTani)

                    If pro_GmnInfo.sgGmnNo = 25233 Then

                        ' On screen 25233 the cut method takes the column used for instructions on
                        ' 25232.
                        subDataItemSet(c_list_col.kiri_chou + intColNum, pro_intRowCnt, strPrintInfo.strKirikata)

                    End If

                End If

                'コントロールブレイク項目の設定
                Select Case strPrintInfo.intKbn

                    Case c_data_kbn.tmk

                        intTimeKbnCtl = strPrintInfo.intTimeKbn

                    Case c_data_kbn.ryo

                        ' The stored dish number marks that a dish is under way, so the next dish
                        ' line draws a divider.
                        intRyoNoCtl = strPrintInfo.intRyoNo

                End Select

                '緑線残し対応
                If Not strPrintInfo.intKbn = clsHPrintChouriShiji.c_data_kbn.tmk _
                  Or (strPrintInfo.intTimeKbn = 6 _
                  Or strPrintInfo.intTimeKbn = 7) Then

                    ' Everything printed moves down one row and counts toward the current dish's
                    ' rows; headers of times 1 to 5 do not.
                    pro_intRowCnt += 1
                    intMeisaiCnt_kaishi += 1

                End If
            Next

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 人数出力処理
    ''' </summary>
    ''' <param name="prm_strNinzuuKey"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <remarks></remarks>
    Private Sub subSetOutputNinzuu(ByVal prm_strNinzuuKey As clsHPrintChouriShiji.strNinzuuKey, _
                                   ByVal prm_lngMeisaiCnt As Long)
        ' For each time kind, writes resident class names, cooking-form names, per-class and
        ' per-form head counts and meal totals into that time's block, using positions from
        ' subSetRowColInfo.
        Try


            '前回順序番号
            Dim intNyushoshaNoPre As Integer = 0
            '入所者区分カウンタ
            Dim intNyushoshaNo As Integer = 0

            ' A string key of time and class number maps to the column of that class's total cell;
            ' it is filled with the names and read when the meal totals are written.
            Dim intNinzuu_Base As Integer = 0
            Dim intColNum As Integer = 0

            '食数
            Dim dtQuery As DataTable
            Dim drQuery As DataRow

            '調理形状
            Dim intCkrCounter As Integer = 0
            Dim intChouriKeijouNo As Integer = 0

            '行列情報のハッシュテーブル
            Dim htRowCol As New Hashtable
            Dim intRow As Integer = 0
            Dim intColumn As Integer = 0

            ' intChouriKeijouCnt holds per-form counts of the class being read and is Nothing
            ' until the first class starts; intNyuushoushaCnt holds per-form counts of the whole
            ' time.
            Dim intChouriKeijouCnt() As Integer = Nothing
            Dim intNyuushoushaCnt() As Integer = Nothing

            'Spreadに値をセット

            '食数範囲ループ
            For Times As Integer = 1 To 6
                ' With three time kinds only, the lower-section times 2, 4 and 6 are skipped,
                ' because subPageFormat removed their rows.
                If Not (pro_srtCdtn.intTimeKbn.Length = 3 _
                    And (Times = 2 OrElse Times = 4 OrElse Times = 6)) Then
                    '変数設定
                    Call subSetRowColInfo(Times, prm_lngMeisaiCnt)

                    '入所者区分項目出力
                    For i As Integer = 1 To pro_NyusyoshaInfo.Length - 1

                        ' Class i's name goes 4 columns per class to the right; the totals cell
                        ' key is time followed by the class number, for example 32.
                        intColNum = pri_strRowColInfo.intColStart_Nkbn + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (i - 1)
                        subDataItemSet(intColNum, pri_strRowColInfo.intRowCount_Nkbn, pro_NyusyoshaInfo(i).strName)

                        '入所者区分ループ
                        htRowCol(Times & pro_NyusyoshaInfo(i).intNo) = pri_strRowColInfo.intColStartKei + ((c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1)) * (i - 1)
                    Next
                    '  調理形状ループ
                    For i As Integer = 1 To pro_NyusyoshaInfo.Length
                        ' Form names fill two per row: odd forms start a new row in the first
                        ' column and even forms share it in the second, so forms 1 to 5 take three
                        ' rows.
                        intCkrCounter = pri_strRowColInfo.intRowStart_Ckr - 1

                        For j As Integer = 1 To pro_ChokeiInfo.Length - 1

                            If j Mod 2 = 0 Then
                                intColNum = pri_strRowColInfo.intColStart_Ckr_2 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (i - 1)
                            Else
                                intColNum = pri_strRowColInfo.intColStart_Ckr_1 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (i - 1)
                                intCkrCounter = intCkrCounter + 1
                            End If

                            subDataItemSet(intColNum, intCkrCounter, pro_ChokeiInfo(j).strName)
                        Next
                    Next

                    intNyuushoushaCnt = Nothing
                    ' Sized by the number of forms, with index 0 unused, and zeroed for each time
                    ' kind.
                    ReDim intNyuushoushaCnt(pro_ChokeiInfo.Length - 1)
                    For i As Integer = 1 To pro_ChokeiInfo.Length - 1
                        intNyuushoushaCnt(i) = 0
                    Next
                    intNyushoshaNoPre = 0
                    intChouriKeijouCnt = Nothing

                    Dim sqlWhere As String

                    ' The filter is built in stages; each String.Format fills only the
                    ' placeholders just appended, as the earlier ones are already replaced.
                    sqlWhere = "施設番号 = {0}"
                    sqlWhere = String.Format(sqlWhere, prm_strNinzuuKey.intShisetsu)

                    ' Time 6 also takes time 7 rows, because both share one head-count block.
                    If Times = 6 Then
                        sqlWhere = sqlWhere & " AND 時間区分 in({0},{1})"
                        sqlWhere = String.Format(sqlWhere, Times, 7)
                    Else
                        sqlWhere = sqlWhere & " AND 時間区分 = {0}"
                        sqlWhere = String.Format(sqlWhere, Times)
                    End If

                    sqlWhere = sqlWhere & " AND 食種区分 = {0} AND 献立枝番 = {1} AND 献立日 = '{2}'"
                    sqlWhere = String.Format(sqlWhere, prm_strNinzuuKey.intShokushuKbn, prm_strNinzuuKey.intKonEda, prm_strNinzuuKey.strKonDate)

                    'データセットより対象食種のデータを抽出
                    Dim drSyokusyu() As DataRow = pro_dt_Ninzuu.Select(sqlWhere)
                    ' Rows of one resident class must be adjacent; counts are flushed whenever the
                    ' class number changes, so a class appearing twice would overwrite its earlier
                    ' cells.
                    If drSyokusyu.Length > 0 Then
                        For Loop1 As Integer = 0 To drSyokusyu.Length - 1
                            intNyushoshaNo = drSyokusyu(Loop1)("入所者区分")

                            '入所者区分切り替わり時、料理中食数出力
                            If Not (intNyushoshaNoPre = intNyushoshaNo) Then

                                ' On a class change, the previous class's counts are written (two
                                ' per row, 4 columns per class); zero counts become blank cells.
                                If Not IsNothing(intChouriKeijouCnt) Then
                                    '調理形状計用行設定
                                    intCkrCounter = pri_strRowColInfo.intRowStart_Ckn - 1
                                    For j As Integer = 1 To intChouriKeijouCnt.Length - 1

                                        If j Mod 2 = 0 Then

                                            intColNum = pri_strRowColInfo.intColStart_Ckn_2 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (intNyushoshaNoPre - 1)

                                        Else

                                            intColNum = pri_strRowColInfo.intColStart_Ckn_1 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (intNyushoshaNoPre - 1)

                                            intCkrCounter = intCkrCounter + 1

                                        End If

                                        If intChouriKeijouCnt(j) = 0 Then

                                            subDataItemSet(intColNum, intCkrCounter, "")

                                        Else
                                            subDataItemSet(intColNum, intCkrCounter, intChouriKeijouCnt(j))
                                        End If
                                    Next
                                End If
                                intChouriKeijouCnt = Nothing
                                ' A fresh zeroed array is created for each class, sized like the
                                ' form list.
                                ReDim intChouriKeijouCnt(pro_ChokeiInfo.Length - 1)
                                For i As Integer = 1 To intChouriKeijouCnt.Length - 1
                                    intChouriKeijouCnt(i) = 0
                                Next
                            End If

                            'スプレッド出力用変数への格納
                            intChouriKeijouNo = drSyokusyu(Loop1)("調理形状番号")
                            intNinzuu_Base = drSyokusyu(Loop1)("件数")

                            ' Maps the form number to its array position, then adds 件数 to both the
                            ' class's count and the time-wide count.
                            intChouriKeijouCnt(pro_ChokeiInfo_Idx(intChouriKeijouNo)) = intChouriKeijouCnt(pro_ChokeiInfo_Idx(intChouriKeijouNo)) + intNinzuu_Base

                            '食数計算用変数の格納
                            intNyuushoushaCnt(pro_ChokeiInfo_Idx(intChouriKeijouNo)) = intNyuushoushaCnt(pro_ChokeiInfo_Idx(intChouriKeijouNo)) + intNinzuu_Base

                            '入所者No保持
                            intNyushoshaNoPre = intNyushoshaNo

                        Next
                        '最後の入所者分処理
                        intCkrCounter = pri_strRowColInfo.intRowStart_Ckn - 1
                        ' The loop only flushes on a change, so the last class is written here
                        ' with the same layout.
                        For j As Integer = 1 To intChouriKeijouCnt.Length - 1
                            If j Mod 2 = 0 Then

                                intColNum = pri_strRowColInfo.intColStart_Ckn_2 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (intNyushoshaNoPre - 1)

                            Else

                                intColNum = pri_strRowColInfo.intColStart_Ckn_1 + (c_nyushoshanm_col.nyushoshanm_ko_2 - c_nyushoshanm_col.nyushoshanm_ko_1) * (intNyushoshaNoPre - 1)

                                intCkrCounter = intCkrCounter + 1

                            End If

                            If intChouriKeijouCnt(j) = 0 Then

                                subDataItemSet(intColNum, intCkrCounter, "")

                            Else
                                subDataItemSet(intColNum, intCkrCounter, intChouriKeijouCnt(j))
                            End If
                        Next

                    End If

                    '食数計出力
                    intCkrCounter = pri_strRowColInfo.intRowStart_Ttl - 1
                    ' Per-form totals of the whole time use the same two-per-row layout in the
                    ' total columns, again with blanks for zero.
                    For j As Integer = 1 To intNyuushoushaCnt.Length - 1

                        If j Mod 2 = 0 Then

                            intColNum = pri_strRowColInfo.intColStart_Ttl_2

                        Else

                            intColNum = pri_strRowColInfo.intColStart_Ttl_1

                            intCkrCounter = intCkrCounter + 1

                        End If

                        If intNyuushoushaCnt(j) = 0 Then

                            subDataItemSet(intColNum, intCkrCounter, "")

                        Else
                            subDataItemSet(intColNum, intCkrCounter, intNyuushoushaCnt(j))
                        End If
                    Next
                    '食数合計出力

                    '-時-
                    intRow = 0
                    intColumn = 0

                    '合計
                    Dim intNinzuuKei(5) As Integer
                    Dim intNyuushoushaTootal As Integer = 0

                    ' Meal totals are only written when the shared count view exists; its
                    ' RowFilter stays applied after this method returns.
                    If Not IsNothing(pro_dv_ytissu) Then
                        If pro_srtCdtn.kijun_shokusuu = clsEnum.e_kijun_shokusuu.shokusyu Then
                            If Times = 6 Then
                                ' Meal-type mode sums 食数1 to 食数5 of the matching rows, with time 6
                                ' again covering 7; this filter does not include the facility.
                                pro_dv_ytissu.RowFilter = String.Format("時間区分 in ({0},{1}) AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}'", _
                                                                            6, _
                                                                            7, _
                                                                            prm_strNinzuuKey.intShokushuKbn, _
                                                                            prm_strNinzuuKey.intKonEda, _
                                                                            prm_strNinzuuKey.strKonDate)
                            Else
                                pro_dv_ytissu.RowFilter = String.Format("時間区分={0} AND 食種区分={1} AND 献立枝番={2} AND 献立日='{3}'", _
                                                                            Times, _
                                                                            prm_strNinzuuKey.intShokushuKbn, _
                                                                            prm_strNinzuuKey.intKonEda, _
                                                                            prm_strNinzuuKey.strKonDate)
                            End If

                            'データセットよりデータ取得
                            dtQuery = pro_dv_ytissu.ToTable()

                            ' The filtered copy is disposed when the block ends.
                            Using dtQuery
                                '食数計算
                                For intDataRow As Integer = 0 To dtQuery.Rows.Count - 1
                                    drQuery = dtQuery.Rows(intDataRow)

                                    For intShokusuu As Integer = 1 To 5

                                        ' Each row adds its five meal counts; index 0 of
                                        ' intNinzuuKei stays unused.
                                        intNinzuuKei(intShokusuu) += drQuery("食数" & intShokusuu.ToString)
                                    Next

                                    drQuery = Nothing
                                Next
                            End Using
                        Else
                            '食数クリア
                            For intShokusuu As Integer = 1 To 5

                                ' Outside meal-type mode all five totals stay 0 and are printed as
                                ' 0, not blank.
                                intNinzuuKei(intShokusuu) = 0

                            Next

                        End If
                        '計出力
                        If Times <> 6 Then
                            intRow = pri_strRowColInfo.intRowStartKei

                            '時(列)
                            For Times_r As Integer = 1 To 5

                                ' Each class total goes to the column stored under its
                                ' time-and-number key, which assumes classes numbered 1 to 5; time
                                ' 6 writes only the grand total.
                                intColumn = Integer.Parse(htRowCol(Times.ToString & Times_r.ToString))
                                subDataItemSet(intColumn, intRow, intNinzuuKei(Times_r))

                            Next
                        End If

                        '行合計
                        For Times_r As Integer = 1 To 5

                            ' The grand total is the sum of the five class totals, written in the
                            ' _Kei column of the totals row.
                            intNyuushoushaTootal = intNyuushoushaTootal + intNinzuuKei(Times_r)

                        Next
                        intRow = pri_strRowColInfo.intRowStart_Ttl_kei
                        intColumn = pri_strRowColInfo.intColStart_Ttl_Kei
                        subDataItemSet(intColumn, intRow, intNyuushoushaTootal)

                    End If
                End If

            Next

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 行列情報取得処理
    ''' </summary>
    ''' <param name="prm_TimeKbn">時程区分</param>
    ''' <remarks></remarks>
    Private Sub subSetRowColInfo(ByVal prm_TimeKbn As clsEnum.e_time_kbn, ByVal prm_lngMeisaiCnt As Long)
        ' Loads pri_strRowColInfo for one time kind. Odd times use fixed upper rows (names 5,
        ' forms from 6, class totals 9). Even times use rows offset by the upper row count, for
        ' example names at count+13, which is 16 for a count of 3. Time 7 has no case and shares
        ' time 6.
        Try
            Select Case prm_TimeKbn

                Case 1

                    '--------------------------------------
                    ' 20130617 "粥"削除対応
                    '--------------------------------------
                    '粥-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_bf_1
                    pri_strRowColInfo.intRowCount_Nkbn = c_ninzuu.row_start_nyushoshanm_t

                    '粥-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_bf_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_bf_2
                    pri_strRowColInfo.intRowStart_Ckr = c_ninzuu.row_start_ninzuu_t

                    '粥-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_bf_2
                    pri_strRowColInfo.intRowStartKei = c_ninzuu.row_start_ninzuu_kei_t

                    '粥-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_bf_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_bf_2
                    pri_strRowColInfo.intRowStart_Ckn = c_ninzuu.row_start_ninzuu_t

                    '粥-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_ninzuu_bf_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_ninzuu_bf_2
                    pri_strRowColInfo.intRowStart_Ttl = c_ninzuu.row_start_ninzuu_t
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_bf_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = c_ninzuu.row_start_ninzuu_kei_t

                Case 2

                    '十-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_10_1
                    ' Lower block rows follow the upper list: names at count+13, forms and counts
                    ' from count+14, class totals at count+17.
                    pri_strRowColInfo.intRowCount_Nkbn = prm_lngMeisaiCnt + c_list.row_start_item + 1

                    '十-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_10_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_10_2
                    pri_strRowColInfo.intRowStart_Ckr = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '十-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_10_2
                    pri_strRowColInfo.intRowStartKei = prm_lngMeisaiCnt + c_list.row_start_item + 5

                    '十-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_10_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_10_2
                    pri_strRowColInfo.intRowStart_Ckn = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '十-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_Ninzuu_10_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_Ninzuu_10_2
                    pri_strRowColInfo.intRowStart_Ttl = prm_lngMeisaiCnt + c_list.row_start_item + 2
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_10_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = prm_lngMeisaiCnt + c_list.row_start_item + 5

                Case 3

                    '青-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_l_1
                    ' The middle band uses the upper rows with columns 26 further right.
                    pri_strRowColInfo.intRowCount_Nkbn = c_ninzuu.row_start_nyushoshanm_t

                    '青-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_l_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_l_2
                    pri_strRowColInfo.intRowStart_Ckr = c_ninzuu.row_start_ninzuu_t

                    '青-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_l_2
                    pri_strRowColInfo.intRowStartKei = c_ninzuu.row_start_ninzuu_kei_t

                    '青-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_l_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_l_2
                    pri_strRowColInfo.intRowStart_Ckn = c_ninzuu.row_start_ninzuu_t

                    '青-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_Ninzuu_l_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_Ninzuu_l_2
                    pri_strRowColInfo.intRowStart_Ttl = c_ninzuu.row_start_ninzuu_t
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_l_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = c_ninzuu.row_start_ninzuu_kei_t

                Case 4

                    '青3-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_3_1
                    ' Same lower rows as time 2 in the middle band.
                    pri_strRowColInfo.intRowCount_Nkbn = prm_lngMeisaiCnt + c_list.row_start_item + 1

                    '青3-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_3_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_3_2
                    pri_strRowColInfo.intRowStart_Ckr = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '青-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_3_2
                    pri_strRowColInfo.intRowStartKei = prm_lngMeisaiCnt + c_list.row_start_item + 5

                    '青-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_3_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_3_2
                    pri_strRowColInfo.intRowStart_Ckn = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '青-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_Ninzuu_3_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_Ninzuu_3_2
                    pri_strRowColInfo.intRowStart_Ttl = prm_lngMeisaiCnt + c_list.row_start_item + 2
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_3_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = prm_lngMeisaiCnt + c_list.row_start_item + 5

                Case 5

                    '全-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_d_1
                    ' The right band uses the upper rows from column 54.
                    pri_strRowColInfo.intRowCount_Nkbn = c_ninzuu.row_start_nyushoshanm_t

                    '全-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_d_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_d_2
                    pri_strRowColInfo.intRowStart_Ckr = c_ninzuu.row_start_ninzuu_t

                    '全-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_d_2
                    pri_strRowColInfo.intRowStartKei = c_ninzuu.row_start_ninzuu_kei_t

                    '全-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_d_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_d_2
                    pri_strRowColInfo.intRowStart_Ckn = c_ninzuu.row_start_ninzuu_t

                    '全-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_Ninzuu_d_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_Ninzuu_d_2
                    pri_strRowColInfo.intRowStart_Ttl = c_ninzuu.row_start_ninzuu_t
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_d_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = c_ninzuu.row_start_ninzuu_kei_t

                Case 6

                    '全-入所者区分
                    pri_strRowColInfo.intColStart_Nkbn = c_nyushoshanm_col.nyushoshanm_ko_1
                    ' Same lower rows as time 2, in the right band shared with time 7.
                    pri_strRowColInfo.intRowCount_Nkbn = prm_lngMeisaiCnt + c_list.row_start_item + 1

                    '全-ｎ手-調理形状
                    pri_strRowColInfo.intColStart_Ckr_1 = c_ninzuu_col.chourikeijoryaku_ko_1
                    pri_strRowColInfo.intColStart_Ckr_2 = c_ninzuu_col.chourikeijoryaku_ko_2
                    pri_strRowColInfo.intRowStart_Ckr = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '全-調理形状計
                    pri_strRowColInfo.intColStartKei = c_ninzuu_col.ninzuu_ko_2
                    pri_strRowColInfo.intRowStartKei = prm_lngMeisaiCnt + c_list.row_start_item + 5

                    '全-人数
                    pri_strRowColInfo.intColStart_Ckn_1 = c_ninzuu_col.ninzuu_ko_1
                    pri_strRowColInfo.intColStart_Ckn_2 = c_ninzuu_col.ninzuu_ko_2
                    pri_strRowColInfo.intRowStart_Ckn = prm_lngMeisaiCnt + c_list.row_start_item + 2

                    '全-計
                    pri_strRowColInfo.intColStart_Ttl_1 = c_ninzuu_col.total_Ninzuu_ko_1
                    pri_strRowColInfo.intColStart_Ttl_2 = c_ninzuu_col.total_Ninzuu_ko_2
                    pri_strRowColInfo.intRowStart_Ttl = prm_lngMeisaiCnt + c_list.row_start_item + 2
                    pri_strRowColInfo.intColStart_Ttl_Kei = c_ninzuu_col.total_ninzuu_ko_Kei
                    pri_strRowColInfo.intRowStart_Ttl_kei = prm_lngMeisaiCnt + c_list.row_start_item + 5

            End Select

        Catch ee As clsShard.ThrowException
            ee.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

End Class
