' Builds a printed menu sheet from planned-dish rows, in two variants that both derive from
' clsPrintKenshoku and override its initialisation, data-fetch, header and data-set hooks. A
' caller first stores the facility, date range, job type, selection and time-category choices with
' subSetCondition. The fetch hook turns those choices into a WHERE clause through clsHPrintFunc,
' and the header hook prints their names. The data-set hook walks the rows in their given order
' and opens a 14-row block, starting at row 5, whenever the grouping key changes; each block gets
' a label, its dish names in column 2 and, via subListDataKenshoku, the grouped entries from
' fncGetKenshokuInfo. clsHPrintKenshoku keys blocks on date plus time category, with at most three
' per page and a fresh page for each date, while clsHPrintKenshoku2 keys on date only, fits five
' per page and shifts most columns one to the right.
Option Strict On
Option Explicit On

''' <summary>
''' H_Print_献立のベース
''' </summary>
Public Class clsHPrintKenshoku
    Inherits clsPrintKenshoku
    ''' <summary>Procedure H_Print_Common クラスの生成ソース</summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Dish rows per block: dishes numbered below this value get a row of their own, so with 13
    ''' only dishes 1 to 12 are written singly and the rest are joined onto one row by
    ''' subOutputDataLastRyo.
    ''' </summary>
    Protected pro_intRowMax_Ryo As Integer
    ''' <summary>
    ''' Number of rows that pro_intRowCnt advances after each single dish row or joined overflow
    ''' row.
    ''' </summary>
    Protected pro_intRowSpan_Ryo As Integer
    ''' <summary>
    ''' Rows taken by each entry in subListDataKenshoku; also used there to find the first row of a
    ''' group when merging its label cells.
    ''' </summary>
    Protected pro_intRowSpan_Kenshoku As Integer
    ''' <summary>
    ''' Height of one block, used to place block k at row 5 + k * 14; one label row, 12 single
    ''' dishes and one joined row fill exactly 14 rows.
    ''' </summary>
    Protected pro_intRowMax As Integer
    ''' <summary>
    ''' Layout constants: row_start_item is the first data row given to subSetRowStart and the block
    ''' base row, kon_cnt caps blocks per page, and row_span_kenshoku is the step from the label row
    ''' to the first dish row; the other values match the field defaults set in the constructor.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 1
        row_start_item = 5
        kon_cnt = 3
        row_max_ryo = 13
        row_span_ryo = 1
        row_span_kenshoku = 1
        row_max = 14
    End Enum

    ''' <summary>
    ''' Selection conditions kept between subSetCondition and the query and header hooks; intTimeKbn
    ''' holds the chosen time-category numbers that are passed on to the WHERE builder.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim intTimeKbn() As Integer
    End Structure
    Protected pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Maps each time-category number (boxed Integer key) to its display name; subOvrDataSet looks
    ''' up block labels here, so every category that can appear in the data must be registered.
    ''' </summary>
    Private pri_TimeKbnNm As New Hashtable
    ''' <summary>
    ''' Creates the clsHPrintFunc helper bound to this instance and sets the layout fields to the
    ''' same values as the c_list defaults; subclasses may change the fields afterwards.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pro_intRowMax_Ryo = 13
        pro_intRowSpan_Ryo = 1
        pro_intRowSpan_Kenshoku = 1
        pro_intRowMax = 14
    End Sub

    ''' <summary>
    ''' 条件設定
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_intTimeKbnNo() As Integer, ByVal prm_strTimeKbnNm() As String)
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE

        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        ' The caller's array is stored by reference, not copied, and this same array is later
        ' passed to fncGetSqlWhere.
        pri_srtCdtn.intTimeKbn = prm_intTimeKbnNo

        ' Names are paired with numbers by index, so prm_strTimeKbnNm needs at least as many
        ' entries as prm_intTimeKbnNo; a repeated number, or a second call on the same instance
        ' with an overlapping number, makes Hashtable.Add throw because the table is never
        ' cleared.
        For i As Integer = 0 To pri_srtCdtn.intTimeKbn.Length - 1
            pri_TimeKbnNm.Add(prm_intTimeKbnNo(i), prm_strTimeKbnNm(i))
        Next
    End Sub


    ''' <summary>
    '''　初期処理前処理　オーバーライド用
    ''' </summary>
    ''' <returns>True:正常　False:異常</returns>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Runs the base initialisation first and returns its result, then moves the first data row
        ' to row 5.
        Try
            'データセットの先頭行を決定　将来使われる事を想定してプロパティ追加
            fncOvrInitBefore = MyBase.fncOvrInitBefore

            subSetRowStart(CInt(c_list.row_start_item))
        Catch oThrow As clsShard.ThrowException
            ' A ThrowException raised deeper gets this class and method appended to its call route
            ' and is rethrown unchanged; any other exception is wrapped in a new ThrowException
            ' that carries the same route information. The same pattern recurs in the other
            ' overrides and helpers of this class.
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データ取得処理　オーバーライド用
    ''' </summary>
    ''' <returns>データテーブル</returns>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' subOvrDataSet detects blocks only by comparing each row with the previous one, so rows
        ' of one date and time category must arrive together or their block is split.
        Try
            Dim strWhere As String = "" '条件取得

            ' Filters T_献立予定料理 by facility, the date range from strS to strE, job type, selection
            ' number and the chosen time-category array.
            strWhere = pro_clsHPrintFunc.fncGetSqlWhere("T_献立予定料理", pri_srtCdtn.srtShisetsu.intNo, _
                                                        pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                                        pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.intTimeKbn)

            '並び順を固定　食事区分依存
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", strWhere)

        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー項目設定(必要な場合使用)　オーバーライド用
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Header rows 1 to 3: row 1 gets the title with first argument 3 taken from
        ' c_list.kon_cnt, row 2 the facility name in column 1, and row 3 the job-type name in
        ' column 3, the selection name in column 6 and the print date in column 14.
        Try
            Dim intRow As Integer '＝１行目
            '開始処理

            intRow = 1
            subHeadItemSetTitle(CInt(c_list.kon_cnt), intRow)

            intRow = 2
            subHeadItemSetItem(1, intRow, pri_srtCdtn.srtShisetsu.strNm)

            intRow = intRow + 1
            subHeadItemSetItem(3, intRow, pri_srtCdtn.srtShokushu.strNm)

            subHeadItemSetItem(6, intRow, pri_srtCdtn.srtEda.strNm)

            subHeadItemSetPrintDate(14, intRow)

            subHeadItemSetOuin_S(8, 1, 4, 1)
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' データセット処理　オーバーライド用
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Walks the rows once and keeps the previous date and time category to detect where each
        ' block starts; a block holds the time-category label, the training entries and that
        ' group's dish names, and up to three blocks share one page for a single date.
        Try
            Dim strKonCmp As String = ""   '比較献立日生成用
            ' Starting at -1, together with the empty date, makes the first row always open a
            ' block.
            Dim intTimeKbnCmp As Integer = -1 'コードの型が数字だとオートフィルターできない

            Dim intKonCnt As Integer = 0 '献立数
            Dim intRyoCnt As Integer = 0     '料理数

            Dim strWork As String '値取得用
            Dim intCellNo As Integer     'セル位置取得用

            '最後の料理の時だけの集計用
            Dim lastRyo As New ArrayList

            ' Example with the defaults: a date with four time categories fills blocks at rows 5,
            ' 19 and 33 on one page, then the fourth category forces a new page where its block
            ' starts again at row 5 under the same date heading.
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtrRow As DataRow = prm_dt.Rows(i)
                Dim strKondate As String = dtrRow.Item("献立日").ToString
                ' The block key is the date text plus the integer time category; a change in
                ' either one first flushes the previous block's buffered overflow dishes onto the
                ' row after its last single dish.
                Dim intTimeKbn As Integer = Integer.Parse(CStr(dtrRow.Item("時間区分")))


                '献立計上単位の切替はここ
                If strKondate <> strKonCmp Or intTimeKbn <> intTimeKbnCmp Then
                    '献立が変わった場合先頭でなかったら
                    If strKonCmp <> "" Then
                        '最後の料理分集計
                        subOutputDataLastRyo(lastRyo)
                    End If

                    '献立が変わったか　献立数が３つになったら
                    If strKondate <> strKonCmp Or intKonCnt >= CInt(c_list.kon_cnt) Then
                        ' No page break comes before the very first block; after that, a new date
                        ' or a full page both break, and the date heading at column 1, row 3 is
                        ' written again on the new page.
                        If strKonCmp <> "" Then
                            '先頭でないなら改ページ
                            subNewPage("Sheet1")
                        End If
                        '指定場所に日付名を出力
                        intCellNo = 3
                        ' The date is formatted by fncGetYmdJp with both flags True; the second
                        ' class uses both False for its per-block date.
                        strWork = pro_clsDate.fncGetYmdJp(strKondate, True, True)

                        subDataItemSet(1, intCellNo, strWork)
                        intKonCnt = 0
                    End If

                    ' Block start row = blocks already on this page * 14 + 5, e.g. the third block
                    ' (intKonCnt 2) starts at row 33.
                    Me.pro_intRowCnt = (intKonCnt * pro_intRowMax) + c_list.row_start_item

                    '時間区分を指定場所に出力
                    strWork = pri_TimeKbnNm.Item(intTimeKbn).ToString
                    ' The label just looked up goes in column 1; a category not registered through
                    ' subSetCondition would make that lookup return Nothing and its ToString
                    ' throw.
                    subDataItemSet(1, Me.pro_intRowCnt, strWork)

                    '研修献立指定場所に出力
                    Me.pro_intRowCnt = Me.pro_intRowCnt + CInt(c_list.row_span_kenshoku)
                    ' subListDataKenshoku starts at this same row but works on its own counter, so
                    ' pro_intRowCnt stays put and the first dish name shares a row with the first
                    ' training entry, in column 2 versus columns 4 to 12.
                    subListDataKenshoku()

                    '献立日と時間を保存
                    strKonCmp = strKondate
                    intTimeKbnCmp = intTimeKbn


                    '献立数を１増やし、料理数を初期化する
                    intKonCnt = intKonCnt + 1
                    ' Resetting the dish count here, together with clearing lastRyo, applies the
                    ' 12-single-row limit to each block separately.
                    intRyoCnt = 0


                    '最後の料理を初期化
                    lastRyo.Clear()
                End If

                '料理の出力
                intRyoCnt = intRyoCnt + 1

                '１献立１３料理まで
                strWork = dtrRow.Item("料理名").ToString '料理名
                ' With pro_intRowMax_Ryo at 13, dishes 1 to 12 each take one row; from the 13th
                ' on, names are only collected, e.g. 15 dishes give 12 rows plus one row holding
                ' the last three joined by commas.
                If intRyoCnt < Me.pro_intRowMax_Ryo Then
                    'その献立の１４番目の料理かどうか
                    '13料理会頭でそのまま出力　＝スペースを開けず
                    subDataItemSet(2, Me.pro_intRowCnt, strWork)

                    '料理出力位置を次の料理に
                    Me.pro_intRowCnt = Me.pro_intRowCnt + pro_intRowSpan_Ryo
                Else
                    '１４番目以降の料理はまとめて追加する場合に備えてバッファーへ
                    lastRyo.Add(strWork)
                End If

                'バー進捗状況＋1
                If fncPrgrsBarCountUp() = False Then
                    ' A False from the progress bar stops output at once; the final flush is
                    ' skipped, so the current block's buffered overflow dishes are not written.
                    Exit Sub
                End If
            Next

            '最後の料理分集計
            subOutputDataLastRyo(lastRyo)

        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 研修献立の内容をセット
    ''' </summary>
    Protected Sub subListDataKenshoku()
        Try
            ' Writes the groups returned by fncGetKenshokuInfo for the current block, starting at
            ' pro_intRowCnt without changing it; element 0 of the returned array is skipped, and
            ' each later element is one group of String arrays with at least four entries.
            Dim strKenshokuInfo() As ArrayList
            Dim iCtr As Integer
            Dim intStNo As Integer '開始位置

            strKenshokuInfo = fncGetKenshokuInfo()

            intStNo = Me.pro_intRowCnt

            ' Groups stack one after another because intStNo carries over from group to group; an
            ' empty group takes no rows and gets no label.
            For i As Integer = 1 To strKenshokuInfo.Length - 1 'index=0:全体 0以外 献立
                Dim iMax As Integer
                Dim strID As String

                iMax = strKenshokuInfo(i).Count
                If iMax = 0 Then
                    Continue For
                End If

                ' Group 1 is labelled 主食, group 2 副食, and any further group gets an empty label.
                Select Case i - 1
                    Case 0
                        strID = "主食"
                    Case 1
                        strID = "副食"
                    Case Else
                        strID = ""
                End Select
                '献立の種類表示
                subDataItemSet(4, intStNo, strID)
                '献立内容の出力
                For Each work As String() In strKenshokuInfo(i)
                    ' Entry fields 0 to 3 go to columns 5, 6, 8 and 12 of the entry's row.
                    subDataItemSet(5, intStNo, work(0))          '献立名

                    subDataItemSet(6, intStNo, work(1))          '調理方法

                    subDataItemSet(8, intStNo, work(2))          '盛付量

                    subDataItemSet(12, intStNo, work(3))         '使用数

                    intStNo = intStNo + Me.pro_intRowSpan_Kenshoku '次の種類の献立用位置
                Next

                '+1してる‥->-1に訂正
                subSetLineBottom(4, 4, intStNo - 1, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, AdvanceSoftware.VBReport7.xlColor))
                ' The border call above marks the group's last row in column 4 with fixed style
                ' and colour values. Merging is skipped only for a single one-row entry; otherwise
                ' the label cell spans the whole group, e.g. three entries starting at row 6 leave
                ' intStNo at 9, so iCtr is 6 and rows 6 to 8 of column 4 are merged.
                If Not (iMax = 1 And pro_intRowSpan_Kenshoku = 1) Then
                    '種類ごとの献立数と献立間をつなげる
                    iCtr = intStNo - (iMax * pro_intRowSpan_Kenshoku)
                    subMergeCells(4, iCtr, 4, intStNo - 1)
                End If
            Next
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 最後の料理分集計
    ''' </summary>
    ''' <param name="prm_strLastRyoNm">集計対象料理名バッファーの配列</param>
    Protected Overridable Sub subOutputDataLastRyo(ByVal prm_strLastRyoNm As ArrayList)
        Try
            ' Writes nothing and leaves the row counter alone when the buffer is empty, which
            ' happens for any block of 12 or fewer dishes.
            If prm_strLastRyoNm.Count > 0 Then
                ' ToArray(GetType(String)) needs every buffered item to be a String; the names are
                ' joined with commas and no spaces, e.g. A, B and C become "A,B,C" in column 2 of
                ' the current row.
                Dim strWork As String = String.Join(",", CType(prm_strLastRyoNm.ToArray(GetType(String)), String()))

                subDataItemSet(2, Me.pro_intRowCnt, strWork)

                '料理出力位置を次の料理に
                Me.pro_intRowCnt = Me.pro_intRowCnt + pro_intRowSpan_Ryo
            End If
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 選択された条件を取得
    ''' </summary>
    Protected Function fncGetHCondition() As srtCdtn
        ' Returns a copy of the structure, since it is a value type, but its intTimeKbn array is
        ' the same array instance stored by subSetCondition.
        Return pri_srtCdtn
    End Function
    ''' <summary>
    ''' 献立時間区分の名称を取得
    ''' </summary>
    Protected Function fncGetTimeKbnNm() As Hashtable
        ' Returns the live table, so changes a caller makes alter the labels looked up in
        ' subOvrDataSet.
        Return pri_TimeKbnNm
    End Function
