' Prints one cooking-instruction sheet for each menu date, diet type and meal time. subOvrDataSet
' walks ingredient rows that must arrive grouped by those keys and by dish number. It buffers
' dish-name, ingredient and blank entries in pro_ListPrintInfo and counts how many sheet rows each
' dish needs. When the date/diet/time key changes, subPageFormat stretches the template if needed.
' subOutputData then writes the row-3 header cells, the headcount table (subSetOutputNinzuu) and
' the buffered list (subOutputListData), after which the code rules lines and starts a new sheet.
' The buffers are cleared for each page, and the sheet row cursor pro_intRowCnt moves only while
' the list is written.
Imports AdvanceSoftware.VBReport7
Imports ComCalLib.clsShard

''' <summary>
''' Supplies the 時間指定 sheet's cell positions to the base printer and replaces its data-set step with
''' the date/diet/time grouping below.
''' </summary>
Public Class clsHPrintChouriShiji_1
    Inherits clsHPrintChouriShiji

    'シート定数
    Private Const pri_conSheet As String = "時間指定"

    '列数定数
    Private Enum c_header_col

        ''' <summary>
        ''' title, shisetsu, sel, print_date and the ouin pair are handed to base fields in New,
        ''' while konDate, shokushu and timekbn are written directly in row 3 by subOutputData.
        ''' </summary>
        title = 11
        shisetsu = 1
        konDate = 1
        shokushu = 8
        sel = 16
        timekbn = 21
        print_date = 31
        ouin = 25
        ouin_offx = 0

    End Enum

    '候補リストの表定数
    Private Enum c_list

        ''' <summary>
        ''' The list begins at row 11 (registered in fncOvrInitBefore), the template holds rows up
        ''' to 70 before subPageFormat inserts more, and ruled lines and borders run to column 31.
        ''' </summary>
        row_start_header = 1        '1行目　ヘッダー行
        row_start_header_m = 5      '5行目　入所者名
        row_start_item = 11         '11行目項目開始行
        row_max = 70                '最大行数
        col_max = 31                '列数

    End Enum

    Private Enum c_list_col

        ''' <summary>
        ''' Sheet columns of the dish list, passed as the first (column) argument of subDataItemSet;
        ''' instruction lines go in column 23 starting on the dish-name row.
        ''' </summary>
        ryo_nm = 1  ' 料理名 ( ※項目名は元データカラム名に合わせた )
        hitori = 10
        hitoritani = 12
        hitorig = 13
        shiyouryo = 16
        shiyoutani = 19
        kirikata = 20
        chourishiji = 23

    End Enum

    '食数の表定数
    Private Enum c_ninzuu

        ''' <summary>
        ''' Resident group names sit in row 5 and shape rows start at row 6; each resident group
        ''' occupies a block five columns wide (col_num).
        ''' </summary>
        row_start_nyushoshanm = 5
        row_start_ninzuu = 6
        row_start_ninzuu_kei = 7
        row_max = 3
        col_num = 5

    End Enum

    Private Enum c_ninzuu_col

        ''' <summary>
        ''' Inside a group block, odd-numbered cooking shapes use the name/count pair at offsets 2
        ''' and 3 and even-numbered ones the pair at 4 and 5; cross-group shape totals use columns
        ''' 28 and 30, and the overall meal total uses column 31.
        ''' </summary>
        chourikeijoryaku_1 = 2
        ninzuu_1 = 3
        chourikeijoryaku_2 = 4
        ninzuu_2 = 5
        ninzuu_kei = 6
        total_chourikeijoryaku_1 = 27
        total_ninzuu_1 = 28
        total_chourikeijoryaku_2 = 29
        total_ninzuu_2 = 30
        total_ninzuu_kei = 31

    End Enum

    Private Enum c_nyushoshanm_col

        nyushoshanm_1 = 2
        nyushoshanm_2 = 7
        nyushoshanm_3 = 12
        nyushoshanm_4 = 17
        nyushoshanm_5 = 22

    End Enum

    ''' <summary>
    ''' Registers the sheet name and header columns in base fields, so they are in place before any
    ''' base printing step reads them.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        Me.pro_strSheetNm = pri_conSheet '料理印刷シート名

        Me.pro_intCol_title = c_header_col.title
        Me.pro_intCol_shisetsu = c_header_col.shisetsu
        Me.pro_intCol_sel = c_header_col.sel
        Me.pro_intCol_print_date = c_header_col.print_date
        Me.pro_intCol_ouin = c_header_col.ouin
        Me.pro_intCol_ouin_offx = c_header_col.ouin_offx

    End Sub

    ''' <summary>
    ''' オーバーライドイニシャライズ　ベース イニシャライズ処理前に呼ばれる
    ''' </summary>
    ''' <returns>True:正常終了</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' The list start row (11) is set before base initialisation; subPageFormat inserts
            ' rows relative to fncGetRowStart, and subOutputListData compares the row cursor
            ' against it.
            Call Me.subSetRowStart(c_list.row_start_item)   '１行目の最終行設定

            Return True

        Catch ex As ThrowException
            ' A ThrowException gets this class and method appended to its path and is rethrown
            ' unchanged; any other exception is wrapped with the same names. Every method here
            ' uses this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' オーバーライドヘッダー　データセット サブクラスからの処理追加など
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            ' Sheet rows needed by the current page's list, summed per dish as the larger of its
            ' list entries and its instruction lines; subPageFormat and subNewPageLine use it.
            Dim lngTotalRow As Long = 0
            Dim strKonDatePrev As String = ""       '献立日前回値
            Dim intShokushuPrev As Integer = -1     '食種区分前回値
            Dim intTimePrev As Integer = -1         '時間区分前回値
            Dim intRyoNoPrev As Integer = -1        '料理番号前回値
            ' Holds the previous row's 明細数, the slot count the closing dish is padded to.
            Dim intMeisai As Integer = -1           '料理名を格納した行以外の行数
            Dim strTimeNm As String = ""            '行の時間区分名

            Dim prtInfo As New srtPrintInfo

            ' intChouri is the instruction line count of the current dish; intChouriMeisai counts
            ' its list entries, including the name row and blanks.
            Dim intChouri As Integer = 0                '調理指示を格納する行数
            Dim intChouriMeisai As Integer = 0          '調理指示の行

            ' Entries placed after the current dish's name row; compared with 料理内表示番号 - 1 before
            ' each ingredient and with 明細数 when the dish closes.
            Dim intPrintIdx As Integer = 0

            Dim strNinzuuKey As New strNinzuuKey    '食種ごとの施設、時間、食種区分、献立枝番、献立日を持つ

            '人数表 施設情報用
            Dim intShisetsu As Integer = 0
            Dim intKonEda As Integer = 0

            Dim dt_row As DataRow                   '料理ごとの材料データの行

            Dim strKonDate As String
            Dim intShokushu As Integer
            Dim intTimeKbn As Integer
            Dim intRyoNo As Integer

            ' A group is closed whenever any key differs from the previous row, so input rows of
            ' one date/diet/time and one dish must be adjacent or they print as separate groups.
            For i As Integer = 0 To prm_dt.Rows.Count - 1

                dt_row = prm_dt.Rows(i)

                strKonDate = dt_row("献立日").ToString
                intShokushu = Integer.Parse(dt_row("食種区分"))
                intTimeKbn = Integer.Parse(dt_row("時間区分"))
                intRyoNo = Integer.Parse(dt_row("料理番号"))

                ' Facility and branch number are read from the first row only, and every page's
                ' headcount filter uses these values.
                If i = 0 Then

                    intShisetsu = Integer.Parse(dt_row("施設番号"))
                    intKonEda = Integer.Parse(dt_row("献立枝番"))

                End If

                ' Any key change closes the open dish: it is padded to 明細数 and its row need is
                ' added to lngTotalRow before any page output, so the page total includes it.
                If strKonDate <> strKonDatePrev _
                    Or intShokushu <> intShokushuPrev _
                    Or intTimeKbn <> intTimePrev _
                    Or intRyoNo <> intRyoNoPrev Then
                    '献立情報が前レコードのものと異なる場合

                    If intRyoNoPrev <> -1 Then

                        ' Pads the closed dish with blank rows up to its 明細数. This padding and the
                        ' one before each material row stop only when the counter equals the
                        ' target, so 料理内表示番号 must rise within a dish and never exceed 明細数.
                        '明細　空行追加
                        Call subAddSpcRows(intPrintIdx, intMeisai, intChouriMeisai)

                        ' A dish with a name row, 4 ingredients and 1 blank has 6 entries; with 8
                        ' instruction lines it adds 8 rows, since the instructions run below the
                        ' list entries.
                        lngTotalRow = lngTotalRow + IIf(intChouriMeisai > intChouri, intChouriMeisai, intChouri)

                        intChouriMeisai = 0
                        intChouri = 0
                        intPrintIdx = 0

                    End If

                    ' A change of date, diet or time (but not of dish alone) ends the page.
                    If strKonDate <> strKonDatePrev _
                    Or intShokushu <> intShokushuPrev _
                    Or intTimeKbn <> intTimePrev Then
                        '献立情報または食種が前レコードのものと異なる場合

                        If strKonDatePrev <> "" Then   '(対象となる時）前レコードの献立表示、データ出力

                            ' Rows are inserted before any cell is written, so the list and its
                            ' rules land on rows that already exist.
                            Call Me.subPageFormat(lngTotalRow)  '明細の行数が画像の行数の最大を超えている場合の処理

                            '入数 施設情報格納
                            strNinzuuKey.intShisetsu = intShisetsu
                            strNinzuuKey.intTimeKbn = intTimePrev
                            strNinzuuKey.intShokushuKbn = intShokushuPrev
                            strNinzuuKey.intKonEda = intKonEda
                            strNinzuuKey.strKonDate = strKonDatePrev

                            ' The previous-row values are used because the current row already
                            ' belongs to the next page.
                            Call Me.subOutputData(strKonDatePrev, intShokushuPrev, strTimeNm, strNinzuuKey)

                            '罫線印刷
                            Call Me.subNewPageLine(c_list_col.hitori, c_list.col_max, c_list.row_max, lngTotalRow, 0, False)

                            'シートを追加
                            Call Me.subNewPage(Me.pro_strSheetNm)

                        End If

                        '食種を初期化
                        intShokushuPrev = -1
                        intTimePrev = -1
                        intRyoNoPrev = -1

                        '合計人数を初期化
                        lngTotalRow = 0

                        'リストをクリア
                        Me.pro_ListPrintInfo.Clear()
                        Me.pro_ListPrintInfo_Chouri.Clear()

                    End If

                    '料理名を追加
                    prtInfo = Me.fncCreatePrintInfo(dt_row("料理名").ToString, c_data_kbn.ryo)
                    prtInfo.intTimeKbn = intTimeKbn
                    prtInfo.intRyoNo = intRyoNo
                    Me.pro_ListPrintInfo.Add(prtInfo)
                    intChouriMeisai += 1

                    '調理指示の行数を取得
                    intChouri = fncGetChouriShijiInfo(dt_row("調理指示").ToString, Integer.Parse(intTimeKbn & intRyoNo))

                End If

                'データの出力行までの空行
                '明細　空行追加
                Call subAddSpcRows(intPrintIdx, Integer.Parse(dt_row("料理内表示番号")) - 1, intChouriMeisai)

                '材料情報を格納するデータ作成
                prtInfo = Me.fncCreatePrintInfo(dt_row("呼び名").ToString, c_data_kbn.shn)
                prtInfo.dblHitoriBunG = Double.Parse(dt_row("一人分量g"))
                prtInfo.dblHitoriBun = Double.Parse(dt_row("一人分量"))
                prtInfo.intHitoriTaniCd = Integer.Parse(dt_row("一人分量単位"))
                prtInfo.strHitoriTaniNm = dt_row("一人分量単位名").ToString
                ' The amount used is the sum of five gram columns; each must parse as a Double, or
                ' the whole print fails through the catch block.
                Dim dblShiyouryoG As Double = Double.Parse(dt_row("使用量g1")) _
                                + Double.Parse(dt_row("使用量g2")) _
                                + Double.Parse(dt_row("使用量g3")) _
                                + Double.Parse(dt_row("使用量g4")) _
                                + Double.Parse(dt_row("使用量g5"))
                prtInfo.dblShiyouryo = dblShiyouryoG
                prtInfo.dblKanzan = CDbl(dt_row("使用量換算"))
                prtInfo.strShiyouTani = dt_row("使用量単位名").ToString
                prtInfo.strKirikata = dt_row("切り方名").ToString
                prtInfo.shnKey = fncCreateShnKey(dt_row)
                prtInfo.blnAlrFlg = False
                ' Either allergy flag equal to 1 sets the flag; the mark is printed only if the
                ' print option also asks for it.
                If Integer.Parse(dt_row("アレルギーフラグ")) = 1 _
                                Or Integer.Parse(dt_row("複合食品アレルギーフラグ")) = 1 Then
                    prtInfo.blnAlrFlg = True
                End If
                Me.pro_ListPrintInfo.Add(prtInfo)

                ' intChouriMeisai includes the dish-name row while intPrintIdx does not, so they
                ' differ by one within a dish.
                intChouriMeisai += 1    '材料情報を格納する行のインクリメント
                intPrintIdx += 1        'データ出力時チェックの行のインクリメント

                'レコード情報を保持
                strKonDatePrev = strKonDate
                intShokushuPrev = intShokushu
                intTimePrev = intTimeKbn
                intRyoNoPrev = intRyoNo
                ' Time name and 明細数 come from the latest row and are used when the dish and page
                ' are closed.
                strTimeNm = dt_row("時間区分名正式").ToString
                intMeisai = Integer.Parse(dt_row("明細数"))

                ' When the progress bar reports false, the method returns without writing the page
                ' being collected; pages already output stay as they are.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            'for ループの最終処理
            If intRyoNoPrev <> -1 Then
                '明細　空行追加
                Call subAddSpcRows(intPrintIdx, intMeisai, intChouriMeisai)
            End If

            lngTotalRow = lngTotalRow + IIf(intChouriMeisai > intChouri, intChouriMeisai, intChouri)

            intChouriMeisai = 0
            intChouri = 0

            '合計行数がPageHeader,Footerに収まっているかチェック
            Call Me.subPageFormat(lngTotalRow)

            '入数 施設情報格納
            strNinzuuKey.intShisetsu = intShisetsu
            strNinzuuKey.intTimeKbn = intTimePrev
            strNinzuuKey.intShokushuKbn = intShokushuPrev
            strNinzuuKey.intKonEda = intKonEda
            strNinzuuKey.strKonDate = strKonDatePrev

            Call Me.subOutputData(strKonDatePrev, intShokushuPrev, strTimeNm, strNinzuuKey)

            '罫線印刷
            Call Me.subNewPageLine(c_list_col.hitori, c_list.col_max, c_list.row_max, lngTotalRow, 0, False)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '================================================
    'Override Sub subOvrDataSet で使用する固有ルーチン
    '================================================

    ''' <summary>
    ''' Adds blank list rows until the dish's row counter reaches prm_intTarget; each blank row
    ''' also counts as a dish row for the sheet height.
    ''' </summary>
    Private Sub subAddSpcRows(ByRef prm_intPrintIdx As Integer, ByVal prm_intTarget As Integer, ByRef prm_intChouriMeisai As Integer)
        ' Adds exactly target minus counter blanks: counter 2 and target 5 add 3 blanks. The
        ' counters are ByRef so the caller's totals advance too.
        Do Until prm_intPrintIdx = prm_intTarget
            Me.pro_ListPrintInfo.Add(Me.fncCreatePrintInfo("", c_data_kbn.spc))
            prm_intChouriMeisai += 1
            prm_intPrintIdx += 1
        Loop
    End Sub

    ''' <summary>
    ''' Inserts one copied row per list row beyond 70, just below the list start, so rows further
    ''' down shift and the page can hold the longer list.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)     '料理の行数を計算して空の行を挿入

        Try

            Dim i As Long

            If prm_RowCnt > c_list.row_max Then

                ' The loop runs from 71 (row_max + 1) to the count: 75 rows give 5 insertions, and
                ' 70 or fewer give none.
                For i = 71 To prm_RowCnt

                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)

                Next

            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes one page: header cells, then the headcount table, then the list, all from state
    ''' collected by subOvrDataSet.
    ''' </summary>
    Private Sub subOutputData(ByVal prm_strDate As String _
                               , ByVal prm_intShokushu As Integer _
                               , ByVal prm_strTimeNm As String _
                               , ByVal prm_strNinzuuKey As strNinzuuKey)   '料理名、食数、材料等データの出力

        Try

            '見出し項目　セット
            Call Me.subDataItemSet(c_header_col.konDate, 3, pro_clsDate.fncGetYmdJp(prm_strDate, True, True), False, xlColor.NO_COLOR, xlColor.NO_COLOR)  '献立日
            Call Me.subDataItemSet(c_header_col.shokushu, 3, pro_clsCom.fncGetShokushuNm(prm_intShokushu), False, xlColor.NO_COLOR, xlColor.NO_COLOR)      '食種
            Call Me.subDataItemSet(c_header_col.timekbn, 3, prm_strTimeNm, False, xlColor.NO_COLOR, xlColor.NO_COLOR)     '時間区分名

            '食数設定（食種区分ごとの指定）
            Call Me.subSetOutputNinzuu(prm_strNinzuuKey)

            '料理名、材料名などの出力
            Call Me.subOutputListData(prm_strDate)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the buffered entries from the cursor pro_intRowCnt downward, placing each dish's
    ''' instruction lines in column 23 and keeping the next dish below whichever of the two is
    ''' longer.
    ''' </summary>
    Private Sub subOutputListData(ByVal prm_strDate As String)  '料理名・材料一覧の出力

        Try

            Dim intMeisai As Integer
            Dim intChouriMeisaiIdx As Integer
            Dim i As Integer
            Dim strNm As String = ""
            Dim prtInfo As srtPrintInfo
            Dim intTotalRow As Integer
            Dim strAryMark As String
            Dim decShiyouryo1 As Decimal
            Dim decShiyouryo2 As Decimal

            '料理名、食数、材料等データの出力
            For Each prtInfo In Me.pro_ListPrintInfo

                If prtInfo.intKbn = c_data_kbn.ryo Then

                    ' The overflow skip and top border apply only once the cursor is past the list
                    ' start row, so a dish at the start row gets neither.
                    If Me.pro_intRowCnt > Me.fncGetRowStart() Then

                        ' With 4 list entries (intMeisai) and 6 instruction lines, the cursor
                        ' skips 2 rows so this dish starts below the previous dish's instructions.
                        If intChouriMeisaiIdx > intMeisai Then

                            Me.pro_intRowCnt = Me.pro_intRowCnt + (intChouriMeisaiIdx - intMeisai)

                        End If

                        Call Me.subSetLineTop(c_list_col.ryo_nm, c_list.col_max, Me.pro_intRowCnt, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), True)

                    End If

                    intTotalRow = Me.pro_intRowCnt
                    intChouriMeisaiIdx = 0

                    ' Uses the same digit-joined key as subOvrDataSet; a dish without an entry
                    ' prints no instructions and leaves intChouriMeisaiIdx at 0.
                    If Me.pro_ListPrintInfo_Chouri.ContainsKey(Integer.Parse(prtInfo.intTimeKbn & prtInfo.intRyoNo)) Then

                        Dim lstStr As ArrayList

                        lstStr = Me.pro_ListPrintInfo_Chouri.Item(Integer.Parse(prtInfo.intTimeKbn & prtInfo.intRyoNo))

                        For i = 0 To lstStr.Count - 1

                            Me.subDataItemSet(c_list_col.chourishiji, intTotalRow, lstStr.Item(i).ToString, False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                            intTotalRow = intTotalRow + 1

                        Next

                        intChouriMeisaiIdx = lstStr.Count

                    End If

                    ' From here intMeisai counts this dish's entries, including its name row, for
                    ' the overflow comparison.
                    intMeisai = 0

                End If

                Select Case prtInfo.intKbn
                    Case c_data_kbn.ryo
                        ' Dish names are bracketed and then passed through fncConvMaeRyoName;
                        ' ingredients get a full-width space or the allergy mark as prefix.
                        strNm = "【" & prtInfo.strKonNm & "】"
                        strNm = Me.fncConvMaeRyoName(strNm)

                    Case c_data_kbn.shn
                        strAryMark = "　" '全角スペースを設定
                        If Me.pro_srtCdtn.blnAlrMark And prtInfo.blnAlrFlg Then
                            strAryMark = clsShard.pub_strAryMark
                        End If
                        strNm = strAryMark & prtInfo.strKonNm

                    Case c_data_kbn.spc
                        strNm = ""

                End Select

                Me.subDataItemSet(c_list_col.ryo_nm, Me.pro_intRowCnt, strNm, False, xlColor.NO_COLOR, xlColor.NO_COLOR)

                If prtInfo.intKbn = c_data_kbn.shn Then
                    '１人分量
                    Me.subDataItemSet(c_list_col.hitorig, Me.pro_intRowCnt, prtInfo.dblHitoriBunG, xlColor.NO_COLOR)
                    ' The gram amount is always printed, but the amount in its own unit only when
                    ' the unit code is positive.
                    If prtInfo.intHitoriTaniCd > 0 Then
                        Me.subDataItemSet(c_list_col.hitori, Me.pro_intRowCnt, prtInfo.dblHitoriBun, xlColor.NO_COLOR)
                        Me.subDataItemSet(c_list_col.hitoritani, Me.pro_intRowCnt, prtInfo.strHitoriTaniNm, False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                    End If
                    '使用量を計算
                    decShiyouryo1 = Decimal.Parse(prtInfo.dblShiyouryo) / Decimal.Parse(prtInfo.dblKanzan) '小数第3位の処理を行うため変数を作成
                    decShiyouryo2 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decShiyouryo1, 2)    '四捨五入処理（小数第2位まで）
                    ' For example, 0.004 rounds to 0.00 and is then printed as 0.01.
                    If decShiyouryo2 = 0 AndAlso decShiyouryo1 > 0 Then     '四捨五入の結果、値が（0になった かつ 処理前の値が0より大きい)場合
                        decShiyouryo2 = 0.01                            'ゼロに対にして品名カットチェックにかからないよう、一番小さな値を品名印刷
                    End If
                    Me.subDataItemSet(c_list_col.shiyouryo, Me.pro_intRowCnt, decShiyouryo2, xlColor.NO_COLOR)
                    '使用量単位名
                    Me.subDataItemSet(c_list_col.shiyoutani, Me.pro_intRowCnt, prtInfo.strShiyouTani, False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                    '切り方
                    Me.subDataItemSet(c_list_col.kirikata, Me.pro_intRowCnt, prtInfo.strKirikata, False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                End If

                Me.pro_intRowCnt = Me.pro_intRowCnt + 1

                intMeisai = intMeisai + 1

            Next

            ' Applies the last dish's instruction overflow, which the loop only does when a
            ' following dish starts.
            If intChouriMeisaiIdx > intMeisai Then

                Me.pro_intRowCnt = Me.pro_intRowCnt + (intChouriMeisaiIdx - intMeisai)

            End If

            ' The closing border is drawn only while the cursor is within the template's 70 rows.
            If Me.pro_intRowCnt < (c_list.row_max + 1) Then

                Call Me.subSetLineTop(c_list_col.ryo_nm, c_list.col_max, Me.pro_intRowCnt, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), True)

            End If

            ' The diet-based comment goes in row 71, or at the cursor if the list ran past it.
            If pro_srtCdtn.kijun_shokusuu = clsEnum.e_kijun_shokusuu.shokusyu Then

                intTotalRow = Integer.Parse(c_list.row_max + 1)
                intTotalRow = If(Me.pro_intRowCnt < intTotalRow, intTotalRow, Me.pro_intRowCnt)
                Me.subDataItemSet(c_list_col.ryo_nm, intTotalRow, pro_conShijiRyoShokuComment, False, xlColor.NO_COLOR, xlColor.NO_COLOR)

            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills the headcount area: group names in row 5, shape names in rows 6 onward, per-group
    ''' counts beside each shape, cross-group totals in columns 28/30 and meal counts in row 7 and
    ''' cell (31, 6).
    ''' </summary>
    Private Sub subSetOutputNinzuu(ByVal prm_strNinzuuKey As strNinzuuKey)

        Try

            Dim intNyushoshaNinzuRow As Integer = 0
            Dim intNyushoshaNinzuCol As Integer = 0
            Dim intNyushoshaKeiNo As Integer = 0
            Dim intNyushoshaNmCol As Integer = 0
            Dim intRowIdx As Integer = 0
            Dim intNyusyoshaKbnPrev As Integer = -1
            Dim intNyusyoshaKbn As Integer = -1
            Dim intChokeiNinzuRowColCurrent As Integer = 0
            Dim intNyushoshaNinzu As Integer = 0
            Dim intChokeiNinzuRowColIdx() As Integer = Nothing
            Dim intChokeiNinzu() As Integer = Nothing
            Dim htIdxNyushoshaNinzu As New Hashtable
            Dim intIdxCol As Integer = 0
            Dim intShokusuRow As Integer
            Dim intShokusuCol As Integer
            Dim intNyushoshaKeiNinzu As Integer
            Dim strFilter As String
            Dim rowsData() As DataRow

            '入所者名を設置し、入所者索引位置表を作成
            For intNyushoshaNo As Integer = 1 To Me.pro_NyusyoshaInfo.Length - 1
                intNyushoshaNmCol = c_ninzuu_col.chourikeijoryaku_1 + c_ninzuu.col_num * (intNyushoshaNo - 1)
                Call Me.subDataItemSet(intNyushoshaNmCol, c_ninzuu.row_start_nyushoshanm, Me.pro_NyusyoshaInfo(intNyushoshaNo).strName, False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                intIdxCol = c_ninzuu.row_start_ninzuu
                htIdxNyushoshaNinzu(Me.pro_NyusyoshaInfo(intNyushoshaNo).intNo) = intIdxCol + c_ninzuu.col_num * (intNyushoshaNo - 1)
            Next

            '調理形状名を設置
            For intNyushoshaNo As Integer = 1 To Me.pro_NyusyoshaInfo.Length

                intNyushoshaNinzuRow = c_ninzuu.row_start_nyushoshanm
                ' Shapes 1 and 2 share row 6 at offsets 2 and 4, shapes 3 and 4 share row 7, and
                ' so on; the row moves down on each odd shape.
                For intChokeiNo As Integer = 1 To Me.pro_ChokeiInfo.Length - 1
                    If (intChokeiNo Mod 2 = 0) Then
                        intNyushoshaNinzuCol = c_ninzuu_col.chourikeijoryaku_2 + c_ninzuu.col_num * (intNyushoshaNo - 1)
                    Else
                        intNyushoshaNinzuCol = c_ninzuu_col.chourikeijoryaku_1 + c_ninzuu.col_num * (intNyushoshaNo - 1)
                        intNyushoshaNinzuRow = intNyushoshaNinzuRow + 1
                    End If
                    Call Me.subDataItemSet(intNyushoshaNinzuCol, intNyushoshaNinzuRow, Me.pro_ChokeiInfo(intChokeiNo).strName, False, xlColor.NO_COLOR, xlColor.NO_COLOR)

                Next

            Next

            '釜毎の人数の集計に使用する入所者毎の配列を定義
            ReDim intChokeiNinzu(Me.pro_ChokeiInfo.Length - 1)
            For intChokeiNo As Integer = 1 To Me.pro_ChokeiInfo.Length - 1
                intChokeiNinzu(intChokeiNo) = 0
            Next

            '上記で定義した配列に人数をセットし、入所者索引位置表の値をセット
            strFilter = "施設番号 = {0} AND 時間区分 = {1} AND 食種区分 = {2} AND 献立枝番 = {3} AND 献立日 = '{4}'"
            ' Selects this page's headcount rows; the date is quoted as a string in the filter.
            strFilter = String.Format(strFilter, prm_strNinzuuKey.intShisetsu, prm_strNinzuuKey.intTimeKbn, prm_strNinzuuKey.intShokushuKbn, prm_strNinzuuKey.intKonEda, prm_strNinzuuKey.strKonDate)
            rowsData = Me.pro_dt_Ninzuu.Select(strFilter)

            If rowsData.Length > 0 Then

                For intRowIdx = 0 To rowsData.Length - 1

                    intNyusyoshaKbn = CInt(rowsData(intRowIdx).Item("入所者区分"))

                    ' A new 入所者区分 flushes the previous group's counts, so rows of one group must
                    ' be adjacent; a group seen again restarts from zero and its cells are
                    ' rewritten.
                    If intNyusyoshaKbnPrev <> intNyusyoshaKbn Then
                        If Not IsNothing(intChokeiNinzuRowColIdx) Then
                            intNyushoshaNinzuRow = c_ninzuu.row_start_nyushoshanm
                            For intChokeiNo As Integer = 1 To intChokeiNinzuRowColIdx.Length - 1
                                If intChokeiNo Mod 2 = 0 Then
                                    ' Count columns are 3 or 5 plus 5 per group step, placed by
                                    ' the 区分 value itself: group 2, shape 3 goes to column 8, row
                                    ' 7.
                                    intNyushoshaKeiNo = 5 + c_ninzuu.col_num * (intNyusyoshaKbnPrev - 1)
                                Else
                                    intNyushoshaKeiNo = 3 + c_ninzuu.col_num * (intNyusyoshaKbnPrev - 1)
                                    intNyushoshaNinzuRow = intNyushoshaNinzuRow + 1
                                End If
                                ' Zero counts are written as blanks, so an empty cell means no
                                ' residents for that shape.
                                If intChokeiNinzuRowColIdx(intChokeiNo) = 0 Then
                                    Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, "", False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                                Else
                                    Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, intChokeiNinzuRowColIdx(intChokeiNo), xlColor.NO_COLOR)
                                End If

                            Next
                        End If
                        Erase intChokeiNinzuRowColIdx
                        ReDim intChokeiNinzuRowColIdx(Me.pro_ChokeiInfo.Length - 1)
                        For intChokeiNo As Integer = 1 To intChokeiNinzuRowColIdx.Length - 1

                            intChokeiNinzuRowColIdx(intChokeiNo) = 0

                        Next

                    End If

                    intChokeiNinzuRowColCurrent = CInt(rowsData(intRowIdx).Item("調理形状番号"))
                    intNyushoshaNinzu = CInt(rowsData(intRowIdx).Item("件数"))
                    ' pro_ChokeiInfo_Idx turns the shape number into its array index; 件数 is added
                    ' both to the group's array and to the cross-group totals.
                    intChokeiNinzuRowColIdx(Me.pro_ChokeiInfo_Idx.Item(intChokeiNinzuRowColCurrent)) += intNyushoshaNinzu
                    intChokeiNinzu(Me.pro_ChokeiInfo_Idx.Item(intChokeiNinzuRowColCurrent)) += intNyushoshaNinzu
                    intNyusyoshaKbnPrev = intNyusyoshaKbn
                Next

                ' The last group is flushed here, since no following row triggers it.
                intNyushoshaNinzuRow = c_ninzuu.row_start_nyushoshanm
                For intChokeiNo As Integer = 1 To intChokeiNinzuRowColIdx.Length - 1
                    If intChokeiNo Mod 2 = 0 Then
                        intNyushoshaKeiNo = 5 + c_ninzuu.col_num * (intNyusyoshaKbnPrev - 1)
                    Else
                        intNyushoshaKeiNo = 3 + c_ninzuu.col_num * (intNyusyoshaKbnPrev - 1)
                        intNyushoshaNinzuRow = intNyushoshaNinzuRow + 1
                    End If
                    If intChokeiNinzuRowColIdx(intChokeiNo) = 0 Then
                        Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, "", False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                    Else
                        Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, intChokeiNinzuRowColIdx(intChokeiNo), xlColor.NO_COLOR)
                    End If

                Next

            End If

            '釜集計行人数の表を設定
            intNyushoshaNinzuRow = c_ninzuu.row_start_nyushoshanm
            ' With no matching rows, every total is zero and every total cell is blanked.
            For intChokeiNo As Integer = 1 To intChokeiNinzu.Length - 1
                If (intChokeiNo Mod 2 = 0) Then
                    intNyushoshaKeiNo = c_ninzuu_col.total_ninzuu_2
                Else
                    intNyushoshaKeiNo = c_ninzuu_col.total_ninzuu_1
                    intNyushoshaNinzuRow = intNyushoshaNinzuRow + 1
                End If
                If intChokeiNinzu(intChokeiNo) = 0 Then
                    Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, "", False, xlColor.NO_COLOR, xlColor.NO_COLOR)
                Else
                    Call Me.subDataItemSet(intNyushoshaKeiNo, intNyushoshaNinzuRow, intChokeiNinzu(intChokeiNo), xlColor.NO_COLOR)
                End If

            Next

            '食数をセットするための定義
            intShokusuRow = 0
            intShokusuCol = 0
            intNyushoshaKeiNinzu = 0

            '食種別の入所者索引位置表を参照するにはこちら
            If pro_srtCdtn.kijun_shokusuu = clsEnum.e_kijun_shokusuu.shokusyu Then

                If Not IsNothing(Me.pro_dv_ytissu) Then
                    ' The filter stays on the shared DataView after this call and, unlike
                    ' pro_dt_Ninzuu, is not limited by 施設番号; only the first matching row is used.
                    Me.pro_dv_ytissu.RowFilter = String.Format("時間区分={0} AND 食種区分={1} AND 献立枝番={2} AND 献立日='{3}'", prm_strNinzuuKey.intTimeKbn, prm_strNinzuuKey.intShokushuKbn, prm_strNinzuuKey.intKonEda, prm_strNinzuuKey.strKonDate)
                    Using dt_data As DataTable = Me.pro_dv_ytissu.ToTable
                        '表示する献立・食種のデータが存在するか？
                        If dt_data.Rows.Count > 0 Then
                            Dim dr_data As DataRow = dt_data.Rows(0)
                            intShokusuRow = Integer.Parse(c_ninzuu.row_start_ninzuu_kei)

                            ' Up to five resident groups are read, from 食数1 to 食数5; a group
                            ' missing from the master has no column.
                            For intNyushoshaNo As Integer = 1 To 5
                                If Not htIdxNyushoshaNinzu.ContainsKey(intNyushoshaNo) Then Continue For
                                ' Each 食数n goes to the count column mapped for group number n, in
                                ' row 7.
                                intShokusuCol = Integer.Parse(htIdxNyushoshaNinzu.Item(intNyushoshaNo))
                                intNyushoshaKeiNinzu = CInt(dr_data.Item("食数" & intNyushoshaNo.ToString))
                                Call Me.subDataItemSet(intShokusuCol, intShokusuRow, intNyushoshaKeiNinzu, xlColor.NO_COLOR)
                            Next
                            ' 合計食数 is written at column 31, row 6.
                            intShokusuRow = Integer.Parse(c_ninzuu.row_start_ninzuu)
                            intShokusuCol = Integer.Parse(c_ninzuu_col.total_ninzuu_kei)
                            intNyushoshaKeiNinzu = CInt(dr_data.Item("合計食数"))
                            Call Me.subDataItemSet(intShokusuCol, intShokusuRow, intNyushoshaKeiNinzu, xlColor.NO_COLOR)

                            dr_data = Nothing
                        End If
                    End Using
                End If
            Else
                '施設共通の入所者索引位置表を参照するにはこちら

                intNyushoshaKeiNinzu = 0
                intShokusuRow = Integer.Parse(c_ninzuu.row_start_ninzuu_kei)

                For intNyushoshaNo As Integer = 1 To 5

                    If Not htIdxNyushoshaNinzu.ContainsKey(intNyushoshaNo) Then Continue For
                    intShokusuCol = Integer.Parse(htIdxNyushoshaNinzu.Item(intNyushoshaNo))
                    Call Me.subDataItemSet(intShokusuCol, intShokusuRow, intNyushoshaKeiNinzu, xlColor.NO_COLOR)

                Next
                intShokusuRow = Integer.Parse(c_ninzuu.row_start_ninzuu)
                intShokusuCol = Integer.Parse(c_ninzuu_col.total_ninzuu_kei)
                Call Me.subDataItemSet(intShokusuCol, intShokusuRow, intNyushoshaKeiNinzu, xlColor.NO_COLOR)
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


End Class
