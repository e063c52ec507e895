' Lays out a seven-day grid on a report sheet. Each block of rows is one 時間区分 and 献立枝番 pair, each
' group of columns is one day, and each cell lists the 料理名 values for that day, optionally with
' per-block and per-day Eiyo figures. subSetCondition stores the filters, and the overrides share
' that state: fncOvrInitBefore chooses the sheet, counts blocks and prepares the per-day total
' arrays; subOvrHeadItemSet builds the date-to-column table; subOvrPageFormat grows the template
' and removes the total rows when they are not wanted. subOvrDataSet depends on both tables and on
' pri_intRowEiyoTotal, which subAddRow moves.
Option Explicit On

Imports System.Data
Imports FarPoint.Win
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Public Class clsHPrintShuukanKon
    Inherits clsBasePrint

    'クラス参照宣言
    Protected pro_clsHPrintFunc As clsHPrintFunc

#Region "変数・定数"
    ''' <summary>
    ''' Print filters set by subSetCondition. srtDate always spans seven days, and intEda lists the
    ''' 献立枝番 values to keep; when it is empty, no branch filter is applied.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public srtShokushu As CdtnSub_No
        Public intTimeKbn() As Integer
        Public intEda() As Integer
        Public blnEiyoDisp As Boolean
    End Structure

    ''' <summary>
    ''' Wrapper so that each day of the week can own its own array of Eiyo totals, sized to
    ''' pro_intEiyoMax.
    ''' </summary>
    Private Structure strEiyoTotal
        Public dblEiyoTotal() As Double
    End Structure

    ''' <summary>
    ''' Header cell columns. shisetsu and date_YMD are both column 1 because subOvrHeadItemSet
    ''' writes them on different rows (2 and 3).
    ''' </summary>
    Private Enum c_header_col
        title = 13
        shisetsu = 1
        date_YMD = 1
        shokushu = 11
        print_date = 44
        ouin = 34
        ouin_offx = 3
    End Enum

    ''' <summary>
    ''' Sheet geometry. Day headers are on row 5, blocks start on row 6, and the template's total
    ''' row is 60. The template holds six blocks (row_max) across seven day columns (col_max).
    ''' </summary>
    Private Enum c_list

        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 6
        row_start_total = 60

        row_max = 6
        col_max = 7

        ''' <summary>
        ''' A block is six dish rows, plus three Eiyo rows when Eiyo is shown, giving kon_row_span =
        ''' 9.
        ''' </summary>
        ryo_row_span = 6
        eiyo_row_span = 3

        kon_row_span = ryo_row_span + eiyo_row_span

    End Enum

    ''' <summary>
    ''' Column 1 holds the 時間区分 label and column 2 the branch label. Day i (counting from 0) starts
    ''' at column 3 + i * 6, so the seven days begin at columns 3, 9, 15, 21, 27, 33 and 39.
    ''' </summary>
    Private Enum c_list_col
        timekbn = 1
        sel = 2
        ryo = 3
        day_span = 6
        eiyo_span = 3
    End Enum


    'シート名
    Private Const pri_conSheet1 = "栄養価表示あり"
    Private Const pri_conSheet2 = "栄養価表示なし"
    Protected Const pro_intColorBlack As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Black
    Protected Const pro_intColorWhite As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.RGB_WHITE

    '印刷条件
    Private pri_srtCdtn As srtCdtn

    '見るキー値を出力順に変換するためのリスト
    Private pri_lstColIdx As New Hashtable

    ''' <summary>
    ''' Number of distinct blocks found by fncGetOutputCount. It drives how many blocks subAddRow
    ''' adds and the height passed to subNewPageLine.
    ''' </summary>
    Private pri_intOutputCnt As Integer

    ''' <summary>
    ''' One entry per day, indexed 0 to 6 through pri_lstEiyoTotalidx. It is allocated only when the
    ''' totals are printed.
    ''' </summary>
    Private pri_strEiyoTotal() As strEiyoTotal
    ''' <summary>
    ''' Maps a yyyyMMdd key to a 0-based day index for the totals, whereas pri_lstColIdx holds
    ''' 1-based column positions for the same dates.
    ''' </summary>
    Private pri_lstEiyoTotalidx As New Hashtable

    ''' <summary>
    ''' Row of the per-day totals. It starts at the template value 60 and is pushed down by
    ''' subAddRow by one block per added block.
    ''' </summary>
    Private pri_intRowEiyoTotal As Integer = 60
    Private pri_blnFlgOutEiyototal As Boolean = False

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">INPUT:フォーム</param>
    ''' <remarks></remarks>
    ''' <hist>
    '''     2012/06/13
    ''' </hist>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, so the members it sets up are ready before the helper
        ' class is given this instance.
        MyBase.New(prm_form)

        '印刷クラス関数クラスの初期化
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        '栄養価略称リスト取得
        subGetEiyoInfoRyaku()

    End Sub


    ''' <summary>
    ''' 印刷条件設定
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">INPUT:施設№</param>
    ''' <param name="prm_strShisetsuNm">INPUT:施設名</param>
    ''' <param name="prm_strDate">INPUT:週間開始日</param>
    ''' <param name="prm_intShokushuNo">INPUT:食種№</param>
    ''' <param name="prm_strShokushuNm">INPUT:食種名</param>
    ''' <param name="prm_intTimeKbn">INPUT:食事区分№</param>
    ''' <param name="prm_intSelNo">INPUT:選択№(ある場合、強制基本の"0"は無い前提)</param>
    ''' <param name="prm_blnEiyoDisp">INPUT:栄養価表示</param>
    ''' <remarks></remarks>
    ''' <hist>
    ''' --- 2012/06/13
    '''     2015/07/17 項目追加 prm_blnEiyoDisp
    ''' </hist>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDate As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intTimeKbn() As Integer, ByVal prm_intSelNo() As Integer, ByVal prm_blnEiyoDisp As Boolean)

        Dim strEDt As String

        ' The end date is the start plus six days, so the inclusive range covers exactly the seven
        ' day columns that the header builds.
        strEDt = pro_clsDate.fncCnvDateTime(prm_strDate).AddDays(6).ToString("yyyyMMdd")

        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDate
        pri_srtCdtn.srtDate.strE = strEDt
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        ' The arrays are stored by reference. fncGetSqlWhere later joins intEda into an IN list,
        ' and fncOvrInitBefore inspects its first element.
        pri_srtCdtn.intTimeKbn = prm_intTimeKbn
        pri_srtCdtn.intEda = prm_intSelNo

        pri_srtCdtn.blnEiyoDisp = prm_blnEiyoDisp

    End Sub

#Region " virtual処理 "


    ''' <summary>
    ''' [Virtual]初期処理
    ''' </summary>
    ''' <returns>True:正常終了 False:異常終了(メッセージ表示済)</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <hist>
    ''' --- 2012/06/14
    ''' </hist>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Dim xx As Integer
            Dim nDt As Date
            Dim strDateYMD As String

            '印刷シート決定
            pro_strSheetNm = IIf(pri_srtCdtn.blnEiyoDisp, pri_conSheet1, pri_conSheet2)

            ' Data blocks start at row 6. fncGetRowStart returns this value and all block row
            ' arithmetic builds on it.
            Call subSetRowStart(c_list.row_start_item)

            '出力行数取得
            pri_intOutputCnt = fncGetOutputCount()

            ' fncGetOutputCount has already shown the no-data message, so returning False only
            ' stops the print.
            If pri_intOutputCnt = 0 Then 
                Return False
            End If

            '合計LIST
            If pri_srtCdtn.blnEiyoDisp Then

                ' Totals are kept only when the first selected branch is 0, or when the list
                ' is empty and all branches are printed.
                If pri_srtCdtn.intEda.Length > 0 AndAlso pri_srtCdtn.intEda(0) <> 0 Then
                    'また、強制基本以外のみ出力時、出力しない
                    pri_blnFlgOutEiyototal = False

                    Return True
                End If

                pri_blnFlgOutEiyototal = True

                ' Day index xx stands for the start date plus xx days, the same mapping
                ' subHeadItemSet_List uses for the columns.
                nDt = pro_clsDate.fncCnvDateTime(pri_srtCdtn.srtDate.strS)

                For xx = 0 To c_list.col_max - 1

                    ReDim Preserve pri_strEiyoTotal(xx)
                    ' Each day's array is sized to pro_intEiyoMax, so it lines up element by
                    ' element with the arrays returned by fncGetEiyo.
                    ReDim Preserve pri_strEiyoTotal(xx).dblEiyoTotal(pro_intEiyoMax - 1)

                    ' The key must match 献立日 as subOvrDataSet passes it. Hashtable.Add raises an
                    ' error if the date key is already present.
                    strDateYMD = nDt.AddDays(xx).ToString("yyyyMMdd")

                    'キーテーブル作成
                    pri_lstEiyoTotalidx.Add(strDateYMD, xx)

                Next

            Else

                'また、栄養価合計欄を出力しない
                pri_blnFlgOutEiyototal = False

            End If

            Return True

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>
    ''' 出力件数取得
    ''' </summary>
    ''' <returns>出力件数</returns>
    ''' <hist>
    ''' --- 2012/08/20
    '''     2015/09/30 並び順に時間区分を追加 
    ''' </hist>
    Protected Function fncGetOutputCount() As Integer
        Try

            Dim nowTimeKbn As Integer = -1
            Dim nowSel As Integer = -1
            Dim outputCnt As Integer = 0
            Dim strWhere As String
            Dim tblData As DataTable
            Dim strOrderBy As String
            Dim X As Integer

            'WHERE句,ORDER BY作成
            strWhere = fncGetSqlWhere("T_献立予定")
            ' The order string is passed to fncGetTblData as is; the counting below assumes that
            ' rows sharing a pair arrive next to each other.
            strOrderBy = "order:時間区分"

            'データ取得
            tblData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print101_yti, "", strWhere, "", strOrderBy)


            ' Using disposes the table once counting ends, because only the count is kept.
            Using tblData

                ' Counts changes of the (時間区分, 献立枝番) pair between adjacent rows. For example, rows
                ' (1,0), (1,0), (1,2), (2,0) give 3, and a pair that reappears after a different
                ' one is counted again.
                For X = 0 To tblData.Rows.Count - 1
                    Dim aimTimeKbn As Integer = Integer.Parse(tblData.Rows(X)("時間区分"))
                    Dim aimSel As Integer = Integer.Parse(tblData.Rows(X)("献立枝番"))

                    If aimTimeKbn = nowTimeKbn _
                    And aimSel = nowSel Then
                        '何もしない(現在処理してるデータ)
                    Else
                        outputCnt += 1
                    End If

                    'カウント処理
                    nowTimeKbn = aimTimeKbn
                    nowSel = aimSel

                Next

            End Using

            '抽出データが０件の場合
            If outputCnt = 0 Then
                ' The message is shown only when nothing matched. The caller then treats 0 as a
                ' stop.
                Call _
                    clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName, _
                                         , MessageBoxButtons.YesNo, MessageBoxIcon.Hand, _
                                         MessageBoxDefaultButton.Button1, "")

            End If

            Return outputCnt

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>
    ''' [Virtual]データテーブル取得
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <hist>
    '''     2014/04/15 メモリ不足対策
    '''     2015/07/17 栄養合計を算出する為の栄養取得
    '''     2015/09/30 並び順に時間区分を追加 
    ''' </hist>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try

          Dim strWhere As String
          Dim strOrder As String


            ' Uses the same filters as fncGetOutputCount, applied to the dish table, so the blocks
            ' found here match the counted blocks.
            strWhere = fncGetSqlWhere("T_献立予定料理")
            strOrder = "order:時間区分"


            ' Returns one row per dish, carrying 献立日, 時間区分, 献立枝番 and its names, and 料理名;
            ' subOvrDataSet groups these rows.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print102_yti, "", _
                                           strWhere, "", strOrder)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' SQL(Where句)をリストから取得
    ''' </summary>
    ''' <param name="prm_strTblNm">入力:テーブル名(デフォルト)</param>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    ''' <hist>
    '''   2009/05/15
    ''' </hist>
    Private Function fncGetSqlWhere(ByVal prm_strTblNm As String) As String

        Try

            Dim strSql As String = ""
            Dim strWork As String

            '施設
            strSql = pro_clsHPrintFunc.fncGetSqlWhere(prm_strTblNm, pri_srtCdtn.srtShisetsu.intNo, _
                                                      pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                                      pri_srtCdtn.srtShokushu.intNo, -2, _
                                                      pri_srtCdtn.intTimeKbn)

            ' For example, intEda {0, 3} with table T_献立予定 appends "AND T_献立予定.献立枝番 IN (0,3)",
            ' while an empty array adds no branch condition.
            strWork = String.Join(",", pri_srtCdtn.intEda)

            If strWork <> "" Then
                ' {1} qualifies the column with the table name passed in, so the same filter works
                ' for both tables queried here.
                Dim strFormat As String =
                        "AND {1}.献立枝番 IN ({0}) " & Environment.NewLine
                strSql &= String.Format(strFormat, strWork, prm_strTblNm)
            End If

            Return strSql

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>
    ''' [Virtual]見出し項目を出力
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <hist>
    ''' --- 2012/06/14
    ''' </hist>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer = 0

            intRow = 1
            ' Row 1 holds the title and the ouin item, offset by ouin_offx.
            subHeadItemSetTitle(c_header_col.title, intRow)
            subHeadItemSetOuin(c_header_col.ouin, intRow, _
                               c_header_col.ouin_offx, 0)

            intRow = 2
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pri_srtCdtn.srtShisetsu.strNm, False)

            intRow = 3
            ' Row 3 carries the print date at column 44, the seven-day range at column 1 and the
            ' 食種 name at column 11.
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)
            subHeadItemSetItem(c_header_col.date_YMD, intRow, _
                               pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strS) _
                                & " ～ " & pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strE), False)
            subHeadItemSetItem(c_header_col.shokushu, intRow, _
                               pri_srtCdtn.srtShokushu.strNm, False)


            ' This call must happen before subOvrDataSet, which looks up every 献立日 in the
            ' pri_lstColIdx table that this call fills.
            subHeadItemSet_List()

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    Private Sub subHeadItemSet_List()
        ' Same row as c_list.row_start_header_m, the day header row.
        Const conRow As Integer = 5

        Dim nDt As Date
        Dim nEndDt As Date
        Dim intCol As Integer
        Dim strDateMD As String
        Dim strDateYMD As String
        Dim i As Integer

        Dim strYoubiName As String

        Try

            nDt = pro_clsDate.fncCnvDateTime(pri_srtCdtn.srtDate.strS)
            nEndDt = nDt
            intCol = c_list_col.ryo

            ' Iteration i labels the start date plus i days and registers it in pri_lstColIdx with
            ' value i + 1, so the first day maps to 1.
            For i = 0 To c_list.col_max - 1

                If i > 0 Then
                    nEndDt = nDt.AddDays(i)
                End If

                strDateYMD = nEndDt.ToString("yyyyMMdd")

                'キーテーブル作成
                pri_lstColIdx.Add(strDateYMD, i + 1)

                ' The label is the date from fncGetYmdJp followed by the weekday name in
                ' parentheses.
                strDateMD = pro_clsDate.fncGetYmdJp(strDateYMD, False, False)
                strYoubiName = pro_clsDate.fncGetYoubiName(nEndDt, clsEnum.e_week_fmt.str3)

                strDateMD = strDateMD & "(" & strYoubiName & ")"

                subHeadItemSetItem(intCol, conRow, strDateMD, False)

                ' Moves on to the next day's first column (3, 9, 15 and so on), matching the
                ' formula in subOvrDataSet.
                intCol += (c_list_col.day_span)

            Next

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' [Virtual]改頁整形
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <hist>
    ''' --- 2012/06/14
    '''     2015/07/17 行削除対応
    ''' </hist>
    Protected Overrides Sub subOvrPageFormat()

        ' The template holds six blocks (col_max - 1). Blocks are added first because that moves
        ' pri_intRowEiyoTotal, and the total-row deletion below then uses the moved row.
        Try

            '一週間７行目以降(改頁行)
            If pri_intOutputCnt > c_list.col_max - 1 Then

                ' For example, 8 blocks to print means 2 extra blocks are added.
                Call subAddRow(pri_intOutputCnt - (c_list.col_max - 1))

            End If

            '栄養価表示あり且つ合計非表示の場合
            If pri_srtCdtn.blnEiyoDisp And _
               (pri_blnFlgOutEiyototal = False) Then

                '行削除(合計行)
                Call subRowDelete(pri_intRowEiyoTotal, pri_intRowEiyoTotal + 1)

            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

    ''' <summary>
    ''' 行を追加する
    ''' </summary>
    ''' <param name="prm_intAddRowCnt">追加する行数</param>
    ''' <remarks></remarks>
    ''' <hist></hist>
    Protected Sub subAddRow(ByVal prm_intAddRowCnt As Integer)

        Try

            Dim intKonRowSpan As Integer
            Dim i As Integer
            Dim j As Integer
            Dim intDestStartCopy As Integer
            Dim intDestStartPaste As Integer

            ' The span is 9 rows with Eiyo shown and 6 without, so everything inserted or copied
            ' follows the current layout.
            intKonRowSpan = fncGetKonRowSpan()


            '行追加
            For i = 1 To prm_intAddRowCnt

                '1献立分コピーする
                For j = 0 To intKonRowSpan - 1


                    ' With start 6 and span 9, rows 15 to 23 (the template's second block) are
                    ' inserted at rows 24 to 32 on each pass, once per extra block.
                    intDestStartCopy = intKonRowSpan + fncGetRowStart() + j
                    intDestStartPaste = intKonRowSpan * 2 + fncGetRowStart() + j
                    Call subRowInsertCopied(intDestStartCopy, intDestStartPaste)

                Next

            Next


            'データコピー
            Dim srcSX As Integer
            Dim srcSY As Integer
            Dim srcEX As Integer
            Dim srcEY As Integer
            Dim strY As Integer

            ' Copies the contents of columns 1 to 44 of the second block into each new block. For
            ' example, with span 9 the copies go to rows 24, 33, and so on.
            srcSX = 1
            srcSY = intKonRowSpan + fncGetRowStart()
            srcEX = 44
            srcEY = intKonRowSpan * 2 + fncGetRowStart() - 1

            For i = 1 To prm_intAddRowCnt
                strY = fncGetRowStart() + (intKonRowSpan * (1 + i))
                subDataCopyPaste(srcSX, srcSY, srcEX, srcEY, srcSX, strY, True)
            Next

            ' The total row started at 60 and moves down one span per added block; for example, 2
            ' blocks with span 9 give row 78.
            pri_intRowEiyoTotal = 60 + (intKonRowSpan * prm_intAddRowCnt)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

    ''' <summary>
    ''' [Virtual]データセット
    ''' </summary>
    ''' <param name="prm_dt">DataTable</param>
    ''' <remarks></remarks>
    ''' <hist>
    '''     2015/07/17 栄養項目追加
    '''     2015/07/17 栄養合計を算出する為の栄養取得
    ''' </hist>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim strNewDate As String
            Dim intTimeKbn As Integer = -1
            Dim intSel As Integer = -1
            Dim strOldDate As String = ""
            Dim intCol As Integer = 0
            Dim intRowCnt As Integer = 0
            Dim intKonCnt As Integer = 0
            Dim strRyoNm() As String = {}
            Dim strWork As String

            'データセット
            Dim dr As DataRow

            Dim intTimeKbn_Buff As Integer
            Dim intSel_Buff As Integer


            ' Groups consecutive rows by 献立日, 時間区分 and 献立枝番. A change of pair opens a new block
            ' row, while a date change within the same pair only moves to another day column.
            For xx As Integer = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(xx)

                ' The ToString value must be yyyyMMdd to match the keys in pri_lstColIdx and
                ' pri_lstEiyoTotalidx.
                strNewDate = dr("献立日").ToString

                ' When any key part changes after the first row, the collected 料理名 list of the
                ' previous group is written at its column and row, followed by its Eiyo values.
                ' Those values use the previous key, which is why the saved key is updated only at
                ' the end of the loop.
                intTimeKbn_Buff = Integer.Parse(dr("時間区分"))
                intSel_Buff = Integer.Parse(dr("献立枝番"))


                '未処理？(キー変更)
                If (intTimeKbn_Buff <> intTimeKbn Or intSel_Buff <> intSel Or _
                    strNewDate <> strOldDate) Then
                    'かつ、初回以降

                    If strOldDate <> "" Then

                        'データセット済み料理品を出力
                        If strOldDate <> "" Then


                            'データセット(料理品)
                            Call subDataItemSetRyoNm(intCol, pro_intRowCnt, strRyoNm, c_list.ryo_row_span)

                            '栄養価データセット
                            Call subSetEiyoData(strOldDate, intTimeKbn, intSel, pro_intRowCnt, intCol)

                        End If

                    End If


                    '変数クリア(料理品名)
                    intKonCnt = 0
                    ' Restarts the dish list for the new group. The ReDim Preserve below then
                    ' grows it one element per row.
                    ReDim strRyoNm(intKonCnt)



                    ' Only a new (時間区分, 献立枝番) pair takes a new block. The block's first row is
                    ' computed from the running block count; for example, the third block with
                    ' span 9 starts at 6 + 2 * 9 = 24.
                    If intTimeKbn_Buff <> intTimeKbn Or intSel_Buff <> intSel Then

                        pro_intRowCnt = fncGetRowStart() + intRowCnt * fncGetKonRowSpan()

                        If intTimeKbn_Buff <> intTimeKbn Then
                            'ライン
                            If intTimeKbn <> -1 Then
                                ' A thin top border separates 時間区分 groups. It is skipped for the
                                ' first block because -1 marks that nothing was printed yet.
                                Call subSetLineTop(1, 1, pro_intRowCnt, _
                                                   AdvanceSoftware.VBReport7.BorderStyle.Thin, pro_intColorBlack)
                            End If

                            '食事区分

                            strWork = dr("時間区分略称").ToString

                            Call subDataItemSet(c_list_col.timekbn, pro_intRowCnt, strWork, , pro_intColorWhite, _
                                                pro_intColorWhite)
                        End If


                        '献立枝番
                        strWork = IIf(intSel_Buff = 0, _
                                      "基本", dr("献立枝番名").ToString)
                        ' Branch 0 is labelled "基本", and any other value uses 献立枝番名.
                        Call subDataItemSet(c_list_col.sel, pro_intRowCnt, strWork, , pro_intColorWhite, _
                                            pro_intColorWhite)
                        ' Counts blocks written so far, so the next pair lands one span lower.
                        intRowCnt += 1

                    End If

                    '栄養計データセット位置決め
                    intCol = c_list_col.ryo + _
                                ((Integer.Parse(pri_lstColIdx.Item(strNewDate)) - 1) * c_list_col.day_span)

                End If

                '料理品名
                'データ領域のデータ一時セット
                ReDim Preserve strRyoNm(intKonCnt)
                ' Every row adds its 料理名 to the current group, including the row that opened the
                ' group.
                strRyoNm(intKonCnt) = dr("料理名").ToString
                intKonCnt += 1


                '退避
                intTimeKbn = intTimeKbn_Buff
                intSel = intSel_Buff
                strOldDate = strNewDate

                ' If the progress call returns False, the method leaves at once, without flushing
                ' the last group or writing the totals and lines.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next


            '最後の１件
            If strOldDate <> "" Then

                'データセット
                Call subDataItemSetRyoNm(intCol, pro_intRowCnt, strRyoNm, c_list.ryo_row_span)

                ' The loop flushes a group only when the next key differs, so the final group is
                ' written here.
                Call subSetEiyoData(strOldDate, intTimeKbn, intSel, pro_intRowCnt, intCol)


            End If


            ' When fewer than six blocks were filled, a border is drawn above the first unused
            ' block to close the table.
            If intRowCnt < c_list.row_max Then
                pro_intRowCnt = fncGetRowStart() + intRowCnt * fncGetKonRowSpan()

                Call subSetLineTop(1, 1, pro_intRowCnt, _
                                   AdvanceSoftware.VBReport7.BorderStyle.Thin, pro_intColorBlack)

            End If

            'ページ計
            If pri_blnFlgOutEiyototal = True Then

                ' Writes each day's accumulated totals on pri_intRowEiyoTotal, at that day's first
                ' column, 3 + xx * 6.
                For xx As Integer = 0 To c_list.col_max - 1

                    'データセット
                    intCol = c_list_col.ryo + xx * c_list_col.day_span

                    Call subDataItemSetEiyo(intCol, pri_intRowEiyoTotal, _
                                            pri_strEiyoTotal(xx).dblEiyoTotal, c_list_col.eiyo_span - 1)

                Next

            End If


            Dim intX As Integer
            Dim intWidth As Integer
            Dim intHeight As Integer

            ' Passes the header row, column 44, the rows of six blocks and the rows of all printed
            ' blocks; for example, 8 blocks with span 9 give 54 and 72.
            intWidth = c_list.row_max * fncGetKonRowSpan()
            intX = 44
            intHeight = pri_intOutputCnt * fncGetKonRowSpan()

            Call subNewPageLine(c_list.row_start_header_m, intX, intWidth, intHeight)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' 栄養価取得＆データセット
    ''' </summary>
    ''' <param name="prm_strDate">YYYYMMDD</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <param name="prm_intRowStart">開始行</param>
    ''' <param name="prm_intColStart">開始列</param>
    ''' <remarks></remarks>
    ''' <hist>
    ''' --- 2015/07/17
    ''' </hist>
    Private Sub subSetEiyoData(ByVal prm_strDate As String, _
                               ByVal prm_intTimeKbn As Integer, _
                               ByVal prm_intEda As Integer, _
                               ByVal prm_intRowStart As Integer, _
                               ByVal prm_intColStart As Integer)

        Try

            Dim dblEiyoSingle_Base() As Double
            Dim xx As Integer

            'あり？
            If pri_srtCdtn.blnEiyoDisp = False Then
                ' Without Eiyo display there are no Eiyo rows in the block, so nothing is fetched
                ' or summed.
                Exit Sub
            End If

            ' Values come back already passed through fncEiyoDecKetaFormat, so the totals add up
            ' formatted figures.
            dblEiyoSingle_Base = fncGetEiyo(prm_strDate, prm_intTimeKbn, prm_intEda)

            '合計欄を出力する？
            If pri_blnFlgOutEiyototal = True Then

                For xx = 0 To pro_intEiyoMax - 1

                    ' The date picks the 0-based day slot. Element xx of the block's array is
                    ' added to element xx of that day's total.
                    pri_strEiyoTotal(CInt(pri_lstEiyoTotalidx.Item(prm_strDate))).dblEiyoTotal(xx) += dblEiyoSingle_Base(xx)

                Next

            End If

            'データセット
            Call subDataItemSetEiyo(prm_intColStart, prm_intRowStart + c_list.row_start_item, _
                                    dblEiyoSingle_Base, c_list_col.eiyo_span - 1)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' 栄養価情報を取得する
    ''' </summary>
    ''' <param name="prm_strDate">YYYYMMDD</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <returns>栄養計データ</returns>
    ''' <remarks></remarks>
    ''' <hist>
    ''' --- 2015/07/17
    ''' </hist>
    Private Function fncGetEiyo(ByVal prm_strDate As String, _
                                ByVal prm_intTimeKbn As Integer, _
                                ByVal prm_intEda As Integer) As Double()
        Try

            'データ取得
            Dim dblEiyoSingle_Base As Double()
            Dim dblRefMarginRate As Double = 0
            Dim eKonKindResult As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei
            Dim dblEiyoUnitSingle() As Double = Nothing    '参照先        

            ' Fetches the Eiyo array for this facility, 時間区分, 食種, branch and date, with kind yotei
            ' and no zanshoku. The result is then reformatted by fncEiyoDecKetaFormat using
            ' pro_srtEiyoInfo.
            dblEiyoSingle_Base = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, _
                                                     pri_srtCdtn.srtShisetsu.intNo, _
                                                     prm_intTimeKbn, _
                                                     pri_srtCdtn.srtShokushu.intNo, _
                                                     prm_intEda, _
                                                     prm_strDate, _
                                                     , _
                                                     pro_sys_inf.netu, _
                                                     dblRefMarginRate, _
                                                     eKonKindResult, _
                                                     clsEnum.e_zanshoku.eZanSyoku_Nothing, _
                                                     , , , dblEiyoUnitSingle)

            'フォーマット調整
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyoSingle_Base, pro_srtEiyoInfo)


        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>
    ''' 献立用行数
    ''' </summary>
    ''' <returns>献立１件分の行数</returns>
    ''' <remarks></remarks>
    ''' <hist>
    ''' --- 2015/07/17
    ''' </hist>
    Protected Overridable Function fncGetKonRowSpan() As Integer

        Try
            ' Returns kon_row_span (9) with Eiyo shown, otherwise 6, taken from
            ' c_list.row_start_item, which has the same value as ryo_row_span. Every block
            ' position in this class depends on this value.
            Return IIf(pri_srtCdtn.blnEiyoDisp, _
                        c_list.kon_row_span, _
                        c_list.row_start_item)
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Function


#End Region


End Class
