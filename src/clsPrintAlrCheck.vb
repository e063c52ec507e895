' Prints up to three item lists side by side on each sheet page, each list in a block seven
' columns wide. subOvrSetListInit picks the block for a list index, starts a new page every third
' list, formats it and writes a date above each list on that page. fncSetMeisaiData then writes
' the rows of pro_ListPrintInfo into the block chosen by pri_intListIdx. Because pri_intListIdx is
' shared between these two calls, each list index must pass through subOvrSetListInit before
' fncSetMeisaiData. Page title, condition names and footer text come from subOvrHeadItemSet.
Imports System.Reflection

Public Class clsPrintAlrCheck
    Inherits clsPrintAlrKonList_2
    ''' <summary>
    ''' Passes the page limits to the base class: 55 rows per list and three lists per page.
    ''' </summary>
    Sub New(prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_intRowMax = c_list.row_max
        pro_intListCnt = CInt(c_list.list_cnt)
    End Sub
#Region "列定数"
    Private Enum c_header_col
        date_YMD = 1
    End Enum
    ''' <summary> リスト項目 列定数 </summary>
    Private Enum c_list_col
        kon_nm = 1
        bun_start = 3
    End Enum
#End Region
#Region "行定数"
    ''' <summary> ページ項目の行 </summary>
    Private Enum c_list
        ''' <summary>
        ''' The header starts at row 1, detail rows at row 8 and the footer comment at row 63. Each
        ''' list block is 7 columns wide, so list n (counting from 0) starts at column 1 + 7n, which
        ''' gives columns 1, 8 and 15.
        ''' </summary>
        row_start_header = 1
        row_start_item = 8
        row_start_footer = 63
        row_max = 55
        list_span = 7
        list_cnt = 3
    End Enum
