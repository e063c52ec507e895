' Prints a seven-day sheet of planned dishes with their meal counts, one page per first-level key:
' meal type (食種区分) when gmn_prt_no is p_hRyobetuShokusuuList1, time slot (時間区分) otherwise.
' fncOvrInitBefore counts the groups, remembers the first key in pri_intKey1Now and, by
' pro_e_SisetuKijunSsu, picks the group row height, the page height and the sheet.
' subOvrPageFormat recounts for the current key and grows or shrinks the template rows to fit each
' group's dish count, kept in pri_lstRyoRowCnt. subOvrDataSet then walks the sorted dish rows,
' writes each group's labels and buffers each day's dishes, flushing them through
' subOutputDataMeisai whenever the group or date changes. A change of first-level key closes the
' page with subPageEndProc and starts a new one, so the data table's row order must match the
' grouping used by fncGetOutputCount.
Imports AdvanceSoftware.VBReport7
Imports System.Data.SqlClient

Public Class clsHPrintRyoShokusuuList_1
    Inherits clsHPrintRyoShokusuuList


#Region " 定数定義 "

    '料理種類ごと食数一覧（種類）
    Private Enum c_list
        ''' <summary>
        ''' Template row positions: the date header sits on row 5 and the first group starts on row
        ''' 6, the same value fncOvrInitBefore passes to subSetRowStart.
        ''' </summary>
        row_start_header_m = 5
        row_start_item = 6
        ''' <summary>
        ''' Group heights per mode: 7 rows in shokusyu mode (the meal-count row plus six dish rows)
        ''' and 6 rows otherwise; fncOvrInitBefore sets pri_intRowMax with the same literal numbers.
        ''' </summary>
        row_max_sks = 7
        row_max_ryo = 6

        ''' <summary>
        ''' Seven day columns per page, matching the 0 to 6 loop in subHeadItemSet_List;
        ''' col_add_shoku is the offset from a day's first column to the column that holds each
        ''' count and the "食" marker.
        ''' </summary>
        col_max = 7             '1頁の食数の日数
        col_add_shoku = 5     '料理名の前に表示する食種名を表示する列

        ryo_row_span = 6        '繰り返しの行数
        sks_row_span = 1        '食数の繰り返し行数
        kon_row_span = 7        '献立の行数（食数行＋料理行)
        ''' <summary>
        ''' page_kon_max is the number of groups the template holds, and row counts are added or
        ''' removed relative to it; the page row limits follow from it: 6 groups × 7 rows = 42 and 6
        ''' × 6 = 36.
        ''' </summary>
        page_kon_max = 6
        page_row_max_sks = 42   '1頁の献立の最大数
        page_row_max_ryo = 36   '1頁の献立の最大数
    End Enum
    ''' <summary>
    ''' Column 1 holds the time-slot or meal-type label, column 2 the branch name written one
    ''' character per row, and day n (1-based) starts at column 3 + (n − 1) × 6, so day 3 starts at
    ''' column 15; col_last (44) is the border width used by subOvrPageFormat.
    ''' </summary>
    Private Enum c_list_col
        col_1 = 1
        sel = 2                 '料理食種毎の表示列
        ryo = 3                 '料理数用の列（日毎の一番左）
        day_span = 6            '料理数＋予定食数のfpの列数
        sks_span = 6            '予定食数＋基本食数の食数＋チェック
        col_last = 44           '行コピー用の列
    End Enum
    ''' <summary>
    ''' Header cell columns; the constructor copies them into the base class fields.
    ''' </summary>
    Private Enum c_list_header_col
        title = 13              '帳票タイトル
        shisetsu = 1            '施設名
        date_YMD = 1            '対象年月日
        hedkey = 11             'ヘッドキー

        nyushokbn = 18          '入食区分
        print_date = 44         '出力日

        ouin = 34               '押印
        ouin_offx = 3           '押印列
    End Enum

    ''' <summary>
    ''' Sheet names chosen by fncOvrInitBefore: the first in shokusyu mode, the second otherwise.
    ''' </summary>
    Private Const pri_conSheet1 As String = "食種ごと"
    Private Const pri_conSheet2 As String = "料理ごと"

#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Builds the helper around this instance, then hands the header column positions to the
        ' base class fields it reads when laying out the header.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        pro_intCol_h_title = c_list_header_col.title   '帳票タイトル
        pro_intCol_h_shisetsu = c_list_header_col.shisetsu     '施設名
        pro_intCol_h_date_YMD = c_list_header_col.date_YMD     '対象年月日
        pro_intCol_h_ouin = c_list_header_col.ouin              '押印
        pro_intCol_h_ouin_offx = c_list_header_col.ouin_offx
        pro_intCol_h_Key = c_list_header_col.hedkey        '画面選択キー
        pro_intCol_h_nyuushokbn = c_list_header_col.nyushokbn     '入食区分
        pro_intCol_h_print_date = c_list_header_col.print_date   'フッダー部出力日付

        '2013.1.30 食種毎と料理毎の行数が異なるため、使用頻度が多い方に合わせて行数を設定する方法から変更し、クラス内の変数で範囲を制御する方法に変更

    End Sub

#End Region


#Region "プロパティー"
    ''' <summary>
    ''' Maps each header date as "yyyyMMdd" to its 1-based day index (1 to 7); subHeadItemSet_List
    ''' fills it and subOvrDataSet reads it to find a row's day column, so every 献立日 in the data
    ''' must be one of the seven header dates.
    ''' </summary>
    Private pri_lstColIdx As New Hashtable

#End Region

