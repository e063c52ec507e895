''' <summary>
''' Prints an allergen list in which each row is one dish within a menu date and time slot, with
''' that dish's allergy markings in the columns to its right. subSetCondition must be called first:
''' it stores the facility, date range, menu type and selection that both the SQL filter in
''' fncGetSqlWhere and the header printed by subOvrHeadItemSet read. subOvrDataSet walks the query
''' result and folds consecutive food rows of one dish into a single entry in pro_ListPrintInfo. On
''' every change of menu date it hands the gathered entries to subSetMeisaiData. That method writes
''' the rows, starts a new page at the row limit, and merges the date and time slot cells, using
''' subTimekbnSetMergeCells for the time slot column.
''' </summary>
Public Class clsHPrintAlrKonList_1
    Inherits clsPrintAlrKonList_1

#Region "クラス内定数"
    ''' <summary>
    ''' Holds the conditions given to subSetCondition; each member pairs a number used in the SQL
    ''' filter with a name printed in the header, except srtDate, which holds the start and end date
    ''' strings.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
    End Structure
#End Region

#Region "インスタンス変数"
    ''' <summary>
    ''' Built in the constructor around this instance; fncGetSqlWhere delegates the shared WHERE
    ''' clause to it.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    '検索情報
    Private pri_srtCdtn As srtCdtn
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The column settings below come after MyBase.New, so they take effect over any values the
        ' base constructor assigns.
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        '行ヘッダーカラムの設定
        pro_intCol_alr_start = c_list_col.alr_start
        pro_intCol_date_start = c_list_col.date_start
        pro_intCol_kon_nm = c_list_col.kon_nm
        pro_intColStart = c_list_col.date_start
        ' The print range runs from column 1 (date_start) to column 54 (print_date), the rightmost
        ' header item.
        pro_intColEnd = c_header_col.print_date

    End Sub

    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String)
        '検索条件を保持
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        ' Only the date range is shared with the base class through pro_srtCdtn; facility, menu
        ' type and selection stay in pri_srtCdtn and reach the query only through fncGetSqlWhere.
        pro_srtCdtn.srtDate = pri_srtCdtn.srtDate

        '出力対象食種'
        pro_srtCdtn.blnKsiShnPrint = False

    End Sub

#Region "SQL Condition"
    ''' <summary>
    ''' SQLWhere句取得処理
    ''' </summary>
    ''' <param name="prm_strTblNm"></param>
    ''' <param name="prm_strKonDateS"></param>
    ''' <param name="prm_strKonDateE"></param>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetSqlWhere(ByVal prm_strTblNm As String, Optional ByVal prm_strKonDateS As String = "", Optional ByVal prm_strKonDateE As String = "") As String
        Try
            ' Empty date arguments fall back to the stored range, so a caller passing only the
            ' table name filters on the full range from subSetCondition, while a caller passing
            ' both dates narrows it; the final -1 is passed unchanged to the helper.
            Dim strWhere As String = ""

            '検索条件作成'
            strWhere = pro_clsHPrintFunc.fncGetSqlWhere(prm_strTblNm, pri_srtCdtn.srtShisetsu.intNo, _
                                                        IIf(prm_strKonDateS = "", pri_srtCdtn.srtDate.strS, prm_strKonDateS), _
                                                        IIf(prm_strKonDateE = "", pri_srtCdtn.srtDate.strE, prm_strKonDateE), _
                                                        pri_srtCdtn.srtShokushu.intNo, _
                                                        pri_srtCdtn.srtEda.intNo, _
                                                        -1)

            '検索条件が献立予定食品の場合はロット番号も条件に含める
            If prm_strTblNm = "T_献立予定食品" Then
                ' Only for T_献立予定食品 are rows limited to lot number 0; any other table name gets
                ' the shared clause alone.
                strWhere = strWhere & " AND (T_献立予定食品.ロット番号 = 0)" & Environment.NewLine
            End If

            Return strWhere
        Catch ex As clsShard.ThrowException
            ' A ThrowException from deeper calls gets this class and method appended to its route
            ' and is rethrown as is; any other exception is wrapped in a new ThrowException with
            ' the same location, so callers see one exception type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

    ''' <summary>
    ''' シート数取得（※派生クラスオーバーライド）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetOutputCount() As Integer

        Try

            ' The whole list goes to one sheet; further pages are added inside Sheet1 by
            ' subSetMeisaiData, not through this count.
            Return 1

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#Region "派生クラスで独自実装される関数"
    ''' <summary>
    ''' ヘッダー情報印字処理（※派生クラスオーバーライド）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            'タイトル
            Dim intTmpRow As Integer = 0

            'タイトル
            intTmpRow = 1
            ' Row 1 holds the title and the ouin item, shifted by ouin_offx. This method also runs
            ' after every page break in subSetMeisaiData, so each page repeats the whole header.
            subHeadItemSetTitle(c_header_col.title, intTmpRow, "")
            subHeadItemSetOuin(c_header_col.ouin, intTmpRow, c_header_col.ouin_offx, 0)

            intTmpRow += 1
            'シート左上に施設名を出力
            subHeadItemSetItem(c_header_col.shisetsu, intTmpRow, pri_srtCdtn.srtShisetsu.strNm, False)

            ' Row 3 carries several items at different columns; the date range joins the formatted
            ' start and end strings with " ～ ".
            intTmpRow += 1
            '印刷日付セット
            subHeadItemSetPrintDate(c_header_col.print_date, intTmpRow)

            '印字範囲
            subHeadItemSetItem(c_header_col.date_YMD, intTmpRow, _
                               pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strS, False, True) & " ～ " & pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strE, False, True), False)
            '献立種別
            subHeadItemSetItem(c_header_col.shokushu, intTmpRow, pri_srtCdtn.srtShokushu.strNm, False)
            '選択枝
            subHeadItemSetItem(c_header_col.sel, intTmpRow, pri_srtCdtn.srtEda.strNm, False)

            'アレルギーリスト
            subSetHeadItemSetAlr()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ部実体印字処理（※派生クラスオーバーライド）
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' The three old values hold the key (menu date, time slot, dish number) of the
            ' previous row; "" and -1 mark that no row has been seen yet.
            Dim strOldKonDate As String = ""
            Dim intOldTimekbn As Integer = -1
            Dim intOldKonCode As Integer = -1

            ' The entry being filled for the current dish; it is added to pro_ListPrintInfo only
            ' once the key changes or the loop ends.
            Dim srtPrtInfo As New srtPrintInfo

            subClearBuf()

            'データセットをカスタムList（pro_ListPrintInfo）にすべてセット
            For intRow As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(intRow)
                Dim strKonDate As String = dr.Item("献立日").ToString
                ' Integer.Parse throws on DBNull or non-numeric values; the catch below wraps that
                ' as ThrowException and this method ends without printing the open date.
                Dim intTimekbn As Integer = Integer.Parse(dr.Item("時間区分"))
                Dim intKonCode As Integer = Integer.Parse(dr.Item("料理番号")) '料理DB番号

                ' Example: three rows on one date and slot with dish numbers 10, 10, 11 give two
                ' entries; dish 10 is added when the third row arrives and dish 11 after the loop.
                ' On a date change the add happens here, before subSetMeisaiData below, so the old
                ' date's last dish is included in its output.
                If Not (strKonDate = strOldKonDate) Or Not (intTimekbn = intOldTimekbn) _
                    Or Not (intKonCode = intOldKonCode) Then

                    If Not (intOldKonCode = -1) Then
                        '新しい献立または新しい献立区分の２件目以降はリストに出力情報を保存する
                        pro_ListPrintInfo.Add(srtPrtInfo)              '編集した印刷データをListに記憶(カスタムListに保存  pro_ListPrintInfo)
                    End If

                End If

                '日付変更時
                If Not (strKonDate = strOldKonDate) Then
                    '２件目からかつブレイク時

                    If Not (strOldKonDate = "") Then
                        '献立区分＋料理分の印字情報をカスタムListに保存
                        subSetMeisaiData(strOldKonDate)
                        ' After the old date is printed the buffer is cleared and intOldKonCode
                        ' reset to -1, so the new date starts a fresh set of entries.
                        subClearBuf()

                        '料理コード
                        intOldKonCode = -1

                    End If
                End If

                If Not (strKonDate = strOldKonDate) Or Not (intTimekbn = intOldTimekbn) _
                    Or Not (intKonCode = intOldKonCode) Then

                    ' A new entry is made for the new key: the dish name with kind c_data_kbn.ryo,
                    ' plus the time slot number and short name that subSetMeisaiData groups by.
                    Dim strTimekbnRyakuNm As String = dr.Item("時間区分略称").ToString '時間名称

                    '新しい献立または新しい献立区分の印刷情報を作成（料理＋時間区分）
                    srtPrtInfo = fncCreatePrintInfo(dr.Item("料理名").ToString, c_data_kbn.ryo)
                    srtPrtInfo.intTimeKbn = intTimekbn
                    srtPrtInfo.strTimeKbnNm = strTimekbnRyakuNm

                End If

                ' Runs for every food row, including a dish's first, passing that row's allergy
                ' flags, food group, code and branch number with the current entry's
                ' intAlrKbnList.
                Dim srtShnKey As srtShnKey = fncCreateShnKey(dr)
                subSetAlrInfo(Integer.Parse(dr.Item("アレルギーフラグ")), _
                              Integer.Parse(dr.Item("複合食品アレルギーフラグ")), _
                              Integer.Parse(dr.Item("食品群")), _
                              Integer.Parse(dr.Item("食品コード")), _
                              dr.Item("食品枝番").ToString(), _
                              srtPrtInfo.intAlrKbnList, srtShnKey)


                ' The key is updated only after the row is processed, so the checks above compare
                ' against the previous row; rows must arrive sorted by date, time slot and dish,
                ' or one dish splits into several entries.
                strOldKonDate = strKonDate
                intOldTimekbn = intTimekbn
                intOldKonCode = intKonCode

                ' When fncPrgrsBarCountUp returns False the method returns at once, skipping the
                ' final block, so the date in progress is never printed.
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

            '最後の献立区分の情報をセット
            If Not (strOldKonDate = "") Then
                ' The last open entry has not been added inside the loop; it is added here and its
                ' date printed. With an empty table strOldKonDate stays "" and nothing is printed.
                pro_ListPrintInfo.Add(srtPrtInfo)              '編集した印刷データをListに記憶(カスタムListに保存  pro_ListPrintInfo)
                subSetMeisaiData(strOldKonDate)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ部印字処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetMeisaiData(ByVal prm_strKonDate As String)
        Try
            Dim intCol As Integer
            Dim dtKonDate As DateTime

            ' prm_strKonDate must be eight digits in yyyyMMdd form, or ParseExact throws and the
            ' error is wrapped below; strDay (month/day without leading zeros) and strYoubi go
            ' into the merged date cell.
            dtKonDate = DateTime.ParseExact(prm_strKonDate, "yyyyMMdd", Nothing)

            '献立日から「日」を取得
            Dim strDay As String = dtKonDate.ToString("M/d")
            '献立日から曜日を取得
            Dim strYoubi As String = pro_clsDate.fncGetYoubiName(dtKonDate, clsEnum.e_week_fmt.str1)

            Dim intOldTimeKbn As Integer = -1
            Dim strOldTimeKbnNm As String = ""
            ' intRowStart is the next row to write, starting where the previous date ended;
            ' intRowStartTimekbn is the first row of the open time slot block; intEndRow is the
            ' last row written.
            Dim intRowStart As Integer = pro_intRowCnt
            Dim intRowStartTimekbn As Integer = pro_intRowCnt
            Dim intEndRow As Integer
            ' Example of the limit check: with pro_intRowMax 40, data rows run from 7 to 46, and
            ' an entry that would land on row 47 forces a new page.
            For Each row As srtPrintInfo In pro_ListPrintInfo

                '印刷行が印刷最大行を越えている場合
                If intRowStart >= c_list_col.date_start + 6 + pro_intRowMax Then

                    '献立日が変わる場合、前日分が確定できるので罫線等引く
                    If Not (intRowStart = pro_intRowCnt) Then
                        'データセルをセルワンガード
                        subDateSetMergeCells(pro_intRowCnt, intEndRow, strDay, strYoubi)
                        '時間区分をセットし罫線を引く
                        subTimekbnSetMergeCells(intRowStartTimekbn, intEndRow, strOldTimeKbnNm)

                        ' Reset so the block just closed is not merged again when the next entry
                        ' is checked on the new page.
                        intOldTimeKbn = -1

                    End If

                    '改ページする
                    subNewPage("Sheet1")
                    subOvrHeadItemSet()

                    ' Row 7 equals date_start + 6, the same first data row the limit check
                    ' assumes.
                    intRowStart = 7         '行のカウント（開始行の初期化）
                    intRowStartTimekbn = 7         '時間区分の開始行

                End If

                '時間区分変更時（最後の行を上書きしないようにここの判別は最終行の書き込み前に行う）
                If Not (intOldTimeKbn = row.intTimeKbn) Then
                    ' This check runs before the current entry is written, so the closed block
                    ' ends at intEndRow, the previous entry's row, and the ByRef argument moves
                    ' intRowStartTimekbn to the current row.
                    If Not (intOldTimeKbn = -1) Then
                        '時間区分をセットし罫線を引く
                        subTimekbnSetMergeCells(intRowStartTimekbn, intEndRow, strOldTimeKbnNm)
                    End If
                End If

                ' The dish name goes in column 4 (kon_nm), the allergy markings from column 5
                ' (alr_start) onward via subSetMeisaiDataAlr.
                intCol = pro_intCol_kon_nm
                '料理名
                subDataItemSet(intCol, intRowStart, row.strKonNm, False, _
                               CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                               CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                '食品情報出力
                subSetMeisaiDataAlr(intRowStart, row.intAlrKbnList)


                ' intEndRow always holds the last row written; the merges after the loop use it as
                ' the lower edge.
                intEndRow = intRowStart
                intRowStart += 1
                intOldTimeKbn = row.intTimeKbn
                strOldTimeKbnNm = row.strTimeKbnNm


            Next

            '罫線下書き等の時は行の印刷行数が印刷最大行までの行が出力されるので、残っている行には罫線のみ引く
            If Not (intEndRow = c_list_col.date_start + 6 + pro_intRowMax - 1) Then
                ' Skipped when the data ended exactly on the last allowed row, date_start + 6 +
                ' pro_intRowMax - 1.
                subWriteLine(pro_intRowCnt, intEndRow, c_list_col.date_start + 6 + pro_intRowMax, -1)
            End If

            '終行のマージ
            'データセルをセルワンガード
            subDateSetMergeCells(pro_intRowCnt, intEndRow, strDay, strYoubi)
            '時間区分をセットし罫線を引く
            subTimekbnSetMergeCells(intRowStartTimekbn, intEndRow, strOldTimeKbnNm)


            ' Moves the shared row counter past this date, so the next call starts directly below
            ' it.
            pro_intRowCnt = intRowStart


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Merges column 3 from prm_intRowStart to prm_intRowEnd and writes the slot name into the top
    ''' cell. A top border is drawn only when the block does not begin at the date's first row,
    ''' pro_intRowCnt. On return the ByRef prm_intRowStart becomes prm_intRowEnd + 1, the start of
    ''' the next block.
    ''' </summary>
    Private Sub subTimekbnSetMergeCells(ByRef prm_intRowStart As Integer, ByVal prm_intRowEnd As Integer, ByVal prm_strTimeKbnNm As String)
        Try
            Dim intCol As Integer = c_list_col.time

            '日付セルのマージ印字処理
            subMergeCells(intCol, prm_intRowStart, intCol, prm_intRowEnd)
            subDataItemSet(intCol, prm_intRowStart, prm_strTimeKbnNm, False, _
                           CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                           CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '罫線
            If Not (prm_intRowStart = pro_intRowCnt) Then
                subSetLineTop(intCol, intCol, prm_intRowStart, _
                              CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                              CType(1879048200, AdvanceSoftware.VBReport7.xlColor), False)
            End If

            prm_intRowStart = prm_intRowEnd + 1

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#Region "印字カラム定数"
    ''' <summary>
    ''' ヘッダー情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col As Integer
        '献立予定票出力の場合
        '３行目
        title = 9
        ''' <summary>
        ''' shisetsu and date_YMD share column 1 because they sit on different rows, 2 and 3.
        ''' </summary>
        shisetsu = 1
        date_YMD = 1
        shokushu = 5
        sel = 17
        '４行目
        print_date = 54
        ouin = 38
        ''' <summary>
        ''' ouin_offx is not a column; it is passed to subHeadItemSetOuin as an offset alongside the
        ''' ouin column.
        ''' </summary>
        ouin_offx = 5
    End Enum

    ''' <summary>
    ''' リスト項目
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' Besides naming column 1, date_start is the base of the first data row (date_start + 6 =
        ''' 7) and of the page limit in subSetMeisaiData, so changing it also moves the rows.
        ''' </summary>
        date_start = 1
        time = 3
        kon_nm = 4
        alr_start = 5
    End Enum
#End Region

#End Region

End Class
