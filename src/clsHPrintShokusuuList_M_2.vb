' Prints a meal-count list for each resident category onto a spreadsheet report, starting a new
' page for each meal type and adding separate subtotal rows for non-staff and staff. The
' constructor overrides the base layout positions. fncOvrInitBefore sizes the subtotal arrays and
' counts categories. subOvrPageFormat then uses those counts to place the subtotal template rows,
' so it depends on fncOvrInitBefore having run first. subOvrDataSet walks the rows, which arrive
' sorted by fncGetSqlOrderBy, and runs control breaks. Each group is flushed through the base
' output routines, and subAddSubTotShs and subOutputSubTotal accumulate and print the subtotals.
Imports FarPoint.Win.Spread

Public Class clsHPrintShokusuuList_M_2
    Inherits clsHPrintShokusuuList_M

    ''' <summary>
    ''' Assigned to pro_strSheetNm, which subNewPage receives when each new meal-type page is
    ''' started.
    ''' </summary>
    Private Const pri_conSheet As String = "入所者区分毎"


    ''' <summary>
    ''' Footer and subtotal status rows share row 49, and subOvrPageFormat takes its template rows
    ''' from there.
    ''' </summary>
    Private Enum c_list_1 As Integer
        ''' <summary>１ページに印字するデータのステータス行の初期値</summary>
        row_start_footer = 49

        ''' <summary>小計を印字するステータス行</summary>
        row_subtotal = 49

        ''' <summary>１ページ分のデータが存在する最大の入所者区分数</summary>
        max_nyushosha_cnt = 5
    End Enum

    ''' <summary>
    ''' Names and subtotal labels share column 1. Day columns run from 3, so a 31-day month fills
    ''' columns 3 to 33 and the total lands in column 34.
    ''' </summary>
    Private Enum c_list_col_1 As Integer
        '2012/01/26 帳票レイアウト修正
        ''' <summary>利用者名列</summary>
        nyushosha = 1
        ''' <summary>小計列</summary>
        subtotal = 1
        ''' <summary>時間区分列</summary>
        time_kbn = 2
        ''' <summary>１日列</summary>
        day_start = 3
        ''' <summary>合計列</summary>
        sum = 34
    End Enum

    ''' <summary>
    ''' Column of the meal-type name that subOutputShokushuNm writes on header row 3.
    ''' </summary>
    Private Enum c_header_col_1 As Integer
        shokushu = 5
    End Enum

    '/*******************************************************************************
    '*　機能      : 初期処理を行う関数
    '*
    '*　@パラメータ説明
    '*    prm_form  : 呼び出し元フォーム
    '*　返り値      : 
    '*
    '*　機能説明    : 初期処理を行うため変数初期化を行う
    '*
    '*　備考        : 
    '********************************************************************************/
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        ' These overrides must follow MyBase.New, because the base constructor sets its own
        ' defaults that they replace.
        pro_strSheetNm = pri_conSheet '帳票シート名

        'クラス初期化処理で設定される値を上書き、またはクラス変数に新たに値を設定する
        pro_intRowStartFooter = c_list_1.row_start_footer           'フッター行
        pro_intCol_time_kbn = c_list_col_1.time_kbn                 '時間区分の列番号
        pro_intCol_day_start = c_list_col_1.day_start               '開始日の列番号
        pro_intCol_sum = c_list_col_1.sum                           '合計欄の列番号

    End Sub

    ''' <summary>
    ''' Only forwards to the base class, which stores the print conditions.
    ''' </summary>
    Public Overrides Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDate As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)

        MyBase.subSetCondition(prm_intShisetsuNo, prm_strShisetsuNm, prm_strDate, prm_intShokushuNo, prm_strShokushuNm, prm_intKonKind, prm_strKonKindNm)

    End Sub


    ''' <summary>
    ''' 日別一覧取得時にとってくるデータをソートする順序を追加する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetSqlOrderBy() As String

        ' The break logic in subOvrDataSet depends on this order. Display order comes first and
        ' staff flag second, so a change of staff flag within a meal type marks the point where a
        ' subtotal is due.
        Return "ORDER BY 表示順, 職員フラグ, 入所者区分, 献立日, 時間区分"

    End Function

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            If MyBase.fncOvrInitBefore() = False Then
                Return False
            End If

            ' The arrays run from 0 to pro_intEndDay, but only indices 1 to pro_intEndDay are
            ' used, one per day of the month.
            ReDim pro_lngShsSubTot_D(pro_intEndDay)
            pro_lngShsSubTot = 0

            '印字可能件数を求める(ヘッダ部出力のため、ここで先の計算をしておく。)
            pri_intOutputNotShokuinCnt = pro_clsHPrintFunc.fncGetNyushoshaCnt(pro_srtCdtn.srtShisetsu.intNo, 0)
            ' Flag 0 counts non-staff categories and flag 1 counts staff ones. subOvrPageFormat
            ' reads both counts to position the subtotal rows.
            pri_intOutputShokuinCnt = pro_clsHPrintFunc.fncGetNyushoshaCnt(pro_srtCdtn.srtShisetsu.intNo, 1)

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' The counts are set in fncOvrInitBefore and read in subOvrPageFormat.
    ''' </summary>
    Private pri_intOutputNotShokuinCnt As Integer
    Private pri_intOutputShokuinCnt As Integer

    ''' <summary>
    ''' Inserts one subtotal row after each block of categories. Each category takes 8 rows, 7 for
    ''' the menu grid and 1 more. The template rows are taken from row 49 onward.
    ''' </summary>
    Protected Overrides Sub subOvrPageFormat()

        Try

            '開始行
            Dim intRow As Integer = c_list_1.row_start_footer


            Dim intPage1Row As Integer = 0 '入所者小計行
            Dim intPage2Row As Integer = 0 '職員小計行

            If pri_intOutputNotShokuinCnt > 0 Then
                ' For example, with 3 non-staff categories the subtotal goes at fncGetRowStart() +
                ' 24.
                intPage1Row = fncGetRowStart() + pri_intOutputNotShokuinCnt * 8 '8行 = 献立表 7 行 + 小計1行
                subRowInsertCopied(intRow, intPage1Row)
                subDataItemSet(c_list_col_1.subtotal, intPage1Row, "入所者小計", False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                ' Moves to the next template row, so the staff subtotal is copied from row 50
                ' rather than 49.
                intRow += 1
            End If

            If pri_intOutputShokuinCnt > 0 Then
                ' The staff block begins after the non-staff subtotal row when one exists, hence
                ' the +1. For example, 3 non-staff and 2 staff categories give fncGetRowStart() +
                ' 24 + 16 + 1.
                intPage2Row = If(intPage1Row > 0, intPage1Row, fncGetRowStart()) + pri_intOutputShokuinCnt * 8 '8行 = 献立表 7 行 + 小計1行
                If intPage1Row > 0 Then
                    intPage2Row += 1
                End If
                subRowInsertCopied(intRow, intPage2Row)
                subDataItemSet(c_list_col_1.subtotal, intPage2Row, "職員小計", False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                intRow += 1
            End If

            ' When only one of the two groups has categories, row 48 is also copied in at intRow.
            If pri_intOutputNotShokuinCnt = 0 Or pri_intOutputShokuinCnt = 0 Then
                subRowInsertCopied(intRow, 48)
            End If

            '不要行削除
            subRowDelete(51, -1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try

    End Sub

    '小計を計算するフィールド
    Protected pro_lngShsSubTot_D() As Long
    ''' <summary>
    ''' Running subtotal for the current staff or non-staff group. subOvrDataSet clears it after
    ''' each subtotal is printed.
    ''' </summary>
    Protected pro_lngShsSubTot As Long

    ''' <summary>
    ''' Adds the finished category's per-day and overall counts from pro_ListPrintInfo into the
    ''' group subtotal. The arrays must already have been sized by fncOvrInitBefore.
    ''' </summary>
    Protected Sub subAddSubTotShs()
        Try
            '全ての日のその食種区分の小計を加算
            For i As Integer = 1 To pro_intEndDay
                pro_lngShsSubTot_D(i) += pro_ListPrintInfo.lngShsSum_D(i)
            Next

            '合計を加算
            pro_lngShsSubTot += pro_ListPrintInfo.lngShsSum

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prints the subtotal on the current output row, with one column per day starting at the
    ''' day-start column, and advances pro_intRowCnt so that the next category prints below it.
    ''' </summary>
    Protected Sub subOutputSubTotal()
        Try
            '行番号用変数の設定
            Dim intRowNo As Integer = pro_intRowCnt '行数
            '列番号用変数の設定
            Dim intColNo As Integer = pro_intCol_day_start '列数
            '帳票出力
            For i As Integer = 1 To pro_intEndDay
                subDataItemSet(intColNo, intRowNo, pro_lngShsSubTot_D(i), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                intColNo += 1
            Next
            '列数を合計列の行数に調整
            intColNo = pro_intCol_sum
            ' The total skips straight to the sum column, so the day columns stay fixed even in
            ' months shorter than 31 days.
            subDataItemSet(intColNo, intRowNo, pro_lngShsSubTot, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            pro_intRowCnt += 1
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Sub subOutputShokushuNm(ByVal prm_strShokushuNm As String)

        Try
            ' Header row 3 holds the meal-type name, and the name is written when each page is
            ' closed.
            Dim intRowNo As Integer = 3
            subDataItemSet(c_header_col_1.shokushu, intRowNo, prm_strShokushuNm, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Control-break loop over rows sorted by fncGetSqlOrderBy. A change in category, menu date,
    ''' time slot or meal type flushes the running count. A change in category or meal type also
    ''' closes the current category block. A change in staff flag or meal type prints the subtotal.
    ''' A change in meal type finishes the page and starts a new one.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            '小計、合計用変数の設定
            Dim intSibouOld As Integer = -1 '食種区分
            Dim strShokushuNmOld As String = "" '食種名
            ' Each of these "previous" trackers starts at -1 or an empty string, so the first row
            ' always triggers a break, while the inner checks skip the flushing because nothing
            ' has been accumulated yet.
            Dim intNyushashaOld As Integer = -1
            Dim strKontateNow As String = ""
            Dim intTimekbn As Integer = -1 '時間区分
            ' Despite its name, this holds the previous row's staff flag, either 0 or 1, as set at
            ' the end of each pass through the loop.
            Dim intTime_kbnOld As Integer = -1 '時間区分
            Dim lngNow_nm As Long = 0
            Dim intNyushoshaRow As Integer = 0
            Dim intFooterRow As Integer = 0
            '行数設定用変数の設定
            Dim intNowRow As Integer '帳票出力開始行

            For i As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As System.Data.DataRow = prm_dt.Rows(i)

                Dim intNyushasha As Integer = Integer.Parse(dr("入所者区分"))
                Dim intShokushu As Integer = Integer.Parse(dr("食種区分")) '食種区分
                Dim strShokushu_nm As String = dr("食種名").ToString 'ステータス見出し名
                Dim strKontate As String = dr("献立日").ToString '献立表見出し名
                Dim intTimekbn_Now As Integer = Integer.Parse(dr("時間区分")) '時間区分
                Dim blnShokuin As Boolean = CBool(dr("職員フラグ")) '職員フラグ
                Dim intShokuin As Integer = 0 '職員フラグ
                If blnShokuin = True Then
                    intShokuin = 1
                Else
                    intShokuin = 0
                End If

                '食種の出力処理を行う４つのケース
                'case 1 入所者区分が異なる。
                'case 2 献立日が異なる。
                'case 3 時間区分が異なる。
                'case 4 ヘッダーで括った食種と、データとしてとってきた食種が異なる。
                If intNyushasha <> intNyushashaOld OrElse strKontate <> strKontateNow OrElse _
                    intTimekbn_Now <> intTimekbn OrElse intShokushu <> intSibouOld Then

                    '１つ前の時間区分についての集計
                    If intTimekbn <> -1 Then
                        ' Stores the running count under the date and time slot of the group that
                        ' just ended.
                        subSaveShs(lngNow_nm, strKontateNow, intTimekbn)
                    End If

                    If intNyushasha <> intNyushashaOld OrElse intShokushu <> intSibouOld Then

                        ' Flushes the finished category: its data is printed, then added to the
                        ' page totals and to the group subtotal.
                        If intNyushashaOld <> -1 Then
                            '１つ前の食種についての集計
                            subOutputData()
                            subAddAllShs()
                            subAddSubTotShs()
                        End If

                        If intTime_kbnOld <> -1 Then
                            ' A subtotal is printed when the group switches between non-staff and
                            ' staff, or when the meal type changes, and the totals are then reset
                            ' for the next group.
                            If intShokuin <> intTime_kbnOld OrElse intShokushu <> intSibouOld Then
                                subOutputSubTotal()

                                ReDim pro_lngShsSubTot_D(pro_intEndDay)
                                pro_lngShsSubTot = 0

                            End If
                        End If

                        If intShokushu <> intSibouOld Then
                            'フッター部出力
                            If intSibouOld <> -1 Then
                                ' The footer and meal-type name are written for the page that is
                                ' closing, using the previous meal type's name, before subNewPage
                                ' starts the next page.
                                intNowRow = pro_intRowStartFooter
                                subOutputFooter(intNowRow)
                                subOutputShokushuNm(strShokushuNmOld)

                                subNewPage(pro_strSheetNm)
                                '2009/09/08 障害対応No.105対策のため以下を追加
                                '食種をまたいで合計を足し上げないようそれぞれクリア
                                ReDim pro_lngShsAllSum_D(pro_intEndDay)
                                ' Page totals are cleared here so that totals for one meal type do
                                ' not carry over into the next.
                                pro_lngShsAllSum = 0

                            End If
                        End If
                        'ＣＳＶより取得した構造体にデータをフィードする。（ヘッダー部）
                        pro_ListPrintInfo = Nothing
                        ' Starts a fresh per-category accumulator sized to the month, then writes
                        ' the category name and time-slot labels on the row where that category
                        ' begins.
                        pro_ListPrintInfo.init(pro_intEndDay)
                        'ヘッダー行の設定と見出し出力
                        intNowRow = pro_intRowCnt
                        Dim strNyushoshaNm As String = dr("入所者区分名").ToString '入所者名

                        Me.subDataItemSet(c_list_col_1.nyushosha, intNowRow, strNyushoshaNm, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        Me.subDataTimeKbnNm(c_list_col_1.time_kbn, intNowRow)

                    End If
                End If

                '人数（食数）
                Dim strKonKindFieldNm As String = pro_strKonKind(pro_srtCdtn.intKonKind)

                '各メンバー変数の設定
                lngNow_nm += Long.Parse(dr(strKonKindFieldNm & "実人数"))

                '食種区分の書き換え（ブレイク処理チェック用）
                intSibouOld = intShokushu
                '食種の書き換え（ブレイク処理チェック用）
                strShokushuNmOld = strShokushu_nm

                '入所者区分の書き換え（ブレイク処理チェック用）
                intNyushashaOld = intNyushasha
                '献立表日付の書き換え（ブレイク処理チェック用）
                strKontateNow = strKontate
                '時間区分の書き換え
                intTimekbn = intTimekbn_Now
                '職員フラグの書き換え
                intTime_kbnOld = intShokuin

                ' If the progress counter returns False, the method exits at once, and no closing
                ' footer or subtotal is written.
                If Me.fncPrgrsBarCountUp = False Then
                    Exit Sub
                End If

            Next

            '最終ページ出力処理 
            If intTimekbn <> -1 Then
                ' After the loop the last group is flushed in the same order as inside the loop:
                ' the count is saved, then the category is output, then the subtotal.
                subSaveShs(lngNow_nm, strKontateNow, intTimekbn)
            End If
            '最後の食種の設定分とフッターを出力
            If intNyushashaOld <> -1 Then
                subOutputData()
                subAddAllShs()
                subAddSubTotShs()
            End If

            If intTime_kbnOld <> -1 Then
                subOutputSubTotal()
            End If
            ' This runs even when the table is empty, in which case the footer is written with an
            ' empty meal-type name.
            intNowRow = pro_intRowStartFooter
            subOutputFooter(intNowRow)
            subOutputShokushuNm(strShokushuNmOld)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

End Class