#Region " オーバーライド関数 "

    '************************************************************
    '機能      : dataset取得
    '返り値    : なし
    '機能説明  : データセットを取得します。
    '引数      : なし
    '************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            fncOvrInitBefore = MyBase.fncOvrInitBefore
            ' Data rows begin on row 6, which is c_list.row_start_item; fncGetRowStart offsets in
            ' the other methods are relative to this.
            Me.subSetRowStart(6)

            '2013.12.25 前日の夜のデータは翌日扱いでの出力となったため、件数取得の関数が別で必要だったけど
            'やっぱり夜は深夜と同じにしてほしいとの事で、同内容を参照するように
            '-- 出力対象データがあるか確認
            pri_intOutputCnt = Me.fncGetOutputCount(pro_srtCdtn.srtShisetsu.intNo, _
                                              pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                              pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.intEda, pro_srtCdtn.intTimeKbn, True)
            ' The call above (prm_flgFirst True) counts the groups for the whole condition and
            ' stores the first group's first-level key in pri_intKey1Now, without filling
            ' pri_lstRyoRowCnt; on a zero count fncGetOutputCount has already shown the no-data
            ' message, so here it only returns False.
            If pri_intOutputCnt = 0 Then
                '-- データは無いって警告出して終了
                Return False
            End If

            '食数の方は表からの取得でいいかなぁ・・
            pri_dvYtiSks = Nothing
            '-- DataView取得
            If Me.pro_e_SisetuKijunSsu = clsEnum.e_kijun_shokusuu.shokusyu Then

                ' Shokusyu mode: 7-row groups and 42 rows per page (6 × 7), plus the planned meal
                ' counts that subOvrDataSet adds per group and day.
                pri_intRowMax = 7
                pri_intPageRowMax = 42
                pro_strSheetNm = pri_conSheet1

                '予定食数取得用
                pri_dvYtiSks = Me.pro_clsCom.fncGetSsuDv(pro_srtCdtn.srtShisetsu.intNo, _
                                            pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)
            Else
                ' Otherwise 6-row groups and 36 rows per page (6 × 6); pri_dvYtiSks stays Nothing,
                ' so subOvrDataSet never looks up meal counts in this mode.
                pri_intRowMax = 6
                pri_intPageRowMax = 36
                pro_strSheetNm = pri_conSheet2

            End If

            Return True


        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows; any other exception is
            ' wrapped in clsShard.ThrowException with the same route, the pattern every method
            ' here follows.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try


    End Function

    ''' <summary>
    ''' Counts consecutive groups of (first key, second key, branch) among the T_献立予定 rows and
    ''' returns that count; with prm_flgFirst False it also records, per group, the tallest 料理数 plus
    ''' the meal-count row in pri_lstRyoRowCnt, which subOvrPageFormat and subOvrDataSet read.
    ''' </summary>
    Protected Function fncGetOutputCount(ByVal prm_intShisetusNo As Integer, _
                                       ByVal prm_strDate_From As String, ByVal prm_strDate_To As String, _
                                       ByVal prm_intShokushu As Integer, ByVal prm_intEda() As Integer, ByVal prm_intTimeKbn() As Integer, Optional ByVal prm_flgFirst As Boolean = False) As Integer
        Try
            Dim intOutputCntSr, intOutputCntJr As Integer
            Dim intKey1, intKey2, intKey1New, intKey2New As Integer
            Dim intShokukbnNew, intTimekbnNew As Integer

            Dim intKon As Integer
            Dim intHyoujiNoNew As Integer
            Dim intEda, intEdaNew As Integer
            Dim strHyoujiNo1New, strHyoujiNo2New As String

            ' -1 never matches a parsed key, so the first row always opens a group.
            intKey1 = -1
            intKey2 = -1
            intEda = -1

            intOutputCntSr = 0
            intKon = 0
            intOutputCntJr = 0

            Dim strKey As String
            Dim strKey_Cmp As String = "{0}-{1}-{2}"
            strKey = ""
            Dim strOrder As String = ""
            Dim strHyoujiNo1 As String = ""
            Dim strHyoujiNo2 As String = ""
            ' Rebuilt on every call, so the list only ever holds the groups of the latest count,
            ' meaning the current page after subOvrPageFormat.
            pri_lstRyoRowCnt = New SortedList(Of String, Integer)

            Dim intSksRowCnt As Integer
            '2013.11.19 画面で条件指定可能にしたので行数が不正に多くならないよう見直し
            If Me.pro_e_SisetuKijunSsu = clsEnum.e_kijun_shokusuu.shokusyu Then
                ' In shokusyu mode each group needs one extra row for the meal count written above
                ' its dishes.
                intSksRowCnt = 1            '基本行数の加算（食数行）
            Else
                intSksRowCnt = 0            '基本行数の加算（食数行）
            End If

            ' The same order rule as fncOvrGetDataTable, so the groups counted here arrive in the
            ' same sequence subOvrDataSet writes them.
            If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then
                strOrder = "order:食種区分"
            Else
                strOrder = "order:時間区分"
            End If

            '2014.9.17 予定の存在する献立のみとするため献立予定をベースにする
            Dim strWhere_yti As String
            ' Built on T_献立予定, so only menus that have a plan are counted.
            strWhere_yti = fncGetSqlWhere("T_献立予定", prm_intShisetusNo, prm_strDate_From, prm_strDate_To, _
                                      prm_intShokushu, prm_intEda, prm_intTimeKbn)
            Using dtKon As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print148_yti, "", strWhere_yti, "", strOrder, "", clsEnum.e_db_kind.main)

                '2015.9.24 項目追加でカラム名が合わず発生するエラーの為修正 ここから-
                For i As Integer = 0 To dtKon.Rows.Count - 1

                    intShokukbnNew = Integer.Parse(dtKon.Rows(i)("食種区分"))
                    intTimekbnNew = Integer.Parse(dtKon.Rows(i)("時間区分"))
                    intEdaNew = Integer.Parse(dtKon.Rows(i)("献立枝番"))

                    intHyoujiNoNew = Integer.Parse(dtKon.Rows(i)("表示順"))

                    intKey1New = 0
                    intKey2New = 0
                    strHyoujiNo1New = ""
                    strHyoujiNo2New = ""


                    ' The key pair and its display strings swap with the mode, and subOvrDataSet
                    ' builds them the same way so its lookups into pri_lstRyoRowCnt find the
                    ' entries made here.
                    If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then

                        intKey1New = intShokukbnNew
                        intKey2New = intTimekbnNew

                        ' Example: 表示順 5, 時間区分 2 and branch 0 give the key "005-2-0"; the "000"
                        ' padding keeps display numbers in numeric order inside the sorted list.
                        strHyoujiNo1New = intHyoujiNoNew.ToString("000")
                        strHyoujiNo2New = intKey2New.ToString()

                    Else

                        intKey1New = intTimekbnNew
                        intKey2New = intShokukbnNew

                        strHyoujiNo1New = intKey1New.ToString()
                        strHyoujiNo2New = intHyoujiNoNew.ToString("000")

                    End If

                    ' Any change of first key, second key or branch closes the previous group and
                    ' opens a new one; rows must be ordered so each group is contiguous.
                    If intKey1New <> intKey1 Or intKey2New <> intKey2 Or intEdaNew <> intEda Then
                        intOutputCntSr += 1
                        ' Only the first pass keeps the first group's first-level key, which
                        ' becomes the filter for page one.
                        If prm_flgFirst And intOutputCntSr = 1 Then
                            pri_intKey1Now = intKey1New
                        End If

                        ' Skipped on the first row, where there is no previous group yet;
                        ' SortedList.Add throws on a repeated key, so a group that reappears after
                        ' another one stops the run.
                        If Not prm_flgFirst And intKey1 > -1 Then
                            strKey = ""
                            strKey = String.Format(strKey_Cmp, strHyoujiNo1, strHyoujiNo2, intEda.ToString())
                            pri_lstRyoRowCnt.Add(strKey, intKon + intSksRowCnt)
                            intKon = 0
                        End If
                    End If

                    ' A group keeps the largest 料理数 across its rows; example: values 3, 5 and 4
                    ' give 5, stored as 6 in shokusyu mode.
                    If intKon < Integer.Parse(dtKon.Rows(i)("料理数")) Then
                        intKon = Integer.Parse(dtKon.Rows(i)("料理数"))
                    End If

                    ' The previous row's keys and display strings are kept so the group closed at
                    ' the next change is stored under the key it was opened with.
                    intKey1 = intKey1New
                    intKey2 = intKey2New
                    intEda = intEdaNew

                    strHyoujiNo1 = strHyoujiNo1New
                    strHyoujiNo2 = strHyoujiNo2New
                Next
            End Using

            ' No rows at all: shows the no-data message and returns 0, which fncOvrInitBefore
            ' turns into False.
            If intOutputCntSr = 0 Then
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName, "", _
                                            MessageBoxButtons.YesNo, _
                                         System.Windows.Forms.MessageBoxIcon.Hand, _
                                        MessageBoxDefaultButton.Button1, "", False)

            Else
                '2014.1.23
                '献立日のグループで料理が０件のケースは存在しない為處理削除
                '献立日の最後で割っている献立日の場合、最後の処理が加算されないため処理追加
                If Not prm_flgFirst Then
                    ' The loop only stores a group when the next one starts, so the last group is
                    ' stored here.
                    strKey = ""
                    strKey = String.Format(strKey_Cmp, strHyoujiNo1, strHyoujiNo2, intEda.ToString())
                    pri_lstRyoRowCnt.Add(strKey, intKon + intSksRowCnt)
                End If
            End If
            Return intOutputCntSr
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    '************************************************************
    '機能      : データテーブル取得
    '返り値    : データテーブル
    '機能説明  : データテーブルを取得します
    '引数      : なし
    '************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Dim strSortKeys As String = ""
            Dim strOrderA As String = ""

            '2013/11/12 料理ごと、種類ごとを統合

            Dim strWhere As String

            ' Same condition values as the count, but on T_献立予定料理, so each row is one dish of one
            ' menu on one day.
            strWhere = fncGetSqlWhere("T_献立予定料理", pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                          pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.intEda, pro_srtCdtn.intTimeKbn)

            '2014.1.20
            '表示順がおかしいケースを修正

            If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then
                strOrderA = "order:食種区分"
            Else
                strOrderA = "order:時間区分"
            End If
            ' The sort string carries the order and, after a tab, the srtNyusho number, which
            ' subOvrDataSet also uses to choose the 食数n column.
            strSortKeys = strOrderA & vbTab & pro_srtCdtn.srtNyusho.intNo.ToString()
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print149_yti, "", strWhere, "", strSortKeys, "", clsEnum.e_db_kind.main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Planned and base meal counts per time slot, meal type, branch and date; loaded only in
    ''' shokusyu mode and filtered again for each dish row in subOvrDataSet.
    ''' </summary>
    Private pri_dvYtiSks As DataView

    '************************************************************
    '機能      : 1頁の書式設定処理
    '返り値    : なし
    '引数      : なし
    '************************************************************
    Protected Overrides Sub subOvrPageFormat()
        Try

            Dim intStartRow As Integer = 0
            Dim intShokushu As Integer
            Dim arrIntTimeKbn() As Integer

            intShokushu = 0
            ReDim arrIntTimeKbn(-1)

            Dim intDeleteStartRow, intDeleteEndRow As Integer

            intDeleteStartRow = 0
            intDeleteEndRow = 0
            ' List1 pages show one meal type (pri_intKey1Now) across all time slots from the
            ' conditions; other pages show one time slot (pri_intKey1Now) for the meal type from
            ' the conditions.
            If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then
                '料理ごと種類を頁は、種類固定、時間区分は匹
                intShokushu = pri_intKey1Now

                arrIntTimeKbn = pro_srtCdtn.intTimeKbn
            Else
                '詳細でOrderbyした種類で
                intShokushu = pro_srtCdtn.srtShokushu.intNo
                ReDim arrIntTimeKbn(0)
                arrIntTimeKbn(0) = pri_intKey1Now

            End If

            '2013.2.4 食種毎の場合は食種に関係なく主食・副食に分けて表示が必要

            pri_intOutputCnt = Me.fncGetOutputCount(pro_srtCdtn.srtShisetsu.intNo, _
                                      pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                      intShokushu, pro_srtCdtn.intEda, arrIntTimeKbn, False)

            '献立数が行数を超える場合
            If pri_intOutputCnt > c_list.page_kon_max Then
                ' The template holds six groups; each extra group gets one more block of rows from
                ' subAddRow.
                Me.subAddRow(pri_intOutputCnt - c_list.page_kon_max)
                '献立数が行数に満たない場合
            ElseIf pri_intOutputCnt < c_list.page_kon_max Then
                ' Example with 4 groups and 7-row blocks: rows 6 + 4 × 7 = 34 up to 6 + 6 × 7 = 48
                ' are removed, and a top border closes the table at row 34.
                intDeleteStartRow = c_list.row_start_item + pri_intOutputCnt * Me.fncGetKonRowSpan
                intDeleteEndRow = c_list.row_start_item + (c_list.page_kon_max * Me.fncGetKonRowSpan)
                Me.subRowDelete(intDeleteStartRow, intDeleteEndRow)

                Me.subSetLineTop(1, c_list_col.col_last, intDeleteStartRow, BorderStyle.ThinHorizontal, xlColor.RGB_BLACK, True)
            End If

            Dim intRowCntPage As Integer
            ' Walks the groups in sorted key order with intStartRow as each group's offset from
            ' the first data row; a group taller than pri_intRowMax gets its extra rows there.
            ' Example with a 7-row height and groups of 5 and 9 rows: the first uses 7 (offset
            ' becomes 7), the second adds 2 rows at offset 7 (offset becomes 16).
            For Each intRowCntPage In Me.pri_lstRyoRowCnt.Values
                If intRowCntPage > pri_intRowMax Then
                    Me.subAddRowRyo(intRowCntPage - pri_intRowMax, intStartRow)
                Else
                    ' Only changes the value added to intStartRow; short groups still take the
                    ' full block height.
                    intRowCntPage = pri_intRowMax
                End If
                intStartRow += intRowCntPage
            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Protected Sub subAddRow(ByVal prm_intAddRowCnt As Integer)
        Try
            '料理欄が一行の前提とする
            Dim intMoto_row As Integer
            Dim intKon_row As Integer
            Dim intAddRow As Integer = 0

            ' Block height is the current group height (7 or 6), set by fncOvrInitBefore.
            Dim intRowSpan As Integer = Me.fncGetKonRowSpan()

            For intAddKon As Integer = 1 To prm_intAddRowCnt
                For intAddRow = 0 To intRowSpan - 1
                    ' Each extra group copies the rows of the second block to just below it;
                    ' example with row start 6 and height 7: source rows 13 to 19, targets 20 to
                    ' 26, repeated for every extra group.
                    intMoto_row = intRowSpan + Me.fncGetRowStart + intAddRow
                    intKon_row = intRowSpan * 2 + Me.fncGetRowStart + intAddRow
                    Me.subRowInsertCopied(intMoto_row, intKon_row)
                Next
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subAddRowRyo(ByVal prm_intAddRowCnt As Integer, ByVal prm_intRowAdd As Integer)
        Try
            Dim intKon_row As Integer
            Dim intMoto_row As Integer
            For intAddKon As Integer = 1 To prm_intAddRowCnt
                ' The source is the row two below the group's first row and the targets follow it
                ' one by one; example with row start 6, offset 7 and 2 extra rows: source 15,
                ' targets 16 and 17.
                intMoto_row = Me.fncGetRowStart + prm_intRowAdd + 2
                intKon_row = Me.fncGetRowStart + prm_intRowAdd + intAddKon + 2

                Me.subRowInsertCopied(intMoto_row, intKon_row)

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '************************************************************
    '機能      : ヘッダー項目設定処理
    '返り値    : なし
    '機能説明  : ヘッダー部品の項目設定処理を行います。
    '引数      : なし
    '************************************************************
    Protected Overrides Sub subHeadItemSet_List()
        Try
            Dim dtYmd As Date
            Dim dtDate As Date

            Dim intCol_st As Integer
            Dim strYmd, strYmdJp, strYoubi As String
            Dim intYmd As Integer
            Dim intRow_st As Integer
            '日付け
            dtYmd = pro_clsDate.fncCnvDateTime(pro_srtCdtn.srtDate.strS)

            dtDate = dtYmd

            ' Dates go on the header row (5), starting at the first day column (3).
            intRow_st = c_list.row_start_header_m

            intCol_st = c_list_col.ryo
            ' Seven days from the condition start date; day 0 is the start date itself.
            For intYmd = 0 To 6

                If intYmd > 0 Then
                    dtDate = dtYmd.AddDays(intYmd)
                End If

                strYmd = dtDate.ToString("yyyyMMdd")
                ' Hashtable.Add throws on a repeated key, so this map is filled once per instance.
                Me.pri_lstColIdx.Add(strYmd, intYmd + 1)
                strYmdJp = pro_clsDate.fncGetYmdJp(strYmd, False, False)
                strYoubi = pro_clsDate.fncGetYoubiName(dtDate, clsEnum.e_week_fmt.str1)
                strYmdJp &= "(" & strYoubi & ")"

                Me.subHeadItemSetItem(intCol_st, intRow_st, strYmdJp, False)

                ' Each day moves 6 columns right: columns 3, 9, 15 and so on up to 39.
                intCol_st += c_list_col.day_span
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '************************************************************
    '機能      : データ項目設定処理
    '返り値    : なし
    '機能説明  : データ部品の項目設定処理を行います。
    '引数      : prm_dt - データセット
    '************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intRyoNo As Integer
            Dim intRow_Offset As Integer
            Dim strRyo() As String
            Dim dtrKon As DataRow
            Dim intHyojiNo As Integer

            Dim intCol_st As Integer

            Dim intKeyKon As Integer

            Dim intKonSu As Integer
            Dim intKonOut As Integer
            Dim intKonOut_Ipputaii As Integer

            Dim intRyoRowAdd As Integer
            Dim intRyoNameColAdd As Integer

            Dim strYmd As String
            Dim strYmdNow As String
            Dim blnKonSu_Out As Boolean

            Dim strKey As String
            Const strKey_Cmp As String = "{0}-{1}-{2}"

            Dim intKey1Now As Integer
            Dim intKey2Now As Integer
            Dim intEdaNow As Integer
            Dim intKey1 As Integer
            Dim intKey2 As Integer
            Dim intShokukbnNew As Integer
            Dim intTimekbnNew As Integer
            Dim intEdaNew As Integer
            Dim strShokushuNm As String
            Dim strTimekbnRyakusyou As String
            Dim strTimekbnNmJ As String
            Dim intCol_Num As Integer
            Dim strHyoujiNo, strHyoujiNoNew As String
            Dim strHeader As String
            Dim intStrLen As Integer
            Dim strMoji As String
            Dim intRow As Integer
            Dim intRyoCntAddPage As Integer

            Dim intRyoSks() As Integer
            Dim intRyoSksSetFlg() As Integer
            Dim intKeijoFlg As Integer

            ' -1 and "" never match real values, so the first row always opens a page, a group and
            ' a day.
            intKey1Now = -1
            intKey2Now = -1
            intEdaNow = -1
            strYmdNow = ""
            intKeyKon = 0
            intRow_Offset = 0
            ReDim strRyo(-1)
            ReDim intRyoSks(-1)
            ReDim intRyoSksSetFlg(-1)
            intKonOut_Ipputaii = 0
            intKonOut = 0
            intStrLen = 0
            strKey = ""
            intRow = 0

            ' Labels in columns 1 and 2 start one row below the group's first row; a meal-type
            ' label is padded to 20 characters before being written down column 1.
            intRyoRowAdd = 1
            intRyoNameColAdd = 20
            blnKonSu_Out = False

            ' Only shokusyu mode writes a meal-count row above each day's dishes.
            If Me.pro_e_SisetuKijunSsu = clsEnum.e_kijun_shokusuu.shokusyu Then
                blnKonSu_Out = True
            Else
                blnKonSu_Out = False
            End If

            '2014.10.9 食種ごとか料理ごとかで食数の出力欄をどちらかにしなければいけないのを
            '片方だけしか考慮されていなかったので追加
            For intIdx As Integer = 0 To prm_dt.Rows.Count - 1
                dtrKon = prm_dt.Rows(intIdx)

                intShokukbnNew = Integer.Parse(dtrKon("食種区分"))
                strYmd = dtrKon("献立日").ToString
                intTimekbnNew = Integer.Parse(dtrKon("時間区分"))
                intEdaNew = Integer.Parse(dtrKon("献立枝番"))
                strShokushuNm = dtrKon("食種名").ToString
                strTimekbnRyakusyou = dtrKon("時間区分略称").ToString
                strTimekbnNmJ = dtrKon("時間区分名正式").ToString
                intCol_Num = pro_srtCdtn.srtNyusho.intNo
                ' The count column is picked by the srtNyusho number: number 2 reads 食数2.
                intKonSu = Integer.Parse(dtrKon("食数" + intCol_Num.ToString))
                intKeijoFlg = Integer.Parse(dtrKon("料理毎食数設定フラグ"))
                intHyojiNo = Integer.Parse(dtrKon("表示順"))
                intKey1 = 0
                intKey2 = 0
                strHyoujiNo = ""
                strHyoujiNoNew = ""

                ' Same key and display-string rules as fncGetOutputCount, so the key built below
                ' finds that method's entry in pri_lstRyoRowCnt.
                If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then

                    intKey1 = intShokukbnNew
                    intKey2 = intTimekbnNew

                    strHyoujiNo = intHyojiNo.ToString("000")
                    strHyoujiNoNew = intKey2.ToString()

                Else

                    intKey1 = intTimekbnNew
                    intKey2 = intShokukbnNew

                    strHyoujiNo = intKey1.ToString()
                    strHyoujiNoNew = intHyojiNo.ToString("000")

                End If


                ' Reset per row, so a row with no match in pri_dvYtiSks gets 0 as its meal count.
                intKonOut_Ipputaii = 0
                If blnKonSu_Out Then
                    '予定食数を取得する為
                    If Not IsNothing(pri_dvYtiSks) Then

                        '間数指定が複数の場合は日付をキーに取得
                        Dim Dv As DataView = pri_dvYtiSks
                        ' Dv points to the same DataView as pri_dvYtiSks, so this RowFilter
                        ' replaces the previous row's filter on the shared view; 献立日 is compared
                        ' as a string.
                        Dv.RowFilter = String.Format("時間区分={0} AND 食種区分={1} AND 献立枝番={2} AND 献立日='{3}'", _
                                                     intTimekbnNew, intShokukbnNew, intEdaNew, strYmd)

                        Using dtKon As DataTable = Dv.ToTable
                            If dtKon.Rows.Count > 0 Then

                                Dim drKon As DataRow = dtKon.Rows(0)

                                ' Meal count for the day is the base count plus the planned count
                                ' for the same srtNyusho number; only the first matching row is
                                ' used.
                                intKonOut_Ipputaii = drKon("基本食数" + intCol_Num.ToString) + drKon("予定食数" + intCol_Num.ToString)
                            End If
                        End Using
                    End If
                End If

                ' A new first-level key means a new page; skipped on the very first row.
                If intKey1 <> intKey1Now Then
                    If intKey1Now <> -1 Then


                        ' Writes the dishes still buffered for the last day of the finished page
                        ' before the page is closed.
                        Call subOutputDataMeisai(intCol_st, pro_intRowCnt, strRyo, intRyoSks, intRyoSksSetFlg, intKonOut, blnKonSu_Out)

                        ' Row deletion at page end runs only when gmn_prt_no is not
                        ' p_hRyobetuShokusuuList1.
                        Call subPageEndProc(intKeyKon, intRow_Offset, pro_srtCdtn.gmn_prt_no <> clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1)

                        ' subOvrPageFormat reads pri_intKey1Now to decide which groups the next
                        ' page lays out, so it is set before the new page is started.
                        pri_intKey1Now = intKey1
                        '2010.05.08 改頁時は1行ずれる問題修正
                        Call subNewPage("Sheet1")

                        ' All grouping state starts over, so the first row of the new page opens a
                        ' new group and day.
                        intKey1Now = -1
                        intKey2Now = -1
                        intEdaNow = -1

                        strYmdNow = ""
                        intKonOut = 0
                        intKeyKon = 0
                        intRow_Offset = 0
                    End If
                    If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then
                        '種類ごと
                        '食種	時間区分
                        strHeader = intShokukbnNew & ":" & strShokushuNm
                    Else
                        '料理ごと
                        '時間区分	食種
                        strHeader = "時間区分" & ":" & strTimekbnNmJ
                    End If
                    ' The page header shows the first-level key: the meal type number and name, or
                    ' the time slot's formal name.
                    Call subDataItemSet(pro_intCol_h_Key, pro_row_start_h + 2, strHeader, False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)
                End If

                '2014.1.20 料理以下のグループ項目が以前と異なると毎回改行となる事象を発見修正
                If intKey2 <> intKey2Now Or intEdaNew <> intEdaNow Or strYmd <> strYmdNow Then
                    ' Nothing is buffered before the first row, so there is nothing to write then.
                    If strYmdNow <> "" Then
                        '2014.02.20今回新規行で出力されているデータがある時のみ集計する
                        Call subOutputDataMeisai(intCol_st, pro_intRowCnt, strRyo, intRyoSks, intRyoSksSetFlg, intKonOut, blnKonSu_Out)
                    End If

                    ' Buffers restart with one slot; ReDim Preserve below grows them one dish at a
                    ' time.
                    intRyoNo = 0
                    ReDim strRyo(intRyoNo)
                    ReDim intRyoSks(intRyoNo)
                    ReDim intRyoSksSetFlg(intRyoNo)

                    If intKey2 <> intKey2Now Or intEdaNew <> intEdaNow Then

                        ' The group's first row is the start row plus the heights of the groups
                        ' already written on this page.
                        pro_intRowCnt = Me.fncGetRowStart() + intRow_Offset

                        If intKey2 <> intKey2Now Then
                            If intKey2Now <> -1 Then
                                ' Draws a border above each new second-key group except the first
                                ' on the page.
                                Me.subSetLineTop(1, 1, pro_intRowCnt, BorderStyle.ThinHorizontal, xlColor.RGB_BLACK, True)
                            End If

                            If pro_srtCdtn.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1 Then
                                strHeader = strTimekbnRyakusyou
                                Call subDataItemSet(c_list_col.col_1, pro_intRowCnt + intRyoRowAdd, strHeader, False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)
                            Else
                                ' The meal-type name is written down column 1 one character per
                                ' row over 20 rows; padded blank positions clear the cell so no
                                ' text from the template or an earlier write remains.
                                strHeader = strShokushuNm.PadRight(intRyoNameColAdd)
                                intStrLen = strHeader.Length
                                strMoji = ""
                                For intKon_Row_CntFor As Integer = 0 To intStrLen - 1
                                    intRow = intKon_Row_CntFor
                                    strMoji = strHeader.Substring(intKon_Row_CntFor, 1)
                                    If strMoji.Trim.Length = 0 Then
                                        Call subDataClear(c_list_col.col_1, pro_intRowCnt + intRow, _
                                                          c_list_col.col_1, pro_intRowCnt + intRow)
                                    Else
                                        Call subDataItemSet(c_list_col.col_1, pro_intRowCnt + intRow, strMoji, False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)
                                    End If
                                Next
                            End If
                        End If

                        ' Branch 0 is shown as "基本", others by their branch name, written down
                        ' column 2 from the second row of the group.
                        strHeader = CStr(IIf(intEdaNew = 0, "基本", dtrKon("献立枝番名").ToString))
                        For intStrAdd As Integer = 0 To strHeader.Length - 1
                            intRow = intRyoRowAdd + intStrAdd
                            Call subDataItemSet(c_list_col.sel, pro_intRowCnt + intRow, strHeader.Substring(intStrAdd, 1), False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)
                        Next

                        intKeyKon += 1
                        ' Indexing a SortedList throws when the key is absent, so every group here
                        ' must have been counted for this page by fncGetOutputCount.
                        strKey = String.Format(strKey_Cmp, strHyoujiNo, strHyoujiNoNew, intEdaNew.ToString())
                        If pri_lstRyoRowCnt(strKey) > pri_intRowMax Then
                            intRyoCntAddPage = pri_lstRyoRowCnt(strKey)
                        Else
                            intRyoCntAddPage = pri_intRowMax
                        End If

                        ' The next group starts after this group's height, taking at least
                        ' pri_intRowMax rows to match subOvrPageFormat.
                        intRow_Offset += intRyoCntAddPage
                    End If

                    ' Day column from the date map; example: day index 3 gives 3 + 2 × 6 = 15.
                    intCol_st = c_list_col.ryo + ((Integer.Parse(pri_lstColIdx.Item(strYmd))) - 1) * c_list_col.sks_span

                End If

                ' Dish name, count and flag share one index, so the three arrays always have the
                ' same length.
                ReDim Preserve strRyo(intRyoNo)
                strRyo(intRyoNo) = dtrKon("料理名").ToString

                ReDim Preserve intRyoSks(intRyoNo)
                ReDim Preserve intRyoSksSetFlg(intRyoNo)

                intRyoSks(intRyoNo) = intKonSu
                intRyoSksSetFlg(intRyoNo) = intKeijoFlg

                intRyoNo += 1

                intKey1Now = intKey1
                intKey2Now = intKey2
                intEdaNow = intEdaNew
                strYmdNow = strYmd

                ' Each row overwrites the pending meal count, so the day is written with the value
                ' found for its last row.
                intKonOut = intKonOut_Ipputaii

                ' When the progress count-up returns False the method ends here, and nothing after
                ' the loop runs.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            ' The last buffered day and the last page are written only here, after the loop.
            If strYmdNow <> "" Then
                '2014.02.20今回新規行で出力されているデータがある時のみ集計する
                Call subOutputDataMeisai(intCol_st, pro_intRowCnt, strRyo, intRyoSks, intRyoSksSetFlg, intKonOut, blnKonSu_Out)
            End If

            Call subPageEndProc(intKeyKon, intRow_Offset, pro_srtCdtn.gmn_prt_no <> clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subOutputDataMeisai(ByVal prm_col_idx As Integer, _
    ByVal prm_row_idx As Integer, _
                                    ByVal prm_strRyoNm() As String, _
                                    ByVal prm_intRyoSks() As Integer, _
                                    ByVal prm_intRyoSksSetFlg() As Integer, _
                                    ByVal prm_intKonSks As Integer, _
                                    ByVal prm_blnOutKonSks As Boolean)

        Try
            Dim intRow_Idx As Integer
            Dim intCol_Idx As Integer

            intCol_Idx = prm_col_idx
            intRow_Idx = prm_row_idx

            ' In shokusyu mode the meal count takes the group's first row and the dishes start one
            ' row lower. Example: column 15, row 20 puts the count at (15, 20) and "食" at (20,
            ' 20), dish names from (15, 21) down and their counts from (20, 21) down.
            If prm_blnOutKonSks Then
                Call Me.subDataItemSetKonSks(intCol_Idx, intRow_Idx, prm_intKonSks)
                intRow_Idx += 1
            End If
            ' Dish names fill one row each down the day's first column.
            Call Me.subDataItemSetRyoNmAll(intCol_Idx, intRow_Idx, prm_strRyoNm)

            '２０１５．８．２５　料理の献立行の下に行追加された時に、献立枝番が表示されるよう修正
            Call Me.subDataItemSetRyoSksAll(intCol_Idx + c_list.col_add_shoku, intRow_Idx, prm_intRyoSks, prm_intRyoSksSetFlg)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subDataItemSetKonSks(ByVal prm_col_idx As Integer, _
                                ByVal prm_row_idx As Integer, _
                                ByVal prm_intKonSks As Integer)

        Try
            Dim intRow_Idx As Integer
            Dim intCol_Idx As Integer

            intCol_Idx = prm_col_idx
            intRow_Idx = prm_row_idx

            ' The number goes in the day's first column and the "食" marker in the count column 5
            ' to the right.
            Call Me.subDataItemSet(intCol_Idx, intRow_Idx, prm_intKonSks, xlColor.RGB_WHITE)
            Call Me.subDataItemSet(intCol_Idx + c_list.col_add_shoku, intRow_Idx, "食", False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subDataItemSetRyoNmAll(ByVal prm_col_idx As Integer, _
                                        ByVal prm_row_idx As Integer, _
                                        ByVal prm_strRyoNm() As String)

        Try
            Dim intRow_Idx As Integer
            Dim intCol_Idx As Integer

            intCol_Idx = prm_col_idx
            intRow_Idx = prm_row_idx

            '配列が存在しない場合
            If IsNothing(prm_strRyoNm) Then

                Exit Sub
            End If

            If prm_strRyoNm.Length = 0 Then
                Exit Sub
            End If

            ' Names are written on consecutive rows, one per dish.
            For intRow As Integer = 0 To prm_strRyoNm.Length - 1
                Call subDataItemSet(intCol_Idx, intRow_Idx, prm_strRyoNm(intRow), False, xlColor.RGB_WHITE, xlColor.RGB_WHITE)
                intRow_Idx += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subDataItemSetRyoSksAll(ByVal prm_col_idx As Integer, _
                                        ByVal prm_row_idx As Integer, _
                                        ByVal prm_intRyoSks() As Integer, _
                                        ByVal prm_intRyoSksSetFlg() As Integer)

        Try
            Dim intRow_Idx As Integer
            Dim intCol_Idx As Integer

            intCol_Idx = prm_col_idx
            intRow_Idx = prm_row_idx

            '配列が存在しない場合
            If IsNothing(prm_intRyoSks) Then

                Exit Sub
            End If

            If prm_intRyoSks.Length = 0 Then
                Exit Sub
            End If

            For intRow As Integer = 0 To prm_intRyoSks.Length - 1
                ' In ryouri mode every count is written; in other modes only counts whose
                ' 料理毎食数設定フラグ is 1 are written, though the row still advances so counts stay beside
                ' their names.
                If pro_e_SisetuKijunSsu = clsEnum.e_kijun_shokusuu.ryouri Then
                    Call subDataItemSet(intCol_Idx, intRow_Idx, prm_intRyoSks(intRow), xlColor.RGB_WHITE)
                Else
                    If prm_intRyoSksSetFlg(intRow) = 1 Then
                        Call subDataItemSet(intCol_Idx, intRow_Idx, prm_intRyoSks(intRow), xlColor.RGB_WHITE)
                    End If
                End If
                intRow_Idx += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subPageEndProc(ByVal prm_intOutputCnt As Integer, _
                                 ByVal prm_intOutputCntRow As Integer, _
                                Optional ByVal prm_row_del As Boolean = False)

        Try
            '処理中の改頁までの行数
            Dim intNew_Row_Cnt_Page As Integer = 0
            Dim intStart_Row_Page As Integer = 0
            '処理中献立日までの行数
            Dim intStart_Row_Ymd As Integer = 0

            Dim intDeleteStartRow As Integer
            Dim intDeleteEndRow As Integer

            ' With fewer than six groups the table ends early; the row after the written groups
            ' gets a top border. Example: row start 6 and 16 rows used give row 22.
            If prm_intOutputCnt < c_list.page_kon_max Then

                pro_intRowCnt = Me.fncGetRowStart() + prm_intOutputCntRow

                '罫線
                Call subSetLineTop(1, 1, pro_intRowCnt, BorderStyle.ThinHorizontal, xlColor.RGB_BLACK, True)


            End If

            ' prm_row_del is True only when gmn_prt_no is not p_hRyobetuShokusuuList1.
            If prm_row_del Then
                If prm_intOutputCnt < c_list.page_kon_max Then
                    ' The deletion starts one row below the end row: the row set just above when
                    ' there are fewer than six groups, otherwise six plus the rows used, plus one.
                    intDeleteStartRow = pro_intRowCnt + 1
                Else
                    intDeleteStartRow = prm_intOutputCntRow + c_list.row_start_item + 1
                End If
                ' Each deletion covers 21 rows from the start row.
                intDeleteEndRow = intDeleteStartRow + 20

                '２０１３．３．３　削除範囲をクリア
                Call subDataClear(1, intDeleteStartRow - 1, 1, intDeleteStartRow - 1)

                Call subRowDelete(intDeleteStartRow, intDeleteEndRow)

            End If

            ' The page height is 42 or 36 rows by mode, compared with the rows actually used; 44
            ' is the column count that subNewPageLineRyoSks1 uses for borders and header copies.
            intStart_Row_Page = pri_intPageRowMax
            intNew_Row_Cnt_Page = 44  '２０１３．２．１４　料理ごと種類頁で数量入力どんな形でも必須となった為
            intStart_Row_Ymd = prm_intOutputCntRow

            Call Me.subNewPageLineRyoSks1(c_list.row_start_header_m, intNew_Row_Cnt_Page, intStart_Row_Page, intStart_Row_Ymd, 0, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subNewPageLineRyoSks1(ByVal prm_intHeaderRowCnt As Integer, ByVal prm_intMaxColCnt As Integer, ByVal prm_intMaxRowCnt As Integer, ByVal prm_intTotalRowCnt As Integer, Optional ByVal prm_intFooterRowCnt As Integer = 0, Optional ByVal prm_blnHeadCopy As Boolean = False)
        Try
            Dim intRowOffset As Integer
            Dim intPageMaxRowCnt As Integer
            Dim intPageTotalRowCnt As Integer
            Dim intPageNext As Integer
            '枠線用セル
            Dim cellFormat As AdvanceSoftware.VBReport7.CellFormat

            ' Output that fits in one page height needs no page breaks.
            If prm_intTotalRowCnt <= prm_intMaxRowCnt Then
                '２．２．２　単一頁
                '指定の行数以下で罫線設定して終了
                Exit Sub
            End If

            intPageMaxRowCnt = prm_intMaxRowCnt + prm_intFooterRowCnt
            intPageTotalRowCnt = prm_intTotalRowCnt + prm_intFooterRowCnt

            ' intPageNext is the number of break rows after the first page, taken from the Double
            ' quotient rounded by fncHasuShori in kirisute mode.
            intPageNext = Convert.ToInt32(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, intPageTotalRowCnt / intPageMaxRowCnt, 0))

            ' An exact multiple would put a break right after the last row, so one is dropped;
            ' example: 84 rows with 42 per page give 2, minus 1, so one break.
            If intPageTotalRowCnt Mod intPageMaxRowCnt = 0 Then
                intPageNext -= 1
            End If

            For intPage As Integer = 1 To intPageNext
                '２．２．２．１　改頁コードへ現在行へ移動

                '２．２．２．２　頁情報の出力（頁は自動なので出力不要

                '２．２．２．３　罫線出力
                If pro_srtCdtn.PrintKind = clsEnum.e_print_kind.preview Then
                    ' In preview each earlier page gets its own copied header, so pages are header
                    ' rows taller; example with 42 rows and a 5-row header: page 1 breaks at row
                    ' 48, page 2 at row 95, and in print (second formula) at rows 48 and 90.
                    intRowOffset = intPage * (intPageMaxRowCnt + prm_intHeaderRowCnt) + 1
                Else
                    intRowOffset = intPage * intPageMaxRowCnt + prm_intHeaderRowCnt + 1
                End If
                '改頁
                Me.fncGetCellObj(1, intRowOffset).Break = True
                '罫線
                If pro_srtCdtn.PrintKind = clsEnum.e_print_kind.preview Or _
                    pro_srtCdtn.PrintKind = clsEnum.e_print_kind.print Then
                    ' Closes the finished page with a bottom border on its last row, across the
                    ' given column count.
                    Call Me.subSetLineBottom(1, prm_intMaxColCnt, intRowOffset - 1, BorderStyle.ThinHorizontal, xlColor.RGB_BLACK, False)
                End If
                '２．２．２．４　ヘッダー部分コピー
                If pro_srtCdtn.PrintKind = clsEnum.e_print_kind.preview Or _
                        prm_blnHeadCopy Then

                    ' Rows 5 down to 1 are passed one by one to subRowInsertCopied at the same
                    ' break row, then the header cells are copied and pasted there.
                    For intRowNow As Integer = prm_intHeaderRowCnt To 1 Step -1
                        Call Me.subRowInsertCopied(intRowNow, intRowOffset)
                    Next

                    Call Me.subDataCopy(1, 1, prm_intMaxColCnt, prm_intHeaderRowCnt)
                    Call Me.subDataPaste(1, intRowOffset)

                    ' The stamp cells are set relative to the row just above the copied header.
                    Call subHeaderOuinSet(intRowOffset - 1)

                End If

            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '2015.9.24 項目追加でカラム名が合わず発生するエラーの為修正 ここまで-


    Protected Overridable Function fncGetKonRowSpan() As Integer
        Try

            ' The block height is pri_intRowMax, so it stays 0 until fncOvrInitBefore has set 7 or
            ' 6.
            Return pri_intRowMax
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Row count per group for the current page, keyed "display1-display2-branch" and enumerated in
    ''' sorted key order; written by fncGetOutputCount.
    ''' </summary>
    Private pri_lstRyoRowCnt As SortedList(Of String, Integer)
    ''' <summary>
    ''' Group count of the latest fncGetOutputCount call.
    ''' </summary>
    Private pri_intOutputCnt As Integer
    ''' <summary>
    ''' First-level key of the page being built: the first group's key after fncOvrInitBefore, then
    ''' the key of each new page.
    ''' </summary>
    Private pri_intKey1Now As Integer
    ''' <summary>
    ''' Group height, 7 in shokusyu mode and 6 otherwise.
    ''' </summary>
    Private pri_intRowMax As Integer
    ''' <summary>
    ''' Rows per page used for page breaks: 42 in shokusyu mode and 36 otherwise.
    ''' </summary>
    Private pri_intPageRowMax As Integer

#End Region


End Class
