''' <summary>
''' Builds a monthly meal-count sheet for one facility: a grid of seven time categories by day of
''' the month, with per-day, per-category and block totals, then a footer of grand totals.
''' subSetCondition must run first, since it fixes the month range and pro_intEndDay, which size
''' every array and every day-column loop. fncOvrInitBefore, fncOvrGetDataTable and
''' subOvrHeadItemSet override base-class steps. For each block, a derived class fills
''' pro_ListPrintInfo through subSaveShs, prints it with subOutputData and adds it to the grand
''' totals with subAddAllShs; subOutputFooter then writes those totals. Derived classes supply the
''' column layout, the footer row and the sort order.
''' </summary>
Public Class clsHPrintShokusuuList_M
    Inherits clsBasePrint

    ''' <summary>
    ''' Created in the constructor with this instance; it supplies the time category names, the data
    ''' check and the type count.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

#Region "列挙体"

    ''' <summary>
    ''' Print conditions captured by subSetCondition; srtDate holds the month's first and last day
    ''' as yyyyMMdd text, and strDate holds the year-month as passed in.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim strDate As String
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure

    ''' <summary>
    ''' Counts for one block, indexed [time category 1-7, day 1-pro_intEndDay]; the code here never
    ''' uses index 0 of either dimension. blnShs marks cells that received a value, so subOutputData
    ''' writes only those cells, including stored zeros.
    ''' </summary>
    Protected Structure srtPrintInfo
        Dim lngShs(,) As Long
        Dim blnShs(,) As Boolean
        Dim lngShsSum_D() As Long       '日計
        Dim lngShsSum_T() As Long       '時間区分計
        Dim lngShsSum As Long           'ａ計
        ''' <summary>
        ''' Must be called with pro_intEndDay before subSaveShs; the ReDims replace any earlier
        ''' arrays, so calling it again starts the block from zero.
        ''' </summary>
        Public Sub init(prm_intDayCnt As Integer)
            '初期化
            ReDim lngShs(7, prm_intDayCnt)
            ReDim blnShs(7, prm_intDayCnt)
            ReDim lngShsSum_D(prm_intDayCnt)
            ReDim lngShsSum_T(7)
            lngShsSum = 0

            For intR As Integer = 1 To 7
                For intC As Integer = 1 To prm_intDayCnt
                    blnShs(intR, intC) = False
                Next
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' row_start_item 7 is the first detail row; row_span 8 equals the 7 time rows plus the daily
    ''' total row written for each block.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 1        'ヘッダー開始行
        row_start_header_m = 5      'ヘッダー開始行
        row_start_item = 7        '明細開始行
        row_span = 8            '明細間隔
    End Enum

    ''' <summary>
    ''' Header cell columns used by subOvrHeadItemSet; shisetsu and date_YM share column 1 because
    ''' they sit on different rows.
    ''' </summary>
    Private Enum c_header_col 'ヘッダーのカラー
        title = 9               'ﾀｲﾄﾙ
        shisetsu = 1           '施設
        date_YM = 1             '献立日付
        shurui = 2              '献立種類
        print_date = 34            '印刷日付
        ouin = 26                    '延数
        ouin_offx = 5         '延数オフセット
    End Enum


    Protected Const pro_conMaxTimekbnCnt As Integer = 7

    Protected pro_srtCdtn As srtCdtn
    Protected pro_ListPrintInfo As srtPrintInfo

    ''' <summary>
    ''' Grand totals over all blocks, filled by subAddAllShs and printed by subOutputFooter;
    ''' fncOvrInitBefore sizes the array to 0..pro_intEndDay.
    ''' </summary>
    Protected pro_lngShsAllSum_D() As Long       '日計合計
    Protected pro_lngShsAllSum As Long           'ａ計合計

    ''' <summary>
    ''' Time category short names keyed by Integer 1 to 7, as read by subDataTimeKbnNm;
    ''' fncOvrInitBefore replaces this table.
    ''' </summary>
    Protected pro_TimeKbnNmList As New Hashtable   '時間区分名

    ''' <summary>
    ''' Last day of the selected month; it bounds the day arrays and the number of day columns, so
    ''' day d sits in column pro_intCol_day_start + d - 1.
    ''' </summary>
    Protected pro_intEndDay As Integer          '末尾非表示用

    ''' <summary>
    ''' Layout values with no default set here; they stay zero unless a derived constructor sets
    ''' them before output runs.
    ''' </summary>
    Protected pro_intRowStartFooter As Integer
    Protected pro_intCol_time_kbn As Integer
    Protected pro_intCol_day_start As Integer
    Protected pro_intCol_sum As Integer

