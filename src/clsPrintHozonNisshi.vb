' Prints a list of dish names from the planned-menu table, filtered by facility, branch number and
' date range. subSetCondition must be called first because fncOvrGetDataTable and
' subOvrHeadItemSet both read the stored conditions. subOvrDataSet writes one dish per row in
' column 4. It fills in month, day and weekday only when 献立日 changes, and the month only when the
' year-month part changes. It draws a top border between dates. Before any row is written,
' subPageFormat inserts copies of a template row so that more than 83 records fit.
Imports ComCalLib.clsShard

Public Class clsPrintHozonNisshi
    Inherits clsBasePrint

    '列数定義
    Private Enum c_List

        '行数（ヘッダー）
        row_start_header = 1

        '行数（明細）
        row_start_item = 7


        row_max = 83
        ''' <summary>
        ''' col_max is the last column that the closing border at the end of subOvrDataSet spans, so
        ''' that border runs from column 1 to column 12.
        ''' </summary>
        col_max = 12
    End Enum

    '明細部　列位置定義
    Protected Enum c_List_col
        '日付（月）
        date_m = 1

        '日付（日）
        date_d = 2

        '日付（曜日）
        date_w = 3

        '料理名（日付変わるまで同じ場合はオフ）
        ryo_nm = 4
    End Enum

    '抽出条件 格納用構造体 
    Private Structure srtCdtn
        '施設
        Dim srtSchool As CdtnSub_No

        '枝番
        Dim srtEda As CdtnSub_No

        '範囲日付
        Dim srtDate As CdtnSub_RangeDt
    End Structure

    ''' <summary>
    ''' Filled only by subSetCondition; if it is never called, the query and header use the
    ''' structure's default number and text values.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    '-------------------------------------------------------------------------------
    '　機能：コンストラクタ
    '　引数：frmBasePrintOrg フォームインスタンス
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：設定された抽出条件をクラス変数に格納する
    '　引数：施設、枝番、範囲日付
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String)

        '抽出条件の設定
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：データ取得前に処理したいことがあればここに記述する
    '　　　 行数・列数などの判断でvoid返したりしたい場合はここで判断すること
    '　　　 falseを返却すると処理中止
    '　引数：なし
    '　戻値：Boolean   【 True.実行継続 / False.実行中止 】
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Moves detail output to row 7; subOvrDataSet and subPageFormat measure their
            ' positions from fncGetRowStart, so this has to run before them.
            subSetRowStart(c_List.row_start_item)

            Return True

        Catch exThrow As ThrowException
            ' A ThrowException raised further down gets this class and method appended to its
            ' route and is rethrown as-is; any other exception is wrapped in a new ThrowException
            ' that records the same location.
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　機能：データ抽出処理をオーバーライドする
    '　引数：なし
    '　戻値：DataTable
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            ' The WHERE clause comes from table T_献立予定料理 and the stored facility, branch and date
            ' range, and no order clause is passed. subOvrDataSet prints a date only when 献立日
            ' changes, so rows of one date need to arrive next to each other.
            Dim strSql As String = ""

            '抽出条件WHERE句取得
            strSql = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定料理", pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, _
                                         pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            'SQL発行
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", strSql)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　機能：ヘッダー項目設定処理をオーバーライドする
    '　引数：なし
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            ' intCtr holds the header row: the title goes on row 1 at column 5, the date range on
            ' row 2 at column 1, and the branch name, facility name and print date on row 3 at
            ' columns 1, 9 and 12.
            Dim intCtr As Integer = 1

            'タイトル
            subHeadItemSetTitle(5, intCtr)

            intCtr = 2

            '範囲日付
            Dim strConDate As String = fncGetYmdJp(pri_srtCdtn.srtDate, False, False)
            subHeadItemSetItem(1, intCtr, strConDate)

            intCtr = 3
            '枝
            subHeadItemSetItem(1, intCtr, pri_srtCdtn.srtEda.strNm)

            '施設
            subHeadItemSetItem(9, intCtr, pri_srtCdtn.srtSchool.strNm)

            '印刷日
            subHeadItemSetPrintDate(12, intCtr)

            '応援
            subHeadItemSetOuin_S(9, 1)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：明細項目設定処理をオーバーライドする
    '　引数：DataTable   データテーブル
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            ' strLASTKONDATE starts blank, so the first record always counts as a new date and
            ' writes its month.
            Dim strKONDATE As String = ""
            Dim strLASTKONDATE As String = ""

            '明細行初期値はプロパティを使用するので初期化不要
            '※明示的に初期化したい場合はここに記述する

            '改ページ処理
            subPageFormat()

            'データ作成
            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                'データ行設定
                Dim J As DataRow = prm_dt.Rows(ii)

                '-----------------------------------------
                '　検索項目を変数へ設定
                '-----------------------------------------
                '献立日
                strKONDATE = J.Item("献立日").ToString

                '前の献立日と異なっていたら日付を出力
                If strKONDATE <> strLASTKONDATE Then
                    ' intCntDntMdr is the first column of the separator border. It stays 2 while
                    ' the month is unchanged, so the line skips the empty month cell. It drops to
                    ' 1 when a new month is printed, so the line also covers column 1.
                    Dim intCntDntMdr As Integer = 2
                    Dim strLastMonth As String = ""

                    ' For the first date there is no previous month, so strLastMonth stays blank
                    ' and the comparison below always differs.
                    If strLASTKONDATE <> "" Then
                        strLastMonth = strLASTKONDATE.Substring(0, 6)
                    End If
                    ' 献立日 is read as yyyyMMdd: characters 0 to 5 are year and month, 4 to 5 the
                    ' month, and 6 to 7 the day. Integer.Parse drops the leading zero, so "05"
                    ' prints as 5. A value shorter than 8 characters throws, and the exception is
                    ' wrapped below.
                    If strKONDATE.Substring(0, 6) <> strLastMonth Then
                        '月
                        Dim intMon As Integer = Integer.Parse(strKONDATE.Substring(4, 2))
                        subDataItemSet(c_List_col.date_m, pro_intRowCnt, intMon)
                        intCntDntMdr = 1
                    End If

                    '日
                    Dim intDay As Integer = Integer.Parse(strKONDATE.Substring(6, 2))
                    subDataItemSet(c_List_col.date_d, pro_intRowCnt, intDay)

                    '曜日
                    Dim dtDate As Date = Date.ParseExact(strKONDATE, "yyyyMMdd", Nothing)
                    Dim strWeekNM As String = pro_clsDate.fncGetYoubiName(dtDate, clsEnum.e_week_fmt.str1)
                    ' After the weekday, every new date except one on the first detail row gets a
                    ' top border from column intCntDntMdr to 12, which separates it from the
                    ' previous date's dishes.
                    subDataItemSet(c_List_col.date_w, pro_intRowCnt, strWeekNM)

                    '罫線を入れる
                    If pro_intRowCnt <> fncGetRowStart() Then

                        '（月）
                        subSetLineTop(intCntDntMdr, 12, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.None, , True)

                    End If

                    '今の献立日を保持
                    strLASTKONDATE = strKONDATE

                End If

                '料理名
                Dim strTitle As String = J.Item("料理名").ToString
                ' The dish name is written on every row; later rows of the same date leave the
                ' date columns blank. If the progress bar reports cancellation, the method returns
                ' right away and writes neither the remaining rows nor the closing border.
                subDataItemSet(c_List_col.ryo_nm, pro_intRowCnt, strTitle)

                '次の行
                pro_intRowCnt = pro_intRowCnt + 1

                'プログレスバーを進める場合はこのメソッドを呼ぶだけでＯＫ
                If fncPrgrsBarCountUp() = False Then
                    'キャンセルされたら処理を中断する
                    Return
                End If
            Next

            '最終行罫線
            If pro_intRowCnt - fncGetRowStart() < 84 Then
                ' The closing border sits on top of the first unused row. For example, if the
                ' count ends 10 rows past fncGetRowStart, then 10 < 84 and the line is drawn; at
                ' 84 or more it is skipped.
                subSetLineTop(1, c_List.col_max, pro_intRowCnt)
            End If

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#Region " 改ページ処理 "

    'ページ設定
    '-------------------------------------------------------------------------------
    '　機能：印刷結果のページ設定を行う
    '　引数：
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub subPageFormat()
        ' Grows the detail area before any value is written, using the record count from
        ' fncGetDataCnt. Up to 83 records need no change.
        Try
            'ページ毎明細数上限84から（ヘッダー行１行目）行以降行を挿入する
            If fncGetDataCnt() > 83 Then
                Dim ii As Integer
                ' Each pass inserts one copy of the second detail row below it. With 90 records
                ' the loop runs from 84 to 90, which is 7 insertions. Copying downward keeps the
                ' borders of the first row intact.
                For ii = 84 To fncGetDataCnt()
                    '選択行と下に１行コピー挿入
                    '選択行先頭行の罫線は初期化するので正しく設定すること
                    '挿入形式は下にないと罫線が変になるので注意
                    subRowInsertCopied(1 + fncGetRowStart(), 2 + fncGetRowStart())
                Next
            End If


        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

End Class