#End Region
#Region "変数"
    ''' <summary> ListのSheet上の位置 </summary>
    Private pri_intListIdx As Integer
#End Region
#Region "オーバーライドサブルーチン"
    ''' <summary> 初期設定　基底クラスの前処理としてオーバーライドする </summary>
    ''' <returns>True:成功,False:失敗</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Runs the base initialisation first and returns its False result unchanged, so the
            ' detail start row is set only after the base has succeeded.
            Dim blnRtn As Boolean = MyBase.fncOvrInitBefore
            If blnRtn = False Then
                Return blnRtn
            End If

            ' Detail rows start at row 8, and fncGetRowStart later returns this row for each list.
            subSetRowStart(c_list.row_start_item)
            Return True

        Catch ex As clsShard.ThrowException
            ' Adds this class and method to the exception's call path and rethrows it. Any other
            ' exception is wrapped in clsShard.ThrowException with the same details, as in every
            ' method here.
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer
            '見出し設定
            intRow = 1
            ' The title, the three condition names on row 4, the print date and the
            ' subHeadItemSetOuin item go in fixed cells. The free comment goes below the list area
            ' at row 63.
            subHeadItemSetTitle(6, intRow, "")
            '基本情報設定
            intRow = 4
            subHeadItemSetItem(1, intRow, pro_srtCdtn.srtEda.strNm, False)
            subHeadItemSetItem(6, intRow, pro_srtCdtn.srtGakunen.strNm, False)
            subHeadItemSetItem(19, intRow, pro_srtCdtn.srtSchool.strNm, False)
            subHeadItemSetPrintDate(20, intRow)
            subHeadItemSetOuin(16, 1, -1.0, 0.0)
            '枠外コメント
            subHeadItemSetItem(1, c_list.row_start_footer, pro_conAlrComment, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    Protected Overrides Sub subOvrSetListInit(prm_intIdx As Integer, Optional prm_strKonDate As String = "")
        Try
            ' Finds the column block of this list within its page. For index 4, 4 Mod 3 = 1, so
            ' the list goes in the second block.
            pri_intListIdx = prm_intIdx Mod c_list.list_cnt

            'ページの最初だったら、改ページ
            If pri_intListIdx = 0 Then
                ' Index 0 is already on the first sheet page, so only indexes 3, 6 and so on open
                ' a new page before it is formatted and dated.
                If prm_intIdx <> 0 Then subNewPage("Sheet1")
                subPageFormat(prm_intIdx)
                subHeadItemSet(prm_intIdx)
            End If

            ' Every list on the page begins at the same detail row, because the lists sit beside
            ' each other rather than one below another.
            pro_intRowCnt = fncGetRowStart()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Has an empty body, so this override does nothing when called.
    ''' </summary>
    Protected Overrides Sub subNewPageLineExec()

    End Sub

    Private Sub subHeadItemSet(prm_intIdx As Integer)
        Try
            Dim intRow, intCol As Integer
            Dim strValue As String
            Dim strKonDate As String
            Dim datWeekywork As DateTime
            Dim strWeekyName As String
            Dim intIdx As Integer
            Dim intListIdv As Integer

            '行設定
            intRow = 5

            'ListのSheet上の位置
            For intListIdv = 1 To c_list.list_cnt
                'ページインデックス
                intIdx = prm_intIdx + intListIdv - 1

                ' Stops after the last list. With five lists and page index 3, only indexes 3 and
                ' 4 get a date, and the third block stays empty.
                If pro_ListMeisaiCnt.Count < (intIdx + 1) Then
                    Exit For
                End If

                strKonDate = pro_ListKonDate(intIdx)
                ' The date must be in yyyyMMdd form; otherwise ParseExact throws and the error is
                ' wrapped below.
                datWeekywork = DateTime.ParseExact(strKonDate, "yyyyMMdd", Nothing)
                strWeekyName = pro_clsDate.fncGetYoubiName(datWeekywork, clsEnum.e_week_fmt.kakko)

                ' The date goes on row 5 in the first column of each block. For the third list
                ' that is column 1 + 2 * 7 = 15.
                intCol = c_list_col.kon_nm + (intListIdv - 1) * c_list.list_span
                strValue = pro_clsDate.fncGetYmdJp(strKonDate, False, True) & strWeekyName
                subDataItemSet(intCol, intRow, strValue, False)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary> Listの明細を設定し、設定件数を返す </summary>
    ''' <param name="prm_blnEnd"></param>
    ''' <returns>設定した件数</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncSetMeisaiData(Optional prm_blnEnd As Object = False) As Integer
        Try
            Dim intRtnCount As Integer = 0

            Dim intColKonNm As Integer
            Dim intColBun As Integer

            Dim intListCnt As Integer
            Dim intRow As Integer
            Dim intListSpan As Integer

            Dim intListEnd As Integer
            Dim strKonNm As String

            'Listの結果件数
            intListCnt = pro_ListPrintInfo.Count
            'ListのSheet上の位置
            intListSpan = pri_intListIdx * c_list.list_span

            ' An empty list writes nothing and reports 0 rows.
            If intListCnt = 0 Then
                Return intRtnCount
            End If

            intRow = pro_intRowCnt
            intListEnd = pro_intRowCnt + intListCnt - 1

            '行ループ
            intRow = pro_intRowCnt
            For Each srtRec As clsPrintAlrKonList.srtPrintInfo In pro_ListPrintInfo

                ' Gives the name column of this block. With pri_intListIdx 1 it is 1 + 7 = 8, and
                ' the amount, unit and subtotal follow at columns 10, 11 and 12.
                intColKonNm = c_list_col.kon_nm + intListSpan

                ' Rows of kind ryo are written as a bracketed name and carry no amounts.
                If srtRec.intKbn = clsPrintAlrKonList.c_data_kbn.ryo Then
                    strKonNm = "【" & srtRec.strKonNm & "】"
                    subDataItemSet(intColKonNm, intRow, strKonNm, True)

                Else
                    Dim strKonNmTemp As String
                    strKonNmTemp = "　"
                    ' A row gets clsShard.pub_strAryMark in front of its name if any entry of
                    ' intAlrKbnList differs from none. Otherwise a full-width space keeps the
                    ' names aligned.
                    For intAlrCnt As Integer = 0 To UBound(srtRec.intAlrKbnList)
                        If srtRec.intAlrKbnList(intAlrCnt) <> clsEnum.e_alr_kbn.none Then
                            strKonNmTemp = clsShard.pub_strAryMark
                            Exit For
                        End If
                    Next

                    '2段階目の商品か？
                    If srtRec.intKbn = clsPrintAlrKonList.c_data_kbn.shn Then
                        ' Kinds shn and shn_ksi are indented by one and two more full-width
                        ' spaces, so nested rows line up under their parent.
                        strKonNmTemp = "　" & strKonNmTemp
                    ElseIf srtRec.intKbn = clsPrintAlrKonList.c_data_kbn.shn_ksi Then
                        strKonNmTemp = "　　" & strKonNmTemp
                    End If
                    strKonNm = strKonNmTemp & srtRec.strKonNm
                    subDataItemSet(intColKonNm, intRow, strKonNm, False)
                End If

                If srtRec.intKbn <> clsPrintAlrKonList.c_data_kbn.ryo Then
                    ' The per-person amount and its unit are written only when a unit text exists.
                    ' The subtotal is written for every row that is not ryo.
                    If srtRec.strHitoriBunTani <> "" Then
                        '一人分数値
                        intColBun = 3 + intListSpan
                        subDataItemSet(intColBun, intRow, srtRec.dblHitoriBun)
                        '単位
                        intColBun = 4 + intListSpan
                        subDataItemSet(intColBun, intRow, srtRec.strHitoriBunTani.Trim, False)
                    End If
                    '小計
                    intColBun = 5 + intListSpan
                    subDataItemSet(intColBun, intRow, srtRec.dblHitoriBunG)
                End If
                intRow += 1
            Next

            ' Returns the number of records in the list, which equals the rows written, since each
            ' record takes one row.
            Return intListCnt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region
End Class
