' Produces a per-supplier goods inspection order list on the print sheet from menu-planned food
' rows. subSetCondition stores the order group, the date range and the supplier filter.
' fncOvrGetDataTable turns them into a query, and subOvrDataSet walks the result, collecting
' srtPrintInfo entries in pri_ListPrintInfo and flushing one page each time the supplier code
' changes. Each flush first resizes the detail area with subPageFormat, then writes the group name
' and inspection headings with subHeaderData and fills the detail rows through subOutputData.
' Inspection headings and fixed texts come from pri_KenshuKm, which subGetKenshuKoumokuNm loads
' before any row is processed, so both writers depend on that order.
Imports ComCalLib.clsEnum
''' <summary>
''' For Hun Paper Size Print Excel Method
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintHachuShnKenshu
    Inherits clsBasePrint

    ''発注内訳書のヘッダーで使う列番号
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Columns for the fixed page header: the title and the menu period both go in column 7,
        ''' and the print date goes in column 19. The seal boxes start at column 16, with ouin_offx
        ''' passed as the third argument to subHeadItemSetOuin_S.
        ''' </summary>
        title = 7       'タイトル
        print_date = 19 '印刷日付
        ouin = 16       '押印
        ouin_offx = 19
    End Enum
    ''発注内訳書のヘッダーで使う列番号
    Private Enum c_header_col1 As Integer
        ''' <summary>
        ''' Columns used by subHeaderData. kenshuKm is the first inspection column, so inspection
        ''' item j lands in column kenshuKm - 1 + j; for example, item 3 goes in column 13. The
        ''' detail rows use the same base column for the fixed texts.
        ''' </summary>
        hacchuu_gnm = 1     '発注業者名
        hacchuu_date = 7     '発注日
        hacchuu_tel = 3
        hacchuu_fax = 3
        hacchuu_grop = 7     'グループ名
        kenshuKm = 11
    End Enum
    ''発注内訳書のリストで使う行・列番号
    Private Enum c_list As Integer
        ''' <summary>
        ''' row_start_item and row_item_max drive the page-top test in subOutputListData. A detail
        ''' row counts as a page top when (Row - 9) Mod 30 is 0, which means rows 9, 39, 69 and so
        ''' on.
        ''' </summary>
        row_start_header = 1    'ヘッダー開始行番号
        row_start_item = 9      '商品開始行
        row_max = 38            '最大行数（コピー行除く）
        col_max = 19            '最大列数
        row_item_max = 30       '最大商品数
    End Enum

    ''発注内訳書リスト明細の列番号
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' Detail columns written by subOutputListData for each srtPrintInfo entry, one sheet row
        ''' per entry.
        ''' </summary>
        nouhin_date = 1     '納品日付
        shiyou_date = 2     '使用日付
        shokuhin_nm = 3     '食品名
        mae_thori = 6       '前処理
        kikaku = 7          '規格
        naiyou = 8          '内容量
        suuryou = 9         '数量
        suuryou_tani = 10       '数量単位
        kenshuMn = 11
    End Enum
    ''日付フォーマット
    Protected Enum pro_DateFormat
        ''' <summary>
        ''' Formats understood by fncConvDateFormat. Every input date is split by position as an
        ''' 8-character yyyyMMdd string, and any other length gives an empty result.
        ''' </summary>
        NouhinDate_Kakko    '納品日・(曜日)   ex. 9/1(日)
        NouhinDate_Week
        ShiyouDate          '使用日          ex. 9/1
        ShiyouDate_Kakko    '使用日           ex. 9/1(日)
        Kondate_Kikan       '献立期間  
    End Enum

    ''' <summary>
    ''' Filled by subSetCondition and read by the query builder and both header writers, so it must
    ''' be set before printing starts.
    ''' </summary>
    Protected pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Holds the srtPrintInfo entries for the supplier page being built. subOvrDataSet appends to
    ''' it, subOutputListData reads it, and the list is cleared after each page flush.
    ''' </summary>
    Private pri_ListPrintInfo As New ArrayList
    ''' <summary>
    ''' Inspection items indexed from 1; element 0 is never filled or read. The loops run to UBound,
    ''' so an empty master (ReDim to 0) makes them write nothing.
    ''' </summary>
    Private pri_KenshuKm() As KenshuInfo

    ''' <summary>
    ''' Condition
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>
        ''' intGyoushaNo selects the supplier filter in fncOvrGetDataTable. A value above 0 selects
        ''' one supplier, 0 selects every row with a nonzero supplier code, and -1 selects only rows
        ''' whose code is 0. Any other negative value adds no supplier condition.
        ''' </summary>
        Dim intHacchuuNo As Integer
        Dim strHacchuuGrp As String         'グループ名
        Dim srtDate As CdtnSub_RangeDt      '開始・終了
        Dim intGyoushaNo As Integer         '業者
        Dim strGyoushaNm As String     '業者名
    End Structure
    ''' <summary>
    ''' One inspection item from the master. srtKenshuKm is the heading written in row 8,
    ''' srtKenshuNm is the fixed text repeated in every detail row, and intIchi is that text's
    ''' horizontal alignment (1 left, 2 center, 3 right).
    ''' </summary>
    Private Structure KenshuInfo
        Dim intKenshuNo As Integer
        Dim srtKenshuKm As String
        Dim srtKenshuNm As String
        Dim intIchi As Integer
    End Structure

    ''' <summary>
    ''' PrintInfo
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtPrintInfo
        ''' <summary>
        ''' A string field left empty or Nothing means the value did not change from the previous
        ''' entry, so subOutputListData leaves that cell blank; VB treats Nothing as equal to an
        ''' empty string in the &lt;&gt; tests. dblNaiyouRyou stays 0 unless the order unit is above
        ''' 1, and a 0 also suppresses its cell.
        ''' </summary>
        Dim strNouhinDate As String
        Dim intJikoku As Integer
        Dim strKondateDate As String
        Dim intTimeKubun As Integer
        Dim strGyoushaNm As String     '業者名
        Dim strTel As String
        Dim strFax As String
        Dim strShokuhinNM As String
        Dim strMaeThori As String
        Dim strKikaku As String
        Dim dblNaiyouRyou As Double
        Dim dblSuuryou As Double
        Dim strSuuryouTani As String
    End Structure

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Only stores the values. The dates are later both quoted into SQL and split by position as
    ''' yyyyMMdd, so they must be 8 characters long.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intHacchuGrpNo As Integer, ByVal prm_strHacchuGrpNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intGyoshaCode As Integer, ByVal prm_strGyoshaName As String)
        pri_srtCdtn.intHacchuuNo = prm_intHacchuGrpNo
        pri_srtCdtn.strHacchuuGrp = prm_strHacchuGrpNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intGyoushaNo = prm_intGyoshaCode
        pri_srtCdtn.strGyoushaNm = prm_strGyoshaName
    End Sub

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            ' Prepares the work data for the order group and date range before the query reads it;
            ' the remaining literal arguments are passed as fixed values.
            Call pro_clsCom.subInsWokrHachuGrp(pri_srtCdtn.intHacchuuNo, _
                                               pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                               True, "", "", -1, -1, False)

            Dim p_strTargetTbl As String = "T_献立予定食品"

            Dim p_strWhereMng As String = ""
            Dim p_strWhereKbn As String = ""
            Dim p_strFromRpt As String = ""

            ' Single quotes are doubled so that a date containing one cannot end the SQL literal
            ' early; a Nothing date becomes an empty string first.
            Dim p_strDateS As String = If(pri_srtCdtn.srtDate.strS, "").Replace("'", "''")
            Dim p_strDateE As String = If(pri_srtCdtn.srtDate.strE, "").Replace("'", "''")

            ' The group number is an integer, so it is inserted without quotes.
            p_strWhereMng &= String.Format(" MS.発注グループ番号 = {0} ", pri_srtCdtn.intHacchuuNo)

            ' BETWEEN is inclusive, so rows on both the start date and the end date are selected.
            p_strWhereMng &= String.Format(" AND {0}.使用日 BETWEEN '{1}' AND '{2}' ", _
                                       p_strTargetTbl, _
                                       p_strDateS, p_strDateE)

            ' The supplier condition is kept as a separate fragment that begins with AND, so it
            ' can be appended after the group and date conditions.
            If pri_srtCdtn.intGyoushaNo > 0 Then
                p_strWhereKbn &= String.Format(" AND {0}.発注業者コード = {1} ", p_strTargetTbl, pri_srtCdtn.intGyoushaNo)

            ElseIf pri_srtCdtn.intGyoushaNo = 0 Then
                p_strWhereKbn &= String.Format(" AND {0}.発注業者コード <> 0 ", p_strTargetTbl)

            ElseIf pri_srtCdtn.intGyoushaNo = -1 Then
                p_strWhereKbn &= String.Format(" AND {0}.発注業者コード = 0 ", p_strTargetTbl)
            End If

            p_strFromRpt = "GYOUSHA"
            Dim p_clsSql As New clsPrintHachuCom

            ' clsPrintHachuCom builds the full statement from the source name and the two
            ' condition fragments. The fragments begin with spaces so that they can be joined
            ' directly.
            Dim p_strSqlShnKenshuu As String = p_clsSql.fncGetShnKenshuuSql( _
                                    p_strFromRpt, _
                                    p_strWhereMng, _
                                    p_strWhereKbn _
                                    )
            Return pro_clsDb.fncGetQueryData(p_strSqlShnKenshuu)
        Catch ex As ThrowException
            ' An error that is already wrapped gets this method added to its path and is rethrown,
            ' while any other exception is wrapped once with the class and method name. Every
            ' method here repeats this pattern.
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' A page is flushed every time the supplier code differs from the previous kept row. A
    ''' supplier code that reappears after a different one therefore starts a second page.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim Rtn As Integer
            ' p_intSyubetu holds the supplier code of the last kept row; -1 marks that no row has
            ' been kept for the current page yet.
            Dim p_intSyubetu As Integer = -1
            Dim p_strOldGyoushaName As String = ""
            Dim p_strNouhinDate As String = ""
            Dim p_intSyokuji As Integer = -1
            Dim p_strKondaynDate As String = ""
            Dim p_intTimeKubun As Integer = -1
            Dim p_srtPrintInfo As New srtPrintInfo
            Dim p_lngMeisaiListCnt As Long = 0
            Dim p_intJikoku As Integer
            Dim p_intNewTimeKubun As Integer
            Dim p_strFax As String
            Dim p_strNewGyoushaName As String
            Dim p_strNewKondateDate As String
            Dim p_strNewNouhinDate As String
            Dim p_strTel As String

            '検収項目名を取得
            Call subGetKenshuKoumokuNm()

            ' The inspection item master was loaded just above, so every flush below can index
            ' pri_KenshuKm.
            With prm_dt

                ' Rows are read by index. Numeric columns are parsed from their text with
                ' Integer.Parse, so a non-numeric value throws and is wrapped by the handler.
                For Rtn = 0 To .Rows.Count - 1
                    Dim row As DataRow = prm_dt.Rows(Rtn)
                    ' 業者名
                    p_strNewGyoushaName = row("業者名").ToString()
                    ' 納品日
                    p_strNewNouhinDate = row("納品日").ToString()
                    ' 納品時刻
                    p_intJikoku = Integer.Parse(CStr(row("納品時刻")))
                    ' 献立日
                    p_strNewKondateDate = row("献立日").ToString()
                    ' 時間区分
                    p_intNewTimeKubun = Integer.Parse(CStr(row("時間区分")))
                    ' 電話番号
                    p_strTel = row("電話番号").ToString()
                    ' FAX番号
                    p_strFax = row("FAX番号").ToString()

                    ' 発注区分
                    Dim hatchubunn As Integer = Integer.Parse(CStr(row("発注区分")))
                    ' 発注業者コード
                    Dim hattyugyosyacode As Integer = Integer.Parse(CStr(row("発注業者コード")))

                    ' Rows whose order kind equals Oufuku are skipped entirely: they neither add a
                    ' line nor update the previous-value trackers, though they still advance the
                    ' progress bar.
                    If hatchubunn <> clsEnum.e_hacchuu_kbn.Oufuku Then
                        ' 発注業者コード が前と違ったら新しいページを作る
                        If hattyugyosyacode <> p_intSyubetu Then

                            ' 最初の行じゃなければ明細をクリア
                            If p_intSyubetu <> -1 Then
                                ' Flush order matters. Rows are inserted before any data is
                                ' written so that the detail area fits the count. Then the header
                                ' and the details are written, and finally subNewPageLine is
                                ' called with 8, 19, 30 and the count.
                                Call subPageFormat(p_lngMeisaiListCnt)
                                Call subHeaderData()
                                Call subOutputData(p_lngMeisaiListCnt, _
                                                    p_strOldGyoushaName)
                                subNewPageLine(8, 19, 30, CInt(p_lngMeisaiListCnt))

                                ' A new page on Sheet1 is started only when another supplier
                                ' follows; the last page, flushed after the loop, is not followed
                                ' by this call.
                                Call subNewPage("Sheet1")

                                '日付の食事もクリア
                                p_intSyubetu = -1
                                ' All previous-value trackers are reset so that the first row of
                                ' the new supplier prints its delivery date, menu date and
                                ' supplier details in full.
                                p_strNouhinDate = ""
                                p_intSyokuji = -1
                                p_strKondaynDate = ""
                                p_intTimeKubun = -1
                                p_strOldGyoushaName = ""
                                p_lngMeisaiListCnt = 0
                                pri_ListPrintInfo.Clear()
                            End If

                        End If

                        ' 納品日が前と違ったらリストを新しく作る
                        If p_strNewNouhinDate <> p_strNouhinDate Then
                            ' Only a change of delivery date keeps the date in the new entry.
                            ' Otherwise the empty date makes that cell blank, so a repeated date
                            ' appears once per run.
                            p_srtPrintInfo = fncCreatePrintInfo(p_strNewNouhinDate)
                        Else
                            p_srtPrintInfo = fncCreatePrintInfo("")
                        End If

                        If p_strNewNouhinDate <> p_strNouhinDate Then
                            p_srtPrintInfo.strNouhinDate = p_strNewNouhinDate
                            p_srtPrintInfo.intJikoku = p_intJikoku
                            p_srtPrintInfo.strKondateDate = p_strNewKondateDate
                            p_srtPrintInfo.intTimeKubun = p_intNewTimeKubun
                        End If

                        ' Menu date, delivery time and time class are also copied when only the
                        ' menu date changes; when neither date changed they stay empty or 0.
                        If p_strNewKondateDate <> p_strKondaynDate Or _
                           p_strNewNouhinDate <> p_strNouhinDate Then
                            p_srtPrintInfo.intJikoku = p_intJikoku
                            p_srtPrintInfo.strKondateDate = p_strNewKondateDate
                            p_srtPrintInfo.intTimeKubun = p_intNewTimeKubun
                        End If
                        ' Supplier name, telephone and fax are stored only on the first entry of
                        ' each name. subOutputListData writes them to fixed header cells, not to
                        ' the detail row.
                        If p_strNewGyoushaName <> p_strOldGyoushaName Then
                            p_srtPrintInfo.strGyoushaNm = p_strNewGyoushaName
                            p_srtPrintInfo.strTel = p_strTel
                            p_srtPrintInfo.strFax = p_strFax
                        End If

                        p_srtPrintInfo.strShokuhinNM = row("食品名").ToString()
                        p_srtPrintInfo.strMaeThori = row("前調理記号").ToString()
                        p_srtPrintInfo.strKikaku = row("規格").ToString()
                        ' Content amount is kept only when the order unit value is above 1. For
                        ' example, a unit of 1 leaves 0, which hides the cell.
                        If Integer.Parse(CStr(row("発注量単位"))) > 1 Then
                            p_srtPrintInfo.dblNaiyouRyou = Double.Parse(CStr(row("内容量")))
                        End If
                        p_srtPrintInfo.dblSuuryou = Double.Parse(CStr(row("発注量合計")))

                        p_srtPrintInfo.strSuuryouTani = CStr(row("発注量単位名"))

                        ' srtPrintInfo is a structure, so Add stores a boxed copy, and rebuilding
                        ' p_srtPrintInfo on later rows does not change entries already in the
                        ' list.
                        pri_ListPrintInfo.Add(p_srtPrintInfo)

                        p_lngMeisaiListCnt = p_lngMeisaiListCnt + 1

                        ' Trackers are updated only for kept rows, so the next comparison is
                        ' against the last line that will be printed.
                        p_intSyubetu = hattyugyosyacode

                        p_strNouhinDate = p_strNewNouhinDate
                        p_intSyokuji = p_intJikoku
                        p_strKondaynDate = p_strNewKondateDate
                        p_intTimeKubun = p_intNewTimeKubun
                        p_strOldGyoushaName = p_strNewGyoushaName
                    End If

                    ' When the progress bar reports cancellation, the method returns at once,
                    ' without the final page flush below.
                    If fncPrgrsBarCountUp() = False Then Exit Sub
                Next
            End With

            '最後の件数は、ページ、ヘッダー、明細の出力を行う
            Call subPageFormat(p_lngMeisaiListCnt)
            ' The last supplier's page is flushed here. With an empty table this still runs once
            ' with a count of 0, writing the header and the fixed inspection texts on an otherwise
            ' empty page.
            Call subHeaderData()
            Call subOutputData(p_lngMeisaiListCnt, _
                               p_strOldGyoushaName)
            subNewPageLine(8, 19, 30, CInt(p_lngMeisaiListCnt))

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Protected Overrides Sub subOvrHeadItemSet()
        Dim Row As Integer
        Const c_INTCOL As Integer = 1

        Try
            Row = c_INTCOL

            ' タイトル
            Call subHeadItemSetTitle(c_header_col.title, Row, "")

            '押印欄
            Call subHeadItemSetOuin_S(c_header_col.ouin, Row, c_header_col.ouin_offx)

            ' Row moves from 1 to 3 for the menu period, and the print date below is placed two
            ' rows further down, on row 5.
            Row = Row + 2

            ' 献立期間
            Call subHeadItemSetItem(c_header_col.title, Row, _
                                     fncConvDateFormat(pro_DateFormat.Kondate_Kikan, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE), False)

            ' 印刷日
            Call subHeadItemSetPrintDate(c_header_col.print_date, Row + 2)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the order group name at column 7, row 6 (Col + 5), and each inspection heading in row
    ''' 8 (Col + 7) from column 11 onward. An empty heading leaves its cell untouched.
    ''' </summary>
    Private Sub subHeaderData()
        Dim iCol As Integer
        Dim Col As Integer
        Const c_INTCOL As Integer = 1
        Dim j As Integer

        Try
            Col = c_INTCOL

            Call subDataItemSet(c_header_col1.hacchuu_grop, _
                                Col + 5, _
                                pri_srtCdtn.strHacchuuGrp, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)

            ' Starts at 1 because element 0 is unused; with no inspection items UBound is 0 and
            ' nothing is written.
            For j = 1 To UBound(pri_KenshuKm, 1)
                iCol = c_header_col1.kenshuKm
                If pri_KenshuKm(j).srtKenshuKm <> "" Then
                    Call subDataItemSet(iCol - 1 + j, (Col + 7), pri_KenshuKm(j).srtKenshuKm, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, _
                               ByVal prm_strOldGyoushaName As String)
        Try
            ' The list entries already carry the supplier details, so only the entry count is
            ' passed on.
            Call subOutputListData(prm_lngMeisaiCnt)
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Listの内容をセルにセットする
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">リストの行数</param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long)
        Dim Row As Integer
        Dim p_strKondaynDate As String         '献立日 前回値
        Dim p_srtWorkInfo As srtPrintInfo
        Dim i, j As Integer
        Dim iCol As Integer
        Dim p_strNouhinDate As String
        Const c_STARTROW_COL As Integer = 9  '開始行

        Try
            ' Details start at row 9, and each entry takes exactly one row, so entry n goes to row
            ' 8 + n.
            Row = c_STARTROW_COL

            ' These hold the last non-empty delivery and menu dates so that a page-top row can
            ' repeat them even when its own entry left them blank.
            p_strKondaynDate = ""
            p_strNouhinDate = ""
            For Each p_srtWorkInfo In pri_ListPrintInfo
                ' 業者名
                If p_srtWorkInfo.strGyoushaNm <> "" Then
                    ' Supplier name, telephone and fax go to fixed cells (column 1 row 4, then
                    ' column 3 rows 5 and 6). Only entries carrying these values write them, and
                    ' later entries with blanks leave the cells alone.
                    Call subDataItemSet(1, 4, p_srtWorkInfo.strGyoushaNm, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If
                ' 電話番号
                If p_srtWorkInfo.strTel <> "" Then
                    Call subDataItemSet(3, 5, p_srtWorkInfo.strTel, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If
                ' FAX番号
                If p_srtWorkInfo.strFax <> "" Then
                    Call subDataItemSet(3, 6, p_srtWorkInfo.strFax, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If
                ' 納品日
                If p_srtWorkInfo.strNouhinDate <> "" Then
                    ' Delivery dates print with the weekday text (ShiyouDate_Kakko), while menu
                    ' dates print without it (ShiyouDate).
                    Call subDataItemSet(c_list_col.nouhin_date, Row, fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, p_srtWorkInfo.strNouhinDate), False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If

                If p_srtWorkInfo.strNouhinDate <> "" Then
                    p_strNouhinDate = p_srtWorkInfo.strNouhinDate
                End If

                ' 使用日
                If p_srtWorkInfo.strKondateDate <> "" Then
                    Call subDataItemSet(c_list_col.shiyou_date, Row, fncConvDateFormat(pro_DateFormat.ShiyouDate, p_srtWorkInfo.strKondateDate), False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                End If

                If p_srtWorkInfo.strKondateDate <> "" Then
                    p_strKondaynDate = p_srtWorkInfo.strKondateDate
                End If


                ' ページ先頭の行では日付を省略せずに表示
                If (Row - c_list.row_start_item) Mod c_list.row_item_max = 0 Then

                    ' On a page-top row (for example, row 39 after 30 entries), a blank date is
                    ' filled from the last value seen, so each printed page starts with both
                    ' dates.
                    If p_srtWorkInfo.strNouhinDate = "" Then
                        Call subDataItemSet(c_list_col.nouhin_date, Row, fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, p_strNouhinDate), False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                    End If

                    If p_srtWorkInfo.strKondateDate = "" Then
                        Call subDataItemSet(c_list_col.shiyou_date, Row, fncConvDateFormat(pro_DateFormat.ShiyouDate, p_strKondaynDate), False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                    End If

                End If

                '食品名
                Call subDataItemSet(c_list_col.shokuhin_nm, Row, p_srtWorkInfo.strShokuhinNM, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)

                '前処理
                Call subDataItemSet(c_list_col.mae_thori, Row, p_srtWorkInfo.strMaeThori, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)

                '規格
                Call subDataItemSet(c_list_col.kikaku, Row, p_srtWorkInfo.strKikaku, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)

                '内容量
                If p_srtWorkInfo.dblNaiyouRyou > 0 Then
                    ' This overload takes the number directly. A value of 0 means the unit did not
                    ' qualify, and the cell is skipped.
                    Call subDataItemSet(c_list_col.naiyou, Row, p_srtWorkInfo.dblNaiyouRyou)
                End If

                '数量
                Call subDataItemSet(c_list_col.suuryou, Row, p_srtWorkInfo.dblSuuryou)

                '数量単位名
                Call subDataItemSet(c_list_col.suuryou_tani, Row, p_srtWorkInfo.strSuuryouTani, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)

                ' Each detail row repeats the fixed inspection texts from column 11 onward and
                ' aligns them by intIchi. Values other than 1 to 3 keep the cell's existing
                ' alignment.
                For j = 1 To UBound(pri_KenshuKm, 1)

                    iCol = c_header_col1.kenshuKm
                    If pri_KenshuKm(j).srtKenshuNm <> "" Then
                        Call subDataItemSet(iCol - 1 + j, Row, pri_KenshuKm(j).srtKenshuNm, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                        Select Case pri_KenshuKm(j).intIchi
                            Case 1
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Left)
                            Case 2
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Center)
                            Case 3
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Right)
                        End Select
                    End If
                Next

                ' 次の行へ
                Row = Row + 1

            Next

            ' Pads the rest of the 30-line template with the same fixed inspection texts; with 30
            ' or more entries the range is empty. For example, 12 entries use rows 9 to 20, and
            ' this loop fills rows 21 to 38.
            For i = pri_ListPrintInfo.Count + 1 To 30

                For j = 1 To UBound(pri_KenshuKm, 1)
                    iCol = c_header_col1.kenshuKm
                    If pri_KenshuKm(j).srtKenshuNm <> "" Then
                        Call subDataItemSet(iCol - 1 + j, Row, pri_KenshuKm(j).srtKenshuNm, False, clsEnum.e_color.Nothing, clsEnum.e_color.Nothing)
                        Select Case pri_KenshuKm(j).intIchi
                            Case 1
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Left)
                            Case 2
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Center)
                            Case 3
                                Call subCellAlignHzn(iCol - 1 + j, Row, iCol - 1 + j, Row, clsEnum.e_alm_hzn.Right)
                        End Select
                    End If

                Next

                ' 次の行へ
                Row = Row + 1
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub subGetKenshuKoumokuNm()
        Dim p_dtKenshuuInfo As DataTable
        Dim i As Integer

        Try
            ' The inspection item master is read in full, and each row becomes one element,
            ' starting at index 1, in row order.
            p_dtKenshuuInfo = pro_clsDb.fncGetTblData(e_data_kind.m_shnkenshu)
            ' Using disposes the table once the values have been copied into pri_KenshuKm.
            Using p_dtKenshuuInfo
                If p_dtKenshuuInfo.Rows.Count > 0 Then
                    For i = 0 To (p_dtKenshuuInfo.Rows.Count - 1)

                        ' ReDim Preserve grows the array by one element per row while keeping
                        ' earlier entries; writing at index i + 1 keeps element 0 unused.
                        ReDim Preserve pri_KenshuKm(i + 1)
                        pri_KenshuKm(i + 1).intKenshuNo = CInt(p_dtKenshuuInfo.Rows(i).Item("検収項目コード"))
                        pri_KenshuKm(i + 1).srtKenshuKm = CStr(p_dtKenshuuInfo.Rows(i).Item("検収項目名"))
                        pri_KenshuKm(i + 1).srtKenshuNm = CStr(p_dtKenshuuInfo.Rows(i).Item("明細固定文字"))
                        pri_KenshuKm(i + 1).intIchi = CInt(p_dtKenshuuInfo.Rows(i).Item("固定文字配置位置区分"))
                    Next i
                Else
                    ' An empty master leaves a one-element array, so UBound is 0 and every 1-based
                    ' loop over it is skipped.
                    ReDim pri_KenshuKm(0)
                End If
            End Using
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat _
                            , ByVal prm_Date1 As String, Optional ByVal prm_Date2 As String = "") As String
        fncConvDateFormat = ""
        Try

            ' Any first date that is not exactly 8 characters after trimming returns an empty
            ' string, so a blank date prints nothing.
            If prm_Date1.Trim.Length <> 8 Then
                Exit Function
            End If

            Select Case prm_FormatKbn
                Case pro_DateFormat.NouhinDate_Kakko
                    ' Month and day are parsed as integers to drop leading zeros, so month 09 and
                    ' day 01 become 9/1, followed by the weekday text from fncGetYoubiName.
                    fncConvDateFormat = String.Format("{0}/{1}{2}", _
                                     Integer.Parse(prm_Date1.Substring(4, 2)), _
                                     Integer.Parse(prm_Date1.Substring(6)), _
                                     pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))
                Case pro_DateFormat.NouhinDate_Week
                    fncConvDateFormat = String.Format("{0}年 {1}月 {2}日 {3}", _
                                     Integer.Parse(prm_Date1.Substring(0, 4)), _
                                     Integer.Parse(prm_Date1.Substring(4, 2)), _
                                     Integer.Parse(prm_Date1.Substring(6, 2)), _
                                     pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.str3))
                Case pro_DateFormat.Kondate_Kikan
                    ' The years are kept as text while month and day are parsed. Only prm_Date1 is
                    ' length-checked, so prm_Date2 must also be 8 characters for the substrings to
                    ' succeed.
                    fncConvDateFormat = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日", _
                                     prm_Date1.Substring(0, 4), _
                                     Integer.Parse(prm_Date1.Substring(4, 2)), _
                                     Integer.Parse(prm_Date1.Substring(6, 2)), _
                                     prm_Date2.Substring(0, 4), _
                                     Integer.Parse(prm_Date2.Substring(4, 2)), _
                                     Integer.Parse(prm_Date2.Substring(6, 2)))
                Case pro_DateFormat.ShiyouDate
                    fncConvDateFormat = String.Format("{0}/{1}", _
                                     Integer.Parse(prm_Date1.Substring(4, 2)), _
                                     Integer.Parse(prm_Date1.Substring(6, 2)))
                Case pro_DateFormat.ShiyouDate_Kakko
                    fncConvDateFormat = String.Format("{0}/{1}{2}", _
                                     Integer.Parse(prm_Date1.Substring(4, 2)), _
                                     Integer.Parse(prm_Date1.Substring(6)), _
                                     pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))
            End Select
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 印刷情報を作成
    ''' </summary>
    ''' <param name="prm_strNouhinDate">納品日</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncCreatePrintInfo(ByVal prm_strNouhinDate As String) As srtPrintInfo
        Try
            ' A new structure has every other field at its default (Nothing or 0), which the
            ' output code reads as unchanged and leaves blank.
            Dim p_srtPrintInfo As New srtPrintInfo

            p_srtPrintInfo.strNouhinDate = prm_strNouhinDate
            Return p_srtPrintInfo
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Private Sub subPageFormat(ByRef prm_RowCntUp As Long)
        Dim Rtn As Long
        Try
            ' The template holds 30 detail lines, and each entry beyond that adds one call to
            ' subRowInsertCopied(10, 11). For example, 33 entries make 3 calls, and 30 or fewer
            ' make none.
            If prm_RowCntUp > 30 Then
                For Rtn = 31 To prm_RowCntUp
                    Call subRowInsertCopied(10, 11)
                Next
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
