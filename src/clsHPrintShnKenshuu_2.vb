' Lays out the food inspection sheet, grouping rows by ordering supplier and placing each
' supplier's list on its own sheet, and reuses the base class's printing routines.
' fncOvrInitBefore first copies this layout's rows and columns into base-class properties that the
' other routines read. subOvrDataSet then walks the query rows and gathers one supplier's lines in
' pri_ListPrintInfo. When the supplier code changes, and once more after the last row, it formats
' the page, writes the header and list through subOutputData and subOutputListData, and starts a
' new page. The list is cleared after each supplier, so it only ever holds one supplier's lines.
Imports System.Data.SqlClient
Imports AdvanceSoftware.VBReport7


''' <summary>
''' 帳票_食材検収表
''' </summary>
Public Class clsHPrintShnKenshuu_2
    Inherits clsHPrintShnKenshuu

#Region " ローカルEnum "
    ''' <summary>
    ''' ヘッダ座標
    ''' </summary>
    Protected Enum c_header_col As Integer
        ''' <summary>
        ''' Header columns. title and kikan share column 6, and gyousha and hacchuu_gnm share column
        ''' 1, so each pair is told apart only by the row it is written to.
        ''' </summary>
        title = 6
        kikan = 6
        gyousha = 1
        hacchuu_gnm = 1
        print_date = 23
        ouin = 19
        ouin_offx = 7
    End Enum

    ''' <summary>
    ''' 帳票情報
    ''' </summary>
    Private Enum c_list As Integer
        ''' <summary>
        ''' Sheet geometry. The header starts on row 1 and list lines start on row 6.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 36
        col_max = 22
        ''' <summary>
        ''' 30 list lines per page, the same count that subOutputListData uses when it repeats dates
        ''' every 30 rows.
        ''' </summary>
        row_item_max = 30
    End Enum

    ''' <summary>
    ''' 一覧座標
    ''' </summary>
    Protected Enum c_list_col As Integer
        ''' <summary>
        ''' Columns of the list lines. No item uses column 6, which falls between shokuhin_nm and
        ''' mae_thori.
        ''' </summary>
        nouhin_date = 1
        nouhin_time = 2
        shiyou_date = 3
        shiyou_time = 4
        shokuhin_nm = 5

        mae_thori = 7
        kikaku = 8
        sanchi = 9

        naiyou = 10
        suuryou = 11
        suuryou_tani = 12
    End Enum


#End Region

