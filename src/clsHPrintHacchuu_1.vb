''' <summary>
''' Fills a purchase-order sheet from a DataTable, one block per ordering vendor, using the printing
''' machinery of the base class clsHPrintHacchuu. fncOvrInitBefore first copies this layout's row
''' ranges and column positions from the private enums into the base class's pro_ fields, and the
''' other methods read those fields to place cells. subOvrDataSet walks the rows in order and
''' buffers one srtPrintInfo per kept row in pri_ListPrintInfo. Whenever the vendor code changes, it
''' flushes the buffer through subPageFormat, subOutputData and subNewPageLine, then starts a new
''' sheet. subOutputData writes the vendor header and hands the buffer to subOutputListData, which
''' writes one sheet row per record. Grouping compares each kept row only with the previous one, so
''' a vendor whose rows are not adjacent is printed as separate blocks.
''' </summary>
Public Class clsHPrintHacchuu_1

    Inherits clsHPrintHacchuu

    '発注書の帳票固有の定義(Private)
    'フォーム
    Private Enum c_header_col
        ''' <summary>
        ''' Header column positions, copied into the pro_h_col_ fields. Members may share a value:
        ''' tel and fax both use column 3 and are told apart by row in subOutputData.
        ''' </summary>
        title = 4
        kikan = 4
        gyousha = 1
        tel = 3
        fax = 3
        hacchuu_gnm = 7
        eiyou_shi = 13
        print_date = 13
        ouin = 9
        ouin_off_x = 10
        ouin_off_y = 0
    End Enum

    'リスト
    Private Enum c_list
        ''' <summary>
        ''' Row layout: header rows start at 1 and list rows at 9. row_item_max (43) is the number
        ''' of list rows per page, used both through pro_row_item_max and directly in the page-top
        ''' test of subOutputListData.
        ''' </summary>
        row_start_header = 1
        row_start_item = 9
        row_max = 51
        col_max = 12
        '
        row_item_max = 43
    End Enum

    Private Enum c_list_col
        ''' <summary>
        ''' Detail column positions, one per printed field of srtPrintInfo, copied into the
        ''' pro_d_col_ fields that subOutputListData uses to place each cell.
        ''' </summary>
        nouhin_date = 1
        nouhin_time = 2
        shokuhin_nm = 3
        mae_thori = 5
        kikaku = 6
        sanchi = 7
        naiyou = 8
        suuryou = 9
        suuryou_tani = 10
        shiyou_date = 11
        shiyou_time = 12
        remarks = 13
    End Enum


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        ' Passes the print form straight to the base class; this class declares no fields of its
        ' own, so all shared state lives in the base.
        MyBase.New(prm_form)

    End Sub

    ''' <summary>
    ''' [OvrideFunc]印字範囲の初期値セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Every layout value is assigned before MyBase.fncOvrInitBefore runs at the end, so the
        ' base step runs with this sheet's positions already in place.
        Try
            '行列の範囲の定義
            pro_row_start_header = c_list.row_start_header
            pro_row_start_item = c_list.row_start_item
            pro_row_max = c_list.row_max
            pro_col_max = c_list.col_max

            pro_row_item_max = c_list.row_item_max

            '-----------印字項目の開始位置-----------
            'ヘッダー項目
            pro_h_col_title = c_header_col.title
            pro_h_col_kikan = c_header_col.kikan
            pro_h_col_gyousha = c_header_col.gyousha
            pro_h_col_tel = c_header_col.tel
            pro_h_col_fax = c_header_col.fax
            pro_h_col_hacchuu_gnm = c_header_col.hacchuu_gnm
            pro_h_col_eiyou_shi = c_header_col.eiyou_shi
            pro_h_col_print_date = c_header_col.print_date
            pro_h_col_ouin = c_header_col.ouin
            pro_h_col_ouin_off_x = c_header_col.ouin_off_x
            pro_h_col_ouin_off_y = c_header_col.ouin_off_y


            'データ項目
            pro_d_col_nouhin_date = c_list_col.nouhin_date
            pro_d_col_nouhin_time = c_list_col.nouhin_time
            pro_d_col_shokuhin_nm = c_list_col.shokuhin_nm
            pro_d_col_mae_thori = c_list_col.mae_thori
            pro_d_col_kikaku = c_list_col.kikaku
            pro_d_col_sanchi = c_list_col.sanchi
            pro_d_col_naiyou = c_list_col.naiyou
            pro_d_col_suuryou = c_list_col.suuryou
            pro_d_col_suuryou_tani = c_list_col.suuryou_tani
            pro_d_col_shiyou_date = c_list_col.shiyou_date
            pro_d_col_shiyou_time = c_list_col.shiyou_time
            pro_d_col_remarks = c_list_col.remarks


            MyBase.fncOvrInitBefore()

            ' Success always returns True; failures surface as exceptions rather than as False.
            Return True

            'エラー時はすぐに上げる
        Catch exThrow As clsShard.ThrowException
            ' A ThrowException raised deeper gets this class and method appended to its route with
            ' subAddKeiro and is rethrown unchanged, building a call trail.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException carrying its message, the
            ' original as inner exception, and this class and method name, so callers see only
            ' ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                          System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    '''  [OvrideSub]印字範囲までのデータをセット
    ''' </summary>
    ''' <param name="prm_dt">DataSet(受け取る印字用データ)</param>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' The break state below lives only for this loop: the previous kept row's vendor code (-1
        ' meaning none yet), its delivery date and time, and the vendor name, phone and fax the
        ' next flush prints.
        Try

            '業者毎ブレイクキー退避用
            Dim intBefKey As Integer = -1

            '納品日ブレイクキー退避用
            Dim strNouhinKey As String = ""

            '納品時刻ブレイクキー退避用
            Dim strJikokuKey As String = ""

            ' These hold the previous kept row's vendor header values. At a vendor break they
            ' still hold the old vendor's data, which is what the flush must print, and they are
            ' overwritten only after the new row is buffered.
            Dim strGyoushaNm As String = ""

            Dim strGyoushaTel As String = ""

            Dim strGyoushaFax As String = ""

            '一覧印字テーブルインスタンス退避用
            Dim srtPrintRec As srtPrintInfo = Nothing

            '明細件数退避用
            Dim lngMeisaiCnt As Int64 = 0

            ' Each row, kept or not, advances the progress bar. If the bar returns False (cancel
            ' pressed), the method exits at once and the last vendor's buffered rows are never
            ' printed. After the loop, the same format, output and line steps run once more for
            ' the last vendor, even when no row was kept, with a zero count and empty header
            ' strings.
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(i)

                '何かしらのブレイクキーチェック---------------

                '発注業者コードが変わった場合
                Dim key As Integer = Integer.Parse(dr.Item("発注業者コード"))

                '納品日が変わった場合
                Dim strNouhinDate As String = dr.Item("納品日").ToString

                '業者名
                Dim sGyoushaNm As String = dr.Item("業者名").ToString

                '業者電話番号
                Dim sGyoushaTel As String = dr.Item("電話番号").ToString

                '業者FAX番号
                Dim sGyoushaFax As String = dr.Item("FAX番号").ToString

                ' A value that is not a valid integer makes Integer.Parse throw here and on the
                ' other numeric columns; the catch below wraps that exception.
                Dim intHattyuuKBN As Integer = Integer.Parse(dr.Item("発注区分"))

                ' Category 2 rows are neither buffered nor allowed to move the break keys, so they
                ' cannot trigger a vendor break or change which dates and times are blanked.
                If Not intHattyuuKBN = 2 Then       '仕入区分　は対象外

                    ' At a vendor break, the earlier vendor's buffered rows are flushed to the
                    ' current sheet and a new sheet is opened. For the first kept row, intBefKey
                    ' is -1, so nothing is flushed.
                    If Not key = intBefKey Then     '業者(キー)

                        '前の業者がある場合
                        If Not intBefKey = -1 Then
                            '改頁
                            '各項目のタイトルを印字
                            subPageFormat(lngMeisaiCnt)

                            'データを印字
                            subOutputData(lngMeisaiCnt, strGyoushaNm, strGyoushaTel, strGyoushaFax)

                            '改行処理
                            subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt)

                            '新規シート改頁
                            subNewPage("Sheet1")
                            ' Clearing strNouhinKey makes the new vendor's first row carry its
                            ' date even if it matches the old vendor's last date. strJikokuKey is
                            ' kept, but that row's time still prints, because blanking also needs
                            ' the date to equal strNouhinKey.
                            intBefKey = -1
                            strNouhinKey = ""
                            lngMeisaiCnt = 0
                            pri_ListPrintInfo.Clear()
                        End If

                    End If

                    ' Only the first row of each run of equal dates carries the date: dates A, A,
                    ' B give records "A", "", "B". subOutputListData fills blank dates in again at
                    ' page tops.
                    If Not strNouhinDate = strNouhinKey Then
                        '納品日が変わった場合
                        'Print Table にデータの入れ物を用意
                        srtPrintRec = fncCreatePrintInfo(strNouhinDate)
                    Else
                        '納品日が変わっていない場合
                        'Print Table にデータの入れ物を用意
                        srtPrintRec = fncCreatePrintInfo("")
                    End If
                    '時刻を取得
                    srtPrintRec.strJikoku = dr.Item("納品時刻").ToString
                    ' The time is blanked only when both time and date repeat the previous kept
                    ' row. For date A with times 10, 10, 12, the records hold "10", "", "12"; a
                    ' repeated time on a new date is kept.
                    If Not srtPrintRec.strJikoku = strJikokuKey Then    '時刻が変わった場合

                        strJikokuKey = srtPrintRec.strJikoku
                    Else
                        If strNouhinDate = strNouhinKey Then    '日付・時刻とも前レコードと同じ場合は時刻を空白にする
                            srtPrintRec.strJikoku = ""
                        End If
                    End If

                    ' Food group, code and branch number are stored in the record but are not
                    ' written by subOutputListData.
                    srtPrintRec.intShokuhinGun = Integer.Parse(dr.Item("食品群"))  '集計項目

                    srtPrintRec.intShokuhinCode = Integer.Parse(dr.Item("食品コード")) '食品コード

                    srtPrintRec.strShokuhinEda = dr.Item("食品枝番").ToString    '食品枝番

                    srtPrintRec.strShokuhinNM = dr.Item("食品名").ToString   '食品名

                    srtPrintRec.strMaeThori = dr.Item("前調理記号").ToString    '前調理記号

                    srtPrintRec.strKikaku = dr.Item("規格").ToString '規格

                    srtPrintRec.strSanchi = dr.Item("産地略称").ToString   '産地略称

                    '発注量単位
                    If Integer.Parse(dr.Item("発注量単位")) > 1 Then    '発注量単位が1を超える場合のみ内容量をセット（その他は設定なし）
                        ' Content quantity is set only when the order unit code is above 1;
                        ' otherwise the record keeps whatever fncCreatePrintInfo gave it, and
                        ' subOutputListData prints it only when above zero.
                        srtPrintRec.dblNaiyouRyou = Double.Parse(dr.Item("内容量"))    '内容量
                    End If
                    srtPrintRec.dblSuuryou = Double.Parse(dr.Item("発注量合計"))  '発注量

                    srtPrintRec.strSuuryouTani = dr.Item("発注量単位名")     '数量単位

                    ' Menu date and time category are stored raw and turned into display text only
                    ' at print time, by fncConvDateFormat and fncGetTimeKbnNm.
                    srtPrintRec.strKondateDate = dr.Item("献立日").ToString   '献立日

                    srtPrintRec.intTimeKubun = Integer.Parse(dr.Item("時間区分")) '時間区分

                    srtPrintRec.strRemarks = dr.Item("備考").ToString   '備考

                    '発注書印字テーブルに追加
                    pri_ListPrintInfo.Add(srtPrintRec)

                    ' Counts buffered rows for the current vendor only; this count is what
                    ' subPageFormat and subNewPageLine receive for the block.
                    lngMeisaiCnt += 1       '表示件数加算

                    ' Keys are saved only after the row is buffered, so the next row's break
                    ' checks compare against this kept row.
                    intBefKey = key     '今回キーを退避

                    strNouhinKey = strNouhinDate    '今回キーを退避

                    strGyoushaNm = sGyoushaNm    '今回キーを退避

                    strGyoushaTel = sGyoushaTel    '今回キーを退避

                    strGyoushaFax = sGyoushaFax    '今回キーを退避

                End If

                '---------------------

                'プログレスバー更新
                If fncPrgrsBarCountUp() = False Then
                    '中断ボタン押下
                    Exit Sub
                End If

            Next

            '最終頁
            '改頁
            '各項目のタイトルを印字
            subPageFormat(lngMeisaiCnt)

            'データを印字
            subOutputData(lngMeisaiCnt, strGyoushaNm, strGyoushaTel, strGyoushaFax)

            '改行処理
            subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, lngMeisaiCnt)

        Catch exThrow As clsShard.ThrowException
            ' Same route-append and wrap handling as in fncOvrInitBefore.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                          System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' 印字範囲データをセット 
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">明細件数</param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, ByVal prm_strGyoushaNm As String, ByVal prm_strGyoushaTel As String, ByVal prm_strGyoushaFax As String)

        ' Writes the vendor name, phone and fax at header rows 4, 5 and 6 (pro_row_start_header 1
        ' plus 3, 4 and 5), in columns 1, 3 and 3.
        Try

            '業者名・電話番号・FAX番号
            subDataItemSet(pro_h_col_gyousha, pro_row_start_header + 3, prm_strGyoushaNm)
            subDataItemSet(pro_h_col_tel, pro_row_start_header + 4, prm_strGyoushaTel)
            subDataItemSet(pro_h_col_fax, pro_row_start_header + 5, prm_strGyoushaFax)

            ' The rows written come from pri_ListPrintInfo, so the flush has to run while the
            ' buffer still holds this vendor's records, before subOvrDataSet clears it.
            subOutputListData(prm_lngMeisaiCnt)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                          System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 明細データを印字
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">ページ内の明細件数</param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long)

        'ページまたぎ時のデータ再表示処理等も入れた中でDataをセット、出力

        Try

            Dim srtWkPrint As srtPrintInfo
            ' Detail rows start at row 9 and advance by one per record; the row number alone
            ' decides which rows count as page tops.
            Dim intRow As Integer = pro_row_start_item
            Dim strNouhinDateWork As String = ""       'ヘッダー納品日保存用
            Dim strNouhinTimeWork As String = ""       'ヘッダー納品時刻保存用
            '明細印字
            For Each srtWkPrint In pri_ListPrintInfo

                '納品日

                subDataItemSet(pro_d_col_nouhin_date, intRow, srtWkPrint.strNouhinDate)
                '値が入るときはセットし、ページまたぎ時の日付保存用としても使う
                If srtWkPrint.strNouhinDate <> "" Then
                    ' Remembers the last non-blank date, and below the last non-blank time, so a
                    ' page top can repeat them when its first record carries blanks.
                    strNouhinDateWork = srtWkPrint.strNouhinDate
                End If

                '納品時刻
                If srtWkPrint.strJikoku <> "0" Then
                    ' A time of "0" is never printed, either here or when repeated at a page top.
                    subDataItemSet(pro_d_col_nouhin_time, intRow, srtWkPrint.strJikoku)
                End If
                '値が入るときはセットし、ページまたぎ時の時刻保存用としても使う
                If srtWkPrint.strJikoku <> "" Then
                    strNouhinTimeWork = srtWkPrint.strJikoku
                End If


                'ページをまたいだとき、納品日や納品時刻等の背景色付きの項目を再表示する処理
                If (intRow - pro_row_start_item) Mod c_list.row_item_max = 0 Then      '43行で1ページ
                    '日付の再表示
                    If srtWkPrint.strNouhinDate = "" Then
                        ' A row is a page top when its offset from row 9 is a multiple of 43: rows
                        ' 9, 52, 95 and so on. The 44th record lands on row 52, and if its date
                        ' was blanked as a repeat, the remembered date is written there again.
                        subDataItemSet(pro_d_col_nouhin_date, intRow, strNouhinDateWork)
                    End If
                    '時刻の再表示
                    If srtWkPrint.strJikoku = "" Then
                        ' Skips the repeat when the remembered time is "0", keeping page tops
                        ' consistent with the rule that "0" times stay empty.
                        If strNouhinTimeWork <> "0" Then
                            subDataItemSet(pro_d_col_nouhin_time, intRow, strNouhinTimeWork)
                        End If
                    End If
                End If

                '食品名その他項目
                subDataItemSet(pro_d_col_shokuhin_nm, intRow, srtWkPrint.strShokuhinNM)
                '前調理記号
                subDataItemSet(pro_d_col_mae_thori, intRow, srtWkPrint.strMaeThori)
                '規格
                subDataItemSet(pro_d_col_kikaku, intRow, srtWkPrint.strKikaku)
                '産地
                subDataItemSet(pro_d_col_sanchi, intRow, srtWkPrint.strSanchi)
                '内容量
                If srtWkPrint.dblNaiyouRyou > 0 Then
                    ' A content quantity of zero or below leaves the cell empty.
                    subDataItemSet(pro_d_col_naiyou, intRow, srtWkPrint.dblNaiyouRyou)
                End If
                '発注量
                subDataItemSet(pro_d_col_suuryou, intRow, srtWkPrint.dblSuuryou)
                '発注量単位
                subDataItemSet(pro_d_col_suuryou_tani, intRow, srtWkPrint.strSuuryouTani)
                '使用期間
                subDataItemSet(pro_d_col_shiyou_date, intRow, fncConvDateFormat(clsHPrintHacchuu.pro_DateFormat.ShiyouDate, srtWkPrint.strKondateDate))
                '使用時間
                subDataItemSet(pro_d_col_shiyou_time, intRow, fncGetTimeKbnNm(srtWkPrint.intTimeKubun.ToString))
                '備考

                subDataItemSet(pro_d_col_remarks, intRow, srtWkPrint.strRemarks)

                ' The row advances only after every cell is written, so all fields of one record
                ' share a row.
                intRow += 1
            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                          System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

End Class
