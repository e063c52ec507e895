''' <summary>
''' Lays out the monthly count sheet with one eight-row block per meal type, so all of the
''' facility's types appear on one sheet, followed by grand totals. The constructor sets the column
''' layout and footer row, subSetCondition forces the all-types value -2, and fncOvrInitBefore reads
''' how many types to expect. subOvrPageFormat adds template blocks when more than five types are
''' expected. subOvrDataSet then walks the rows, sorted by fncGetSqlOrderBy, with a control break:
''' it prints each block, writes the footer and removes unused rows.
''' </summary>
Public Class clsHPrintShokusuuList_M_1
    Inherits clsHPrintShokusuuList_M

    ''' <summary>
    ''' Type count for the facility, read in fncOvrInitBefore; a count above 5 adds template blocks
    ''' and moves the footer row.
    ''' </summary>
    Private pri_intOutputShokushuCnt As Integer

    Private Const pri_conSheet As String = "食種毎"

#Region "列挙体"
    ''' <summary>
    ''' The template holds 5 blocks starting at row 7, so the footer row is 7 + 5 × 8 = 47.
    ''' </summary>
    Private Enum c_list_1
        row_start_footer = 47       '最後行
        max_shokushu_cnt = 5        '食種最大数
    End Enum

    ''' <summary>
    ''' Day columns start at 3; the sum column 34 sits right after day 31 in column 33.
    ''' </summary>
    Private Enum c_list_col_1
        shokushu = 1        '食種区分
        time_kbn = 2        '時間区分
        day_start = 3       '日付開始位置
        sum = 34            '時間区分計
    End Enum