End Class
''' <summary>
''' H_Print_献立のベース
''' </summary>
Public Class clsHPrintKenshoku2
    Inherits clsPrintKenshoku
    ''' <summary>Procedure H_Print_Common クラスの生成ソース</summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Same layout fields and defaults as in clsHPrintKenshoku; subOvrDataSet here reads
    ''' pro_intRowMax and pro_intRowMax_Ryo but hard-codes the base row 5 and the page limit of 5.
    ''' </summary>
    Protected pro_intRowMax_Ryo As Integer
    Protected pro_intRowSpan_Ryo As Integer
    Protected pro_intRowSpan_Kenshoku As Integer
    Protected pro_intRowMax As Integer
    ''' <summary>
    ''' Private copy of the layout constants with kon_cnt 5; row_start_item sets the first data row
    ''' and row_span_kenshoku the step from the label row to the first dish row.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 5
        kon_cnt = 5
        row_max_ryo = 13
        row_span_ryo = 1
        row_span_kenshoku = 1
        row_max = 14
    End Enum

    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim intTimeKbn() As Integer
    End Structure
    ''' <summary>
    ''' Private here, so subclasses read the conditions only through fncGetHCondition.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Number-to-name map for time categories, filled by subSetCondition and keyed by boxed
    ''' Integer.
    ''' </summary>
    Private pri_TimeKbnNm As New Hashtable
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pro_intRowMax_Ryo = 13
        pro_intRowSpan_Ryo = 1
        pro_intRowSpan_Kenshoku = 1
        pro_intRowMax = 14
    End Sub

    ''' <summary>
    ''' 条件設定
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_intTimeKbnNo() As Integer, ByVal prm_strTimeKbnNm() As String)
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE

        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        ' Stores the caller's array reference; the pairing loop below has the same length and
        ' duplicate-key rules as in clsHPrintKenshoku.
        pri_srtCdtn.intTimeKbn = prm_intTimeKbnNo

        For i As Integer = 0 To pri_srtCdtn.intTimeKbn.Length - 1
            pri_TimeKbnNm.Add(prm_intTimeKbnNo(i), prm_strTimeKbnNm(i))
        Next
    End Sub


    ''' <summary>
    '''　初期処理前処理　オーバーライド用
    ''' </summary>
    ''' <returns>True:正常　False:異常</returns>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Base initialisation runs first and its result is returned; the first data row is then
        ' set to row 5.
        Try
            'データセットの先頭行を決定　将来使われる事を想定してプロパティ追加
            fncOvrInitBefore = MyBase.fncOvrInitBefore

            subSetRowStart(CInt(c_list.row_start_item))
        Catch oThrow As clsShard.ThrowException
            ' Appends this class and method to the exception's route and rethrows; other
            ' exceptions are wrapped the same way as in the other class.
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データ取得処理　オーバーライド用
    ''' </summary>
    ''' <returns>データテーブル</returns>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' The query matches clsHPrintKenshoku's, but the consumer here groups by date only, so
        ' rows of one date must arrive together.
        Try
            Dim strWhere As String = "" '条件取得

            strWhere = pro_clsHPrintFunc.fncGetSqlWhere("T_献立予定料理", pri_srtCdtn.srtShisetsu.intNo, _
                                                        pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                                        pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.intTimeKbn)

            '並び順を固定　食事区分依存
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", strWhere)

        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー項目設定(必要な場合使用)　オーバーライド用
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Header cells sit one column to the right of clsHPrintKenshoku's: title with first
        ' argument 4, facility in column 1 of row 2, and in row 3 the job type in column 4, the
        ' selection in column 7 and the print date in column 15.
        Try
            Dim intRow As Integer '＝１行目
            '開始処理

            intRow = 1
            subHeadItemSetTitle(4, intRow)

            intRow = 2
            subHeadItemSetItem(1, intRow, pri_srtCdtn.srtShisetsu.strNm)

            intRow = intRow + 1
            subHeadItemSetItem(4, intRow, pri_srtCdtn.srtShokushu.strNm)

            subHeadItemSetItem(7, intRow, pri_srtCdtn.srtEda.strNm)

            subHeadItemSetPrintDate(15, intRow)

            subHeadItemSetOuin_S(9, 1, 4, 1)
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' データセット処理　オーバーライド用
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Opens a new 14-row block only when the date text changes, so rows of several time
        ' categories on the same date continue in one block and share its 12 single-dish rows;
        ' five blocks fit on a page before a page break.
        Try
            Dim strKonCmp As String = ""    '比較献立日生成用
            Dim strKonCmp_Head As String = ""    '献立日のデータ最初

            Dim intKonCnt As Integer = 0 '献立数
            Dim intRyoCnt As Integer = 0 '料理数
            Dim intTimeKbn_Head As Integer = 0 '時間区分のデータ最初

            Dim strWork As String   '値取得用
            Dim intCellNo As Integer     'セル位置取得用

            '最後の料理の時だけの集計用
            Dim lastRyo As New ArrayList

            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim drDataRow As DataRow = prm_dt.Rows(i)
                ' These are read from the first row only.
                If i = 0 Then
                    strKonCmp_Head = drDataRow.Item("献立日").ToString
                    intTimeKbn_Head = Integer.Parse(CStr(drDataRow.Item("時間区分")))
                End If

                ' Time category is not part of the key here; the label written for a block comes
                ' from the category of that date's first row.
                Dim strKondate As String = drDataRow.Item("献立日").ToString
                If strKondate <> strKonCmp Then
                    '改行
                    '献立が変わった場合先頭でなかったら
                    If strKonCmp <> "" Then
                        '最後の料理分集計
                        subOutputDataLastRyo(lastRyo)
                    End If

                    ' The page-limit check runs before the heading check, so the sixth block
                    ' triggers a page break and resets the count to 0, which makes the heading
                    ' below show that block's date.
                    If intKonCnt >= 5 Then
                        '先頭でないなら改ページ
                        subNewPage("Sheet1")
                        intKonCnt = 0
                    End If

                    If intKonCnt = 0 Then
                        '指定場所に日付名を出力
                        intCellNo = 3
                        ' Each page heading shows the date of the page's first block.
                        strWork = pro_clsDate.fncGetYmdJp(strKondate, True, True)

                        subDataItemSet(1, intCellNo, strWork)
                    End If

                    ' Same placement rule as the first class with the base hard-coded: the fifth
                    ' block (intKonCnt 4) starts at row 5 + 4 * 14 = 61.
                    Me.pro_intRowCnt = 5 + intKonCnt * pro_intRowMax

                    '時間区分を指定場所に出力
                    strWork = pri_TimeKbnNm.Item(Integer.Parse(CStr(drDataRow.Item("時間区分")))).ToString
                    ' A category missing from pri_TimeKbnNm makes the lookup above return Nothing
                    ' and its ToString throw.
                    subDataItemSet(1, Me.pro_intRowCnt, strWork)

                    '日付を指定場所に出力
                    strWork = pro_clsDate.fncGetYmdJp(strKondate, False, False)
                    ' Column 3 of the block's first row also carries the block's own date,
                    ' formatted with both fncGetYmdJp flags False, since one page can hold several
                    ' dates.
                    subDataItemSet(3, Me.pro_intRowCnt, strWork)
                    '研修献立指定場所に出力
                    Me.pro_intRowCnt = Me.pro_intRowCnt + CInt(c_list.row_span_kenshoku)
                    ' Training entries start one row below the label, on the same row as the first
                    ' dish; this call does not advance pro_intRowCnt.
                    subListDataKenshoku()

                    '献立日を保存
                    strKonCmp = strKondate

                    '献立数を１増やし、料理数を初期化する
                    intKonCnt = intKonCnt + 1
                    intRyoCnt = 0

                    '最後の料理を初期化
                    lastRyo.Clear()
                End If

                '料理の出力
                intRyoCnt = intRyoCnt + 1

                '１献立１３料理まで
                strWork = drDataRow.Item("料理名").ToString '料理名
                ' Dishes 1 to 12 of the block each get a row in column 2; later ones wait in
                ' lastRyo until the date changes or the rows run out.
                If intRyoCnt < Me.pro_intRowMax_Ryo Then
                    'その献立の１４番目の料理かどうか
                    '13料理会頭でそのまま出力　＝スペースを開けず
                    subDataItemSet(2, Me.pro_intRowCnt, strWork)

                    '料理出力位置を次の料理に
                    Me.pro_intRowCnt = Me.pro_intRowCnt + pro_intRowSpan_Ryo
                Else
                    '１４番目以降の料理はまとめて追加する場合に備えてバッファーへ
                    lastRyo.Add(strWork)
                End If

                'バー進捗状況＋1
                If fncPrgrsBarCountUp() = False Then
                    ' Stopping here also skips the final flush, leaving the current block's
                    ' overflow dishes unwritten.
                    Exit Sub
                End If
            Next

            '最後の料理分集計
            subOutputDataLastRyo(lastRyo)

        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 研修献立の内容をセット
    ''' </summary>
    Protected Sub subListDataKenshoku()
        Try
            Dim strKenshokuInfo() As ArrayList
            Dim iCtr As Integer
            Dim intStNo As Integer '開始位置

            ' Same routine as in clsHPrintKenshoku, shifted one column right: the label goes in
            ' column 5 and the entry fields in columns 6, 7, 9 and 13.
            strKenshokuInfo = fncGetKenshokuInfo()

            intStNo = Me.pro_intRowCnt

            For i As Integer = 1 To strKenshokuInfo.Length - 1 'index=0:全体 0以外 献立
                Dim iMax As Integer
                Dim strID As String

                iMax = strKenshokuInfo(i).Count
                If iMax = 0 Then
                    Continue For
                End If

                Select Case i - 1
                    Case 0
                        strID = "主食"
                    Case 1
                        strID = "副食"
                    Case Else
                        strID = ""
                End Select
                '献立の種類表示
                subDataItemSet(5, intStNo, strID)
                '献立内容の出力
                For Each work As String() In strKenshokuInfo(i)
                    subDataItemSet(6, intStNo, work(0))          '献立名

                    subDataItemSet(7, intStNo, work(1))          '調理方法

                    subDataItemSet(9, intStNo, work(2))          '盛付量

                    subDataItemSet(13, intStNo, work(3))         '使用数

                    intStNo = intStNo + Me.pro_intRowSpan_Kenshoku '次の種類の献立用位置
                Next

                '+１してる‥->-1に訂正
                subSetLineBottom(5, 5, intStNo - 1, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, AdvanceSoftware.VBReport7.xlColor))
                ' Merging and the bottom border work on column 5 here; e.g. two entries starting
                ' at row 20 leave intStNo at 22, so rows 20 to 21 are merged.
                If Not (iMax = 1 And pro_intRowSpan_Kenshoku = 1) Then
                    '種類ごとの献立数と献立間をつなげる
                    iCtr = intStNo - (iMax * pro_intRowSpan_Kenshoku)
                    subMergeCells(5, iCtr, 5, intStNo - 1)
                End If
            Next
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 最後の料理分集計
    ''' </summary>
    ''' <param name="prm_strLastRyoNm">集計対象料理名バッファーの配列</param>
    Protected Overridable Sub subOutputDataLastRyo(ByVal prm_strLastRyoNm As ArrayList)
        Try
            ' Nothing happens for an empty buffer; otherwise the comma-joined names fill column 2
            ' of the current row, which stays in column 2 even though this class shifts the
            ' block's other columns.
            If prm_strLastRyoNm.Count > 0 Then
                Dim strWork As String = String.Join(",", CType(prm_strLastRyoNm.ToArray(GetType(String)), String()))

                subDataItemSet(2, Me.pro_intRowCnt, strWork)

                '料理出力位置を次の料理に
                Me.pro_intRowCnt = Me.pro_intRowCnt + pro_intRowSpan_Ryo
            End If
        Catch oThrow As clsShard.ThrowException
            oThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 選択された条件を取得
    ''' </summary>
    Protected Function fncGetHCondition() As srtCdtn
        ' A value copy of the conditions; its intTimeKbn array still refers to the caller's
        ' original array.
        Return pri_srtCdtn
    End Function
    ''' <summary>
    ''' 献立時間区分の名称を取得
    ''' </summary>
    Protected Function fncGetTimeKbnNm() As Hashtable
        ' Returns the live map, not a copy, so caller changes affect the block labels.
        Return pri_TimeKbnNm
    End Function
End Class