#End Region

    Public Sub New(prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    Public Overridable Sub subSetCondition(prm_intShisetsuNo As Integer, prm_strShisetsuNm As String,
            prm_strDate As String, prm_intShokushuNo As Integer, prm_strShokushuNm As String,
            prm_intKonKind As clsEnum.e_kon_kind, prm_strKonKindNm As String)

        '施設
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        '日付範囲
        pro_srtCdtn.srtDate.strS = prm_strDate & "01"
        ' strS is the year-month plus 01, the first day; strE is the last day as yyyyMMdd text,
        ' which the day parse below depends on.
        pro_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

        pro_srtCdtn.strDate = prm_strDate


        '食種
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pro_srtCdtn.intKonKind = prm_intKonKind
        pro_srtCdtn.strKonKindNm = prm_strKonKindNm


        ' Characters 6-7 of the yyyyMMdd end date are the day, so a 30-day month gives 30 and a
        ' 31-day month gives 31; this has to happen before fncOvrInitBefore sizes arrays from it.
        pro_intEndDay = Integer.Parse(pro_srtCdtn.srtDate.strE.Substring(6, 2))

    End Sub

    ''' <summary>
    ''' Runs setup in order: detail start row, time category names, grand-total arrays sized from
    ''' pro_intEndDay, then the existence check; returns False after the no-data message when
    ''' nothing matches.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            '1枚当たりの段数   6段
            subSetRowStart(c_list.row_start_item)

            '時間区分名を取得
            pro_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")

            '実人数合計初期化
            ReDim pro_lngShsAllSum_D(pro_intEndDay)
            pro_lngShsAllSum = 0

            '実績が入っているかを返す
            If Not fncChkDataExist() Then
                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName, "",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                Return False
            End If

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException is rethrown after this method is added to its route; any other
            ' exception is wrapped into one, so callers see a single exception type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Checks the same facility, kind and date range as the query; a type number of 1 or more is
    ''' passed through, and any other value, including the all-types -2, becomes -1.
    ''' </summary>
    Protected Function fncChkDataExist() As Boolean

        Try
            Return pro_clsHPrintFunc.fncChkShsDataExist(pro_srtCdtn.intKonKind,
                    pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS,
                    pro_srtCdtn.srtDate.strE, CInt(IIf(pro_srtCdtn.srtShokushu.intNo >= 1,
                                             pro_srtCdtn.srtShokushu.intNo, -1)))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Builds the WHERE text and a tab-separated argument holding start date, end date and ORDER
    ''' BY, then fetches the s_shs28 data kind.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim strwhere As String
        Dim strorderby As String
        Dim strdateC As String

        Try
            strwhere = ""
            strorderby = ""

            Dim strwhere_base As String = "M_施設.施設番号 = {0} "
            ' The facility is always filtered; the type filter appended next has three cases: -2
            ' adds nothing, 1 or more selects that one type, and any other value (0, -1) keeps
            ' only 食種区分 above 0.
            strwhere = String.Format(strwhere_base, pro_srtCdtn.srtShisetsu.intNo)


            '食種区分
            If pro_srtCdtn.srtShokushu.intNo = -2 Then
                '指定なしの場合何もしない
            ElseIf pro_srtCdtn.srtShokushu.intNo >= 1 Then
                '個別指定の場合
                strwhere_base = "AND M_施設食種.食種区分 = {0} " & Environment.NewLine
                strwhere &= String.Format(strwhere_base, pro_srtCdtn.srtShokushu.intNo)
            Else
                'チェックリスト関連は出さない
                strwhere &= "AND M_施設食種.食種区分 > 0 " & Environment.NewLine
            End If

            'ソート設定
            strorderby = fncGetSqlOrderBy()

            '条件文字列の区切りはプロシージャー内で
            strwhere_base = pro_srtCdtn.srtDate.strS & vbTab &
                pro_srtCdtn.srtDate.strE
            '↓条件追加ごとに vbTabを先頭につける
            strdateC = strwhere_base & vbTab & strorderby
            ' Fields in strdateC are start date, end date, then ORDER BY; the empty ORDER BY from
            ' the base still leaves the third field present but empty.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs28, "", strwhere, "", strdateC, "")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Override point; the base returns no ordering, and a derived sheet that groups rows must
    ''' return an order that keeps each group's rows together.
    ''' </summary>
    Protected Overridable Function fncGetSqlOrderBy() As String

        '継承先によって違う
        Return ""

    End Function

    ''' <summary>
    ''' ヘッダー項目設定 名称設定
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Header rows are fixed: title and 延数 on row 1, facility on row 2, print date, year-month
        ' and kind on row 3; the day header follows on rows 5 and 6.
        Dim row As Integer

        Try
            '++++タイトル＆延数欄です。+++++++++++++++++++++++++++++++++++++++++++++++++
            '1行目(タイトル行)
            row = 1
            'タイトル
            subHeadItemSetTitle(c_header_col.title, row, "")
            '延数
            subHeadItemSetOuin(c_header_col.ouin, row, c_header_col.ouin_offx, 0)

            '施設
            row = 2
            subHeadItemSetItem(c_header_col.shisetsu, row, pro_srtCdtn.srtShisetsu.strNm, False)

            '印刷日付,日付,食事区分,献立
            row = 3
            '印刷日付
            subHeadItemSetPrintDate(c_header_col.print_date, row)

            '日付
            subHeadItemSetItem(c_header_col.date_YM, row, pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True), False)
            '食事区分
            subHeadItemSetItem(c_header_col.shurui, row, pro_srtCdtn.strKonKindNm, False)

            'ヘッダーのリスト部分の設定
            subHeadItemSet_List()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダーのリスト部分の設定
    ''' </summary>
    Protected Sub subHeadItemSet_List()

        ' For each day of the month, writes the day number on row 5 and its weekday in brackets on
        ' row 6; ParseExact needs strDate to be exactly yyyyMM, or it throws and the error is
        ' wrapped below.
        Try
            Dim col As Integer
            Dim row As Integer
            Dim txt As String

            '献立月(ベース)を変数に保持
            Dim dtmMonth As DateTime = DateTime.ParseExact(pro_srtCdtn.strDate & "01", "yyyyMMdd", Nothing)

            '日付フレーム
            For index As Integer = 1 To pro_intEndDay
                ' With a start column of 3, day 1 lands in column 3 and day 31 in column 33.
                col = pro_intCol_day_start + (index - 1)

                'その月の日付
                row = 5
                subHeadItemSetItem(col, row, index)

                '曜日
                txt = "(" & pro_clsDate.fncGetYoubiName(dtmMonth, clsEnum.e_week_fmt.str1) & ")"
                ' dtmMonth moves forward one day on each pass, so the weekday stays aligned with
                ' index.
                subHeadItemSetItem(col, row + 1, txt, False)

                '次の日付へ更新
                dtmMonth = dtmMonth.AddDays(1)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the seven time category names down one column from prm_intRow_S and 一日計 on the eighth
    ''' row, matching the eight rows subOutputData fills for a block.
    ''' </summary>
    Protected Sub subDataTimeKbnNm(prm_intCol As Integer, prm_intRow_S As Integer)
        Try
            Dim intRow As Integer
            Dim intIdx As Integer
            Dim strTimeKbnNm As String

            intRow = prm_intRow_S
            For intIdx = 1 To 7
                strTimeKbnNm = CStr(pro_TimeKbnNmList.Item(intIdx))
                subDataItemSet(prm_intCol, intRow, strTimeKbnNm, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                intRow += 1
            Next

            subDataItemSet(prm_intCol, intRow, "一日計", False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Stores one summed count for (time category, day) and adds it to the day, category and block
    ''' totals; the day comes from characters 6-7 of prm_strDate, so that text must be in yyyyMMdd
    ''' form. The time category must be 1-7 and the day 1-pro_intEndDay, or the array access throws.
    ''' prm_lngShs is ByRef and reset to 0, so the caller's accumulator starts fresh for the next
    ''' key.
    ''' </summary>
    Protected Sub subSaveShs(ByRef prm_lngShs As Long, prm_strDate As String, prm_intTimeKbn As Integer)
        Try
            Dim intDay As Integer

            intDay = Integer.Parse(prm_strDate.Substring(6, 2))

            ' A value of exactly -1 is not stored: the cell stays unflagged and adds to no total,
            ' but the accumulator is still reset.
            If prm_lngShs <> -1 Then
                pro_ListPrintInfo.blnShs(prm_intTimeKbn, intDay) = True
                pro_ListPrintInfo.lngShs(prm_intTimeKbn, intDay) = prm_lngShs

                '朝昼タ夜計
                '日の値
                pro_ListPrintInfo.lngShsSum_D(intDay) += prm_lngShs
                '時間区分
                pro_ListPrintInfo.lngShsSum_T(prm_intTimeKbn) += prm_lngShs
                'Ａ計
                pro_ListPrintInfo.lngShsSum += prm_lngShs
            End If

            prm_lngShs = 0

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prints the current block from pro_intRowCnt as seven category rows plus a daily total row,
    ''' then moves pro_intRowCnt down by 8. For a block at row 7, categories fill rows 7-13, daily
    ''' totals go on row 14, and the next block starts at 15.
    ''' </summary>
    Protected Sub subOutputData()
        Try
            Dim intCol As Integer
            Dim intRow As Integer
            Dim intTimeKbn As Integer
            Dim intDay As Integer
            Dim intDaySum As Integer

            '朝昼夕夜の一日のtotal
            intRow = pro_intRowCnt
            For intTimeKbn = 1 To 7
                'ページ毎の食数
                intCol = pro_intCol_day_start
                For intDay = 1 To pro_intEndDay
                    ' Only cells flagged by subSaveShs are written; the category total and every
                    ' daily total below are written even when zero.
                    If pro_ListPrintInfo.blnShs(intTimeKbn, intDay) = True Then
                        subDataItemSet(intCol, intRow, pro_ListPrintInfo.lngShs(intTimeKbn, intDay), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                    End If
                    intCol += 1
                Next

                '時間区分計
                intCol = pro_intCol_sum
                subDataItemSet(intCol, intRow, pro_ListPrintInfo.lngShsSum_T(intTimeKbn), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                intRow += 1
            Next

            '日計

            intCol = pro_intCol_day_start
            For intDaySum = 1 To pro_intEndDay
                subDataItemSet(intCol, intRow, pro_ListPrintInfo.lngShsSum_D(intDaySum), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                intCol += 1
            Next

            '総数
            intCol = pro_intCol_sum
            subDataItemSet(intCol, intRow, pro_ListPrintInfo.lngShsSum, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '一食種7行＋合計行1行 = 計8行
            pro_intRowCnt += 8
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current block's daily sums and total to the grand totals; it must run before
    ''' pro_ListPrintInfo is replaced for the next block, or that block's counts never reach the
    ''' footer.
    ''' </summary>
    Protected Sub subAddAllShs()
        Try
            Dim index As Integer

            For index = 1 To pro_intEndDay
                pro_lngShsAllSum_D(index) += pro_ListPrintInfo.lngShsSum_D(index)
            Next

            pro_lngShsAllSum += pro_ListPrintInfo.lngShsSum

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grand totals on prm_intRow, which the caller chooses, and leaves pro_intRowCnt on
    ''' that row.
    ''' </summary>
    Protected Sub subOutputFooter(prm_intRow As Integer)

        Dim intCol As Integer
        Dim enmKijunShokusuu As clsEnum.e_kijun_shokusuu
        Dim intDay As Integer

        Try
            '食数
            pro_intRowCnt = prm_intRow

            '日計
            intCol = pro_intCol_day_start
            For intDay = 1 To pro_intEndDay
                subDataItemSet(intCol, pro_intRowCnt, pro_lngShsAllSum_D(intDay), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                intCol += 1
            Next

            '総数
            intCol = pro_intCol_sum
            subDataItemSet(intCol, pro_intRowCnt, pro_lngShsAllSum, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '基準食数が【食種】の施設の場合
            enmKijunShokusuu = pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo, 0, "")
            ' When the facility's standard count is by type, a comment goes on the next row, two
            ' columns left of the first day column (column 1 when days start at 3).
            If enmKijunShokusuu = clsEnum.e_kijun_shokusuu.shokusyu Then
                subDataItemSet(pro_intCol_day_start - 2, pro_intRowCnt + 1,
                        pro_conRyoShokusuuComment, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

End Class