#End Region

    Public Sub New(prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' The sheet name and layout are set here so that base methods can read them from the first
        ' call.
        pro_strSheetNm = pri_conSheet

        pro_intRowStartFooter = CInt(c_list_1.row_start_footer)
        pro_intCol_time_kbn = CInt(c_list_col_1.time_kbn)
        pro_intCol_day_start = CInt(c_list_col_1.day_start)
        pro_intCol_sum = CInt(c_list_col_1.sum)
    End Sub

    Public Overrides Sub subSetCondition(prm_intShisetsuNo As Integer, prm_strShisetsuNm As String,
            prm_strDate As String, prm_intShokushuNo As Integer, prm_strShokushuNm As String,
            prm_intKonKind As clsEnum.e_kon_kind, prm_strKonKindNm As String)
        ' Passing -2 drops the type filter from the query, so every type is fetched; the type name
        ' is still passed on.
        MyBase.subSetCondition(prm_intShisetsuNo, prm_strShisetsuNm, prm_strDate,
                -2, prm_strShokushuNm, prm_intKonKind, prm_strKonKindNm)
    End Sub

    Protected Overrides Function fncGetSqlOrderBy() As String

        ' Sorting by display order, then date, then time keeps each type's rows together for the
        ' break in subOvrDataSet; rows that differ only in 入所者区分 share a key and are summed.
        Return "ORDER BY 表示順, 献立日, 時間区分, 入所者区分"

    End Function

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' The type count is read only when the base checks pass.
            If Not MyBase.fncOvrInitBefore() Then
                Return False
            End If

            '出力すべき食種数を取得
            pri_intOutputShokushuCnt = pro_clsHPrintFunc.fncGetShokushuCnt(pro_srtCdtn.srtShisetsu.intNo)

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Protected Overrides Sub subOvrPageFormat()
        Try
            Dim intAddCnt As Integer
            Dim intRowSrc As Integer
            Dim intRowDest As Integer
            Dim intIndexRow As Integer
            Dim intIndexShokushu As Integer

            '食種数が保持すべき食種数より多ければ行を追加する
            If pri_intOutputShokushuCnt > 5 Then
                ' Each type beyond 5 gets 8 copied rows; 7 types means 2 × 8 = 16 copies.
                intAddCnt = pri_intOutputShokushuCnt - 5
                For intIndexShokushu = 0 To intAddCnt - 1
                    For intIndexRow = 0 To 7
                        'コピー元コピー先行取得
                        intRowSrc = CInt(c_list.row_span) + Me.fncGetRowStart + intIndexRow
                        ' The source is the second block and the destination the third, both
                        ' offset by fncGetRowStart; the destination does not change between
                        ' passes. With a row start of 7, rows 15-22 go to rows 23-30.
                        intRowDest = CInt(c_list.row_span) * 2 + Me.fncGetRowStart + intIndexRow
                        subRowInsertCopied(intRowSrc, intRowDest)
                    Next
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Overrides Sub subOvrDataSet(prm_dt As DataTable)

        Try
            Dim intRowFooterTotal As Integer
            Dim intRowData As Integer

            Dim intKonSyuBack As Integer
            Dim intTimeKbnBack As Integer
            Dim strDateXMLBack As String
            Dim lngShs As Long

            Dim strShs As String

            Dim dr As DataRow
            Dim i As Integer
            Dim intKonSyu As Integer
            Dim intTimeKbn As Integer
            Dim strDateXML As String

            Dim intDeleteCnt As Integer

            Dim intCnt As Integer

            ' The -1 and empty values mean no row has been read yet, so the first row triggers a
            ' break without storing anything.
            intKonSyuBack = -1
            strDateXMLBack = ""
            intTimeKbnBack = -1
            lngShs = 0
            intRowData = 0
            intCnt = 0

            For i = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i)

                '食種区分
                intKonSyu = Integer.Parse(CStr(dr("食種区分")))
                strDateXML = dr("献立日").ToString
                intTimeKbn = Integer.Parse(CStr(dr("時間区分")))

                'ブレイク判定
                If intKonSyu <> intKonSyuBack Or
                        strDateXML <> strDateXMLBack Or
                        intTimeKbn <> intTimeKbnBack Then

                    '時間帯ブレイク処理
                    If intTimeKbnBack <> -1 Then
                        ' A change of type, date or time closes the previous key, and its summed
                        ' count is stored before the block can change.
                        subSaveShs(lngShs, strDateXMLBack, intTimeKbnBack)
                    End If

                    '食種ブレイク処理
                    If intKonSyu <> intKonSyuBack Then
                        ' A new type first prints and totals the previous block, then starts a
                        ' fresh block at the current row with the type name and time labels.
                        If intKonSyuBack <> -1 Then
                            '前の食種の出力
                            subOutputData()
                            subAddAllShs()
                        End If

                        '食種が切り替わった場合
                        pro_ListPrintInfo = New srtPrintInfo
                        pro_ListPrintInfo.init(pro_intEndDay)

                        intCnt += 1
                        intRowData = pro_intRowCnt
                        strShs = dr("食種名").ToString
                        subDataItemSet(c_list_col_1.shokushu, intRowData, strShs, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                        subDataTimeKbnNm(c_list_col_1.time_kbn, intRowData)
                    End If
                End If

                ' The count column is the kind prefix from pro_strKonKind plus 実人数, summed across
                ' rows that share a key.
                lngShs += Long.Parse(CStr(dr(pro_strKonKind(pro_srtCdtn.intKonKind) & "実人数")))


                '編集値の保存
                intKonSyuBack = intKonSyu
                strDateXMLBack = strDateXML
                intTimeKbnBack = intTimeKbn

                ' When the progress step returns False, the method leaves at once, with no footer
                ' and no row deletion.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If
            Next

            '最終行の処理------------------------------------
            If intTimeKbnBack <> -1 Then
                ' After the loop, the last key and the last block are still pending, and they are
                ' stored and printed here.
                subSaveShs(lngShs, strDateXMLBack, intTimeKbnBack)
            End If

            If intKonSyuBack <> -1 Then
                '食種が切り替わった場合
                subOutputData()
                subAddAllShs()
            End If

            ' This is the row just below the last printed block.
            intRowFooterTotal = pro_intRowCnt

            If pri_intOutputShokushuCnt > 5 Then
                ' With more than 5 types the footer moves to row 7 + 8 × n, for example row 63 for
                ' 7 types; otherwise the template's row 47 is used.
                intRowData = 6 + pri_intOutputShokushuCnt * 8 + 1

            Else
                intRowData = pro_intRowStartFooter
            End If

            '集計値を出力
            subOutputFooter(intRowData)

            '出力した食種数が出力すべき食種数または5に満たなければ余った行を削除
            If pri_intOutputShokushuCnt > intCnt OrElse intCnt < 5 Then
                ' Rows are kept only when every expected type printed and there were at least 5.
                ' For example, 3 types from row 7 end at row 31 with the footer at 47, so rows 31 to
                ' 47 go (the second argument is the last row, not a count).
                intDeleteCnt = intRowData + 1 - intRowFooterTotal '合計が押し上げたから +1する
                subRowDelete(intRowFooterTotal, intRowFooterTotal + intDeleteCnt - 1)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