#Region " デリゲート（ 初期処理 ） "
    ''' <summary>
    ''' Loads this layout's rows and columns into the base-class properties, then runs the base
    ''' initialisation and returns True.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean


        Try
            'ヘッダー座標
            Me.pro_row_start_header = c_list.row_start_header

            '一覧座標
            Me.pro_row_start_item = c_list.row_start_item
            Me.pro_row_max = c_list.row_max
            Me.pro_col_max = c_list.col_max
            Me.pro_row_item_max = c_list.row_item_max

            'ヘッダーの列
            Me.pro_h_col_title = c_header_col.title
            Me.pro_h_col_kikan = c_header_col.kikan

            Me.pro_h_col_hacchuu_gnm = c_header_col.hacchuu_gnm
            Me.pro_h_col_gyousha = c_header_col.gyousha

            Me.pro_h_col_print_date = c_header_col.print_date
            Me.pro_h_col_ouin = c_header_col.ouin
            Me.pro_intCol_ouin_offx = c_header_col.ouin_offx

            '一覧の列
            Me.pro_d_col_nouhin_date = c_list_col.nouhin_date
            Me.pro_d_col_nouhin_time = c_list_col.nouhin_time
            Me.pro_d_col_shiyou_date = c_list_col.shiyou_date
            Me.pro_d_col_shiyou_time = c_list_col.shiyou_time
            Me.pro_d_col_shokuhin_nm = c_list_col.shokuhin_nm

            Me.pro_d_col_mae_thori = c_list_col.mae_thori
            Me.pro_d_col_kikaku = c_list_col.kikaku
            Me.pro_d_col_sanchi = c_list_col.sanchi

            Me.pro_d_col_naiyou = c_list_col.naiyou
            Me.pro_d_col_suuryou = c_list_col.suuryou
            Me.pro_d_col_suuryou_tani = c_list_col.suuryou_tani

            ' Called after every property is set, so anything the base initialisation reads from
            ' them sees this layout.
            MyBase.fncOvrInitBefore()

            Return True

        Catch ex As clsShard.ThrowException
            ' Adds this type and method to the exception's path and rethrows it. Any other
            ' exception is wrapped in a ThrowException with the same path, so callers only ever
            ' receive that type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try


    End Function
#End Region

#Region " デリゲート（ データセット ）"
    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_dt"></param>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Break values from the last printed row. -1 and "" mean "none yet", so the first row, and
        ' the first row after a page break, counts as changed on every key.
        Dim intBeforeHacchuuGyoushaCd As Integer = -1 '発注業者コードの前レコードの値
        Dim strBeforeHacchuuGyoushaNm As String = ""  '発注業者名
        Dim strBeforeNouhinDate As String = "" 'クエリの値
        Dim intBeforeJikoku As Integer = -1
        Dim strBeforeKondateDate As String = ""
        Dim intBeforeTimeKubun As Integer = -1

        ' Reassigned for every printed row through fncCreatePrintInfo before its fields are filled
        ' in.
        Dim srtInfo As New clsHPrintShnKenshuu.srtPrintInfo

        ' Number of list lines gathered for the current supplier. It is passed to the page and
        ' output routines and reset to 0 at each supplier break.
        Dim lngMeisaiCnt As Long = 0

        Try

            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(i)
                Dim strGyoushaNm As String = dr.Item("業者名").ToString
                Dim NouhinDate As String = dr.Item("納品日").ToString
                ' The numeric columns are converted with Integer.Parse. A value that does not
                ' convert throws, and the Catch below wraps it.
                Dim Jikoku As Integer = Integer.Parse(dr.Item("納品時刻"))
                Dim KondateDate As String = dr.Item("献立日").ToString
                Dim TimeKubun As Integer = Integer.Parse(dr.Item("時間区分"))
                Dim HacchuuKubun As Integer = Integer.Parse(dr.Item("発注区分"))
                Dim HacchuuGyoushaCd As Integer = Integer.Parse(dr.Item("発注業者コード"))

                ' Rows with 発注区分 = 2 are neither printed nor used as break values, but they still
                ' advance the progress bar below.
                If HacchuuKubun <> 2 Then  '発注区分

                    ' A change of supplier code starts a new page. The inner test skips the very
                    ' first row, when there is nothing yet to print.
                    If intBeforeHacchuuGyoushaCd <> HacchuuGyoushaCd Then  '発注業者コードが違う場合、改頁
                        If intBeforeHacchuuGyoushaCd <> -1 Then

                            '改頁
                            Call subPageFormat(lngMeisaiCnt)                    'ページフォーマット処理
                            ' Order matters: format the page, write the header and the collected
                            ' lines, move to a new page, and only then clear the list and the
                            ' break values.
                            Call subOutputData(lngMeisaiCnt, strBeforeHacchuuGyoushaNm) 'データセットへの書き込み処理（業者単位
                            Call subNewPageLine(pro_row_start_item - 1, _
                                                pro_col_max, _
                                                pro_row_item_max, _
                                                lngMeisaiCnt, 0, False)          '改頁処理

                            '改頁したのでカウント、ブレイク情報をリセット
                            Me.subNewPage("Sheet1")    'シート追加

                            'ブレイク情報の初期化
                            intBeforeHacchuuGyoushaCd = -1  '発注業者コード
                            ' Resetting every break value forces the next supplier's first row to
                            ' set all of its date and time fields.
                            strBeforeHacchuuGyoushaNm = ""  '発注業者名
                            strBeforeNouhinDate = ""        '納品日
                            intBeforeJikoku = -1            '時刻
                            strBeforeKondateDate = ""       '献立日
                            intBeforeTimeKubun = -1         '時間区分
                            lngMeisaiCnt = 0                '行カウント

                            'clsPrintInfoクリア
                            Call pri_ListPrintInfo.Clear()

                        End If
                    End If

                    '帳票出力データ設定
                    If NouhinDate <> strBeforeNouhinDate Then       '前レコードの納品日と当レコードの納品日が異なる
                        ' The delivery date is passed only when it differs from the previous row.
                        ' Otherwise "" is passed, so repeated dates are not carried into the new
                        ' entry.
                        srtInfo = fncCreatePrintInfo(NouhinDate)    '帳票出力データ　新規
                    Else
                        srtInfo = fncCreatePrintInfo("")
                    End If

                    ' A new delivery date fills in all four date and time fields, even if the
                    ' time, menu date and time division have not changed.
                    If NouhinDate <> strBeforeNouhinDate Then       '前レコードの納品日と当レコードの納品日が異なる
                        srtInfo.strNouhinDate = NouhinDate          '納品日
                        srtInfo.intJikoku = Jikoku                  '時刻
                        srtInfo.strKondateDate = KondateDate        '献立日
                        srtInfo.intTimeKubun = TimeKubun            '時間区分
                    End If

                    ' A change in any one of time, menu date or time division writes all three.
                    ' For example, 10:00 → 10:00 with lunch → snack sets the time again as well as
                    ' the division.
                    If Jikoku <> intBeforeJikoku Then               '前レコードの時刻と当レコードの時刻が異なる
                        srtInfo.intJikoku = Jikoku                  '時刻
                        srtInfo.strKondateDate = KondateDate        '献立日
                        srtInfo.intTimeKubun = TimeKubun            '時間区分
                    End If

                    If KondateDate <> strBeforeKondateDate Then     '前レコードの献立日と当レコードの献立日が異なる
                        srtInfo.intJikoku = Jikoku                  '時刻
                        srtInfo.strKondateDate = KondateDate        '献立日
                        srtInfo.intTimeKubun = TimeKubun            '時間区分
                    End If

                    If TimeKubun <> intBeforeTimeKubun Then         '前レコードの時間区分と当レコードの時間区分が異なる
                        srtInfo.intJikoku = Jikoku                  '時刻
                        srtInfo.strKondateDate = KondateDate        '献立日
                        srtInfo.intTimeKubun = TimeKubun            '時間区分
                    End If

                    ' Food name, preparation mark, spec and origin are set on every row, unlike
                    ' the break fields above.
                    srtInfo.strShokuhinNM = dr.Item("食品名").ToString
                    srtInfo.strMaeThori = dr.Item("前調理記号").ToString
                    srtInfo.strKikaku = dr.Item("規格").ToString
                    srtInfo.strSanchi = dr.Item("産地略称").ToString

                    ' Content amount is filled in only when the order unit value is above 1. The
                    ' list output prints it only when it is positive.
                    If Integer.Parse(dr.Item("発注量単位")) > 1 Then
                        srtInfo.dblNaiyouRyou = Double.Parse(dr.Item("内容量"))
                    End If
                    srtInfo.dblSuuryou = Double.Parse(dr.Item("発注量合計"))
                    srtInfo.strSuuryouTani = dr.Item("発注量単位名")

                    'リストに出力クラスを追加
                    Call pri_ListPrintInfo.Add(srtInfo)

                    '行カウント
                    lngMeisaiCnt += 1

                    'ブレイク情報の保持
                    intBeforeHacchuuGyoushaCd = HacchuuGyoushaCd    '発注業者コード
                    ' Saves the break values only for printed rows, so skipped rows never affect
                    ' the comparisons.
                    strBeforeHacchuuGyoushaNm = strGyoushaNm        '発注業者名
                    strBeforeNouhinDate = NouhinDate                '納品日
                    intBeforeJikoku = Jikoku                        '時刻
                    strBeforeKondateDate = KondateDate              '献立日
                    intBeforeTimeKubun = TimeKubun                  '時間区分

                End If

                ' If the progress update returns False, the method ends at once, before the final
                ' output below runs.
                If fncPrgrsBarCountUp() = False Then Exit Sub

            Next

            'データ出力
            Call subPageFormat(lngMeisaiCnt)                    'ページフォーマット処理
            ' Outputs the last supplier. This also runs when no row was printed, with a count of 0
            ' and an empty supplier name.
            Call subOutputData(lngMeisaiCnt, strBeforeHacchuuGyoushaNm) 'データセットへの書き込み処理（業者単位
            Call subNewPageLine(pro_row_start_item - 1, _
                                pro_col_max, _
                                pro_row_item_max, _
                                lngMeisaiCnt, 0, False)          '改頁処理

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub
#End Region

#Region " データセット："
    ''' <summary>
    ''' データセット：データ項目
    ''' </summary>
    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, ByVal prm_strGyoushaName As String)

        Try

            ' Supplier name and delivery period both go on header row 3 (1 + 2), in columns 1 and
            ' 6.
            Call subDataItemSet(pro_h_col_gyousha, _
                                pro_row_start_header + 2, _
                                prm_strGyoushaName)

            'ヘッダの納品期間
            Call subDataItemSet(pro_h_col_kikan, _
                                pro_row_start_header + 2, _
                                fncConvDateFormat(pro_DateFormat.Kondate_Kikan, _
                                                     pri_srtCdtn.srtDate.strS, _
                                                     pri_srtCdtn.srtDate.strE))

            '明細データの出力
            Call subOutputListData(prm_lngMeisaiCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' データセット：一覧
    ''' </summary>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long)

        Try

            ' List lines start on row 6 and move down one row per entry, across every entry of the
            ' current supplier.
            Dim intRow As Integer = pro_row_start_item

            '◆データの出力

            Dim strNouhinDateBefore As String = ""              '納品日（前行）
            ' The last non-blank date and time values, repeated at the top of each 30-row block
            ' when the current entry leaves them blank.
            Dim intJikokuBefore As Integer = -1                 '時刻 （前行）
            Dim strShiyouDateBefore As String = ""              '使用日 （前行）
            Dim intTimeKbnBefore As Integer = -1             '時間区分（前行）

            For Each tmp_srtInfo As clsHPrintShnKenshuu.srtPrintInfo In pri_ListPrintInfo

                With tmp_srtInfo

                    '納品日
                    If .strNouhinDate <> "" Then
                        ' Blank or zero fields are not written, which is how repeated dates and
                        ' times stay empty on the sheet.
                        Call subDataItemSet(pro_d_col_nouhin_date, intRow, fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, .strNouhinDate))
                    End If

                    '納品日（前行保持用）
                    If .strNouhinDate <> "" Then
                        strNouhinDateBefore = .strNouhinDate
                    End If

                    '時刻
                    If .intJikoku > 0 Then
                        ' Time is written only when it is positive. 0 means "same as the line
                        ' above".
                        Call subDataItemSet(pro_d_col_nouhin_time, intRow, .intJikoku)
                        intJikokuBefore = .intJikoku    '時刻（前行保持用）
                    End If

                    '使用日
                    If .strKondateDate <> "" Then
                        Call subDataItemSet(pro_d_col_shiyou_date, intRow, fncConvDateFormat(pro_DateFormat.ShiyouDate, .strKondateDate))
                    End If

                    '使用日（前行保持用）
                    If .strKondateDate <> "" Then
                        strShiyouDateBefore = .strKondateDate
                    End If

                    '時間区分
                    If .intTimeKubun > 0 Then
                        ' Writes the name returned by fncGetTimeKbnNm for the division code.
                        Call subDataItemSet(pro_d_col_shiyou_time, intRow, fncGetTimeKbnNm(CInt(.intTimeKubun.ToString)))
                    End If

                    '時間区分（前行保持用）
                    If .intTimeKubun > 0 Then
                        intTimeKbnBefore = .intTimeKubun
                    End If

                    '30行毎に日付を表示
                    If (intRow - pro_row_start_item) Mod 30 = 0 Then

                        '納品日
                        If .strNouhinDate = "" Then
                            ' Rows where (intRow − 6) Mod 30 = 0, such as rows 6, 36 and 66, start
                            ' a block. For example, the 31st entry lands on row 36 and gets the
                            ' remembered delivery date if its own is blank.
                            Call subDataItemSet(pro_d_col_nouhin_date, intRow, fncConvDateFormat(pro_DateFormat.ShiyouDate_Kakko, strNouhinDateBefore))
                        End If

                        '時刻
                        If .intJikoku = 0 AndAlso intJikokuBefore > 0 Then
                            ' Time is carried over only if the entry has none and an earlier entry
                            ' had a positive time.
                            Call subDataItemSet(pro_d_col_nouhin_time, intRow, intJikokuBefore)
                        End If

                        '使用日
                        If .strKondateDate = "" Then
                            ' Menu date is carried over in the same way as the delivery date.
                            Call subDataItemSet(pro_d_col_shiyou_date, intRow, fncConvDateFormat(pro_DateFormat.ShiyouDate, strShiyouDateBefore))
                        End If

                        '時間区分
                        If intTimeKbnBefore > 0 Then
                            ' Time division is written whenever a remembered value exists. This
                            ' can overwrite the cell with the same value already written above.
                            Call subDataItemSet(pro_d_col_shiyou_time, intRow, fncGetTimeKbnNm(CInt(intTimeKbnBefore.ToString)))
                        End If

                    End If

                    '食品名
                    Call subDataItemSet(pro_d_col_shokuhin_nm, intRow, .strShokuhinNM)

                    '前調理記号
                    Call subDataItemSet(pro_d_col_mae_thori, intRow, .strMaeThori)

                    '規格
                    Call subDataItemSet(pro_d_col_kikaku, intRow, .strKikaku)

                    '産地略称
                    Call subDataItemSet(pro_d_col_sanchi, intRow, .strSanchi)

                    '内容量
                    If .dblNaiyouRyou > 0 Then
                        ' Content amount stays empty unless it is positive.
                        Call subDataItemSet(pro_d_col_naiyou, intRow, .dblNaiyouRyou)
                    End If

                    '数量
                    Call subDataItemSet(pro_d_col_suuryou, intRow, .dblSuuryou)

                    '単位
                    Call subDataItemSet(pro_d_col_suuryou_tani, intRow, .strSuuryouTani)


                    ' Advances one row per entry. The row is not reset within one call.
                    intRow += 1
                End With

            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Passes the calling form on to the base print class.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

    End Sub

End Class
