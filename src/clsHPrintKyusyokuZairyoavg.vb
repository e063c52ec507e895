''' <summary>
''' Prints a per-day ingredient cost table for one facility, menu branch and period, split into the
''' selected food type, residents of other food types, and staff, followed by total, consumption
''' tax, grand total and per-day average rows. subSetCondition fills pro_srtCdtn, which every later
''' step reads. The clsBasePrint overrides do the work: fncOvrInitBefore loads the resident category
''' master, fncOvrGetDataTable fetches the food rows sorted by date and type, subOvrHeadItemSet
''' writes the header, and subOvrDataSet merges the calendar with the data, one sheet row per day.
''' Daily sums collect in pri_decDayTot and pri_decDayZei, and subOutputData rolls them into
''' pri_decKknTot and pri_decKknZei. subOutputDataTotal turns those period arrays into the footer
''' rows.
''' </summary>
Public Class clsHPrintKyusyokuZairyoavg

    Inherits clsBasePrint

    '----------------------------------------------------------------
    'メンバー定数の宣言
    '----------------------------------------------------------------
    Protected pro_clsHPrintFunc As clsHPrintFunc

    Private pri_NyusyoshaColumn As Integer = 5           '入所者区分
    ''' <summary>
    ''' Counts only the calendar days that had at least one data row. subOvrDataSet resets it, and
    ''' subOutputDataTotal divides every average by it. Days written by subOutputDataZero are not
    ''' counted, so blank days do not lower the averages.
    ''' </summary>
    Private pri_KondateDateCnt As Integer = 0            '献立日数

    ''' <summary>
    ''' Written below the list by subOutputDataTotal, and only when fncGetSisetuKijunSsu returns the
    ''' shokusyu basis for the facility.
    ''' </summary>
    Private Const pri_conZaiavgRyoShokuComment As String = "※平均金額には、料理毎に設定された食数は加味されません"


    Protected Enum c_data_kbn As Integer  'データ区分
        head = 1
    End Enum

    ''' <summary>
    ''' Sheet layout numbers. Data rows start at row 7. subPageFormat inserts rows once more than 48
    ''' list rows are needed. The footer takes five rows, or six when the two tax rates differ.
    ''' Column 9 is passed to subNewPageLine as the last column.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1              'ヘッダーデータの開始行
        col_start_header_m = 6
        row_start_item = 7              'データの開始行
        row_max = 54                    'データの最大開始行（一覧の最大行）
        row_max_m = 48                  'データの最大開始行（一覧の最大行）
        col_max = 9                    'データの最大列数（一覧の最後の列）
        row_fotter = 5                   'フッターの行数
    End Enum

    ''' <summary>
    ''' Header columns. Some share a number because they are written on different header rows:
    ''' facility on row 2 and the period on row 3, both in column 1.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 3                           'タイトル
        shisetsu = 1                           '施設名
        kondate_kikan = 1                           '献立期間
        syokusyu = 2                           '食種
        syubetu = 4                           '種別
        eda = 5                           '枝
        print_date = 9                           '印刷日時
        ouin = 6                           '押印欄
    End Enum

    ''' <summary>
    ''' One slot per resident category, filled in master row order. Index 0 to 4 matches the usage
    ''' columns 使用量集計1 to 5. When flg is True, that column's amount goes to the staff bucket instead
    ''' of a resident bucket.
    ''' </summary>
    Private pri_nyusyosya(4) As srtNyusyosya              '入所者区分
    ''' <summary>
    ''' Indexed like c_sum_kbn: 0 staff, 1 residents of other food types, 2 residents of the
    ''' selected food type. Filled per data row in subOvrDataSet and zeroed after each day is
    ''' written.
    ''' </summary>
    Private pri_decDayTot(2) As Decimal             '日単位の入所者・入所者以外別食数
    ''' <summary>
    ''' The first index is the row's 消費税率区分 (0 to 2) and the second is the same bucket as
    ''' pri_decDayTot. Only rows with 課税区分 0 are added, and only rate kinds 1 and 2 are carried on
    ''' into the period array.
    ''' </summary>
    Private pri_decDayZei(2, 2) As Decimal          '日単位の入所者・入所者以外別食数
    ''' <summary>
    ''' Period sums of the day values after subOutputData has averaged them. The 合計 and 平均(税抜)
    ''' footer rows read these.
    ''' </summary>
    Private pri_decKknTot(2) As Decimal             '献立期間の入所者・入所者以外別食数
    ''' <summary>
    ''' Period taxable bases by tax rate kind and bucket. Each day's base is divided by that day's
    ''' food-type counts before it is added. The consumption tax rows are computed from these.
    ''' </summary>
    Private pri_decKknZei(2, 2) As Decimal          '献立期間の入所者・入所者以外別食数

    ''' <summary>
    ''' Names the bucket indexes that the total arrays use as literals: 0 staff, 1 other types, 2
    ''' selected type.
    ''' </summary>
    Protected Enum c_sum_kbn As Integer
        syokuin = 0
        nyu_siteigai = 1
        nyu_sitei = 2
    End Enum

    ''' <summary>
    ''' Column numbers of each list row. Column goukei (6) also receives the tax, grand total and
    ''' tax-inclusive average values in the footer.
    ''' </summary>
    Private Enum c_list_col As Integer                'テーブルの列
        kondate_date = 1                            '献立日
        syokushu = 2                                '食種
        sonota = 3                                  'その他
        nyushosha_kei = 4
        shokuin = 5
        goukei = 6                                  '合計金額
        bikou = 8                                   '備考
    End Enum

    ''' <summary>
    ''' Chooses the output shape of fncConvDateFormat: kikan for the header's period range,
    ''' kondateDate for the date cell of each list row.
    ''' </summary>
    Protected Enum pro_DateFormat As Integer
        kikan = 0
        kondateDate = 1
    End Enum

    ''' <summary>
    '''検索項目(変数）
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No              '施設番号
        Dim srtShokusyu As clsBasePrint.CdtnSub_No              '食種名
        Dim srtEda As clsBasePrint.CdtnSub_No                   '枝番
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt             '日付範囲
        Dim intKonKind As clsEnum.e_kon_kind                      '献立区分
        Dim strKonKindNm As String                              '献立区分名称
    End Structure
    ''' <summary>
    ''' Filled only by subSetCondition. The query, header, tax and note steps all read it, so it has
    ''' to be set before printing starts.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' 入所者区分を保持する構造体
    ''' </summary>
    Private Structure srtNyusyosya
        Dim kbn As Integer  '区分
        Dim flg As Boolean  'フラグ
    End Structure

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">メイン画面のフォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        Me.pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' 検索条件をセットする
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名称</param>
    ''' <param name="prm_intShokushuNo">食種番号</param>
    ''' <param name="prm_strShokushuNm">食種名称</param>
    ''' <param name="prm_intKondateEda">献立枝番</param>
    ''' <param name="prm_strKondateEda">献立枝番名称</param>
    ''' <param name="prm_strDateS">献立期間開始</param>
    ''' <param name="prm_strDateE">献立期間終了</param>
    ''' <param name="prm_intKonKind">献立区分</param>
    ''' <param name="prm_strKonKindNm">献立区分名称</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                               ByVal prm_strShisetsuNm As String, _
                               ByVal prm_intShokushuNo As Integer, _
                               ByVal prm_strShokushuNm As String, _
                               ByVal prm_intKondateEda As Integer, _
                               ByVal prm_strKondateEda As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intKonKind As Integer, _
                               ByVal prm_strKonKindNm As String)

        ' Values are stored unchecked. The date strings are later cut at fixed offsets and
        ' compared as text, so they must be eight-digit year-month-day strings.
        Me.pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        Me.pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        Me.pro_srtCdtn.srtShokusyu.intNo = prm_intShokushuNo
        Me.pro_srtCdtn.srtShokusyu.strNm = prm_strShokushuNm

        Me.pro_srtCdtn.srtEda.intNo = prm_intKondateEda
        Me.pro_srtCdtn.srtEda.strNm = prm_strKondateEda

        Me.pro_srtCdtn.srtDate.strS = prm_strDateS
        Me.pro_srtCdtn.srtDate.strE = prm_strDateE

        ' The menu kind selects both the table name part taken from pro_strKonKind and the data
        ' kind in fncOvrGetDataTable.
        Me.pro_srtCdtn.intKonKind = prm_intKonKind
        Me.pro_srtCdtn.strKonKindNm = prm_strKonKindNm

    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' The write position is reset to row 7 before the resident category master is read.
        ' subOvrDataSet later takes its first row from fncGetRowStart.
        Try
            '----------------------------------------------------------------
            '初期処理
            '----------------------------------------------------------------
            '開始行数を戻す
            Call Me.subSetRowStart(c_list.row_start_item)

            ' Each master row fills the slot with the same index. The array has five slots, so a
            ' sixth row raises an index error, which the catch wraps. Slots with no master row
            ' keep kbn 0 and flg False and are still read later, so their usage columns count as
            ' resident amounts.
            Using dt As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya, "", "", "", "", "")

                For i As Integer = 0 To dt.Rows.Count - 1

                    Dim dr As DataRow = dt.Rows(i)
                    ' Both parses throw on DBNull. The staff flag value must convert to the text
                    ' True or False for Boolean.Parse to accept it.
                    Me.pri_nyusyosya(i).kbn = Integer.Parse(dr("入所者区分"))
                    Me.pri_nyusyosya(i).flg = Boolean.Parse(dr("職員フラグ"))
                Next
            End Using

            Return True

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データーテーブルを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Every menu kind other than jisseki uses the p_Print132_yti data kind.
        Try

            '----------------------------------------------------------------
            'データテーブルを返す
            '----------------------------------------------------------------
            '献立区分
            Dim enmDataKind As clsEnum.e_data_kind = IIf(Me.pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print132_jsk, clsEnum.e_data_kind.p_Print132_yti)

            '----------------
            '条件
            '----------------
            Dim strTable As String = "T_献立" & Me.pro_strKonKind(Me.pro_srtCdtn.intKonKind) & "食品"
            ' Facility and branch numbers are inserted as bare integers. The dates are quoted
            ' text, so BETWEEN compares them as strings and includes both end dates. The food type
            ' number is not part of this text; it is passed separately as the fifth argument of
            ' fncGetTblData.
            Dim strSQLWhere As String = ""
            '施設
            strSQLWhere &= String.Format(" {0}.施設番号 = {1} ", strTable, Me.pro_srtCdtn.srtShisetsu.intNo)
            '献立枝番
            strSQLWhere &= String.Format(" AND {0}.献立枝番 = {1} ", strTable, Me.pro_srtCdtn.srtEda.intNo)
            '献立期間
            strSQLWhere &= String.Format(" AND {0}.献立日 BETWEEN '{1}' AND '{2}' ", strTable, Me.pro_srtCdtn.srtDate.strS, Me.pro_srtCdtn.srtDate.strE)

            '----------------
            'ORDER BY 句の設定
            '----------------
            Dim strSQLOrder As String = ""

            '----------------
            '食種の設定
            '----------------
            Dim strShokshu As String = Me.pro_srtCdtn.srtShokusyu.intNo.ToString

            '----------------
            'データテーブル取得・ソート・返し
            '----------------
            Dim dv As DataView = _
                    New DataView(Me.pro_clsDb.fncGetTblData(enmDataKind, "", strSQLWhere, "", strShokshu, ""))
            '献立日,食種でソート
            dv.Sort = "献立日, 食種"

            ' The sort is required by subOvrDataSet. It merges rows with the calendar in ascending
            ' date order and reads all rows of one date as one consecutive block. ToTable returns
            ' a new table in that sorted order.
            Return dv.ToTable

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Header layout: row 1 holds the title and the seal box, row 2 the facility, and row 3 the
        ' period, kind name, branch name and print date. Row 6 holds the food type name.
        Try

            '----------------------------------------------------------------
            'ヘッダーの設定
            '----------------------------------------------------------------
            Dim intDatarow As Integer = 0       'データの行数

            '行タイトル
            intDatarow = 1
            Me.subHeadItemSetTitle(c_header_col.title, intDatarow, "")

            '押印欄
            Call Me.subHeadItemSetOuin_S(c_header_col.ouin, intDatarow, 0, 0)

            '施設
            intDatarow += 1
            Me.subHeadItemSetItem(c_header_col.shisetsu, intDatarow, Me.pro_srtCdtn.srtShisetsu.strNm)

            '献立期間
            intDatarow += 1
            ' The period is formatted from the stored start and end strings, e.g. 2 digits of
            ' month 04 become 4月.
            Me.subHeadItemSetItem(c_header_col.kondate_kikan, intDatarow, Me.fncConvDateFormat(pro_DateFormat.kikan, Me.pro_srtCdtn.srtDate.strS, Me.pro_srtCdtn.srtDate.strE))

            '献立区分名称
            Me.subHeadItemSetItem(c_header_col.syubetu, intDatarow, Me.pro_srtCdtn.strKonKindNm)

            '献立表の枝番
            Me.subHeadItemSetItem(c_header_col.eda, intDatarow, Me.pro_srtCdtn.srtEda.strNm)

            '印刷日時
            Me.subHeadItemSetPrintDate(c_header_col.print_date, intDatarow)

            '食種
            intDatarow = 6
            ' Row 6 is fixed rather than counted on, so it stays just above the first data row 7
            ' whatever the rows above contain.
            Me.subHeadItemSetItem(c_header_col.syokusyu, intDatarow, Me.pro_srtCdtn.srtShokusyu.strNm)

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 日付形式の変換
    ''' </summary>
    ''' <param name="prm_FormatKbn">フォーマット区分</param>
    ''' <param name="prm_Date1">年月日１</param>
    ''' <param name="prm_Date2">年月日２</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, _
                                         ByVal prm_Date1 As String, _
                                         Optional ByVal prm_Date2 As String = "") As String

        ' Any format value other than the two cases returns the empty string set here.
        Dim strDate As String = ""
        Try
            Select Case prm_FormatKbn
                Case Is = clsHPrintKyusyokuZairyoavg.pro_DateFormat.kondateDate               '献立日付の場合
                    ' Input is yyyyMMdd text. Integer.Parse drops leading zeros, so month digits
                    ' 03 and day digits 05 give 3/5, followed directly by the kakko weekday text
                    ' from fncGetYoubiName. Substring(6) takes everything after the month, so a
                    ' longer input is parsed whole and a non-numeric tail throws.
                    strDate = String.Format("{0}/{1}{2}", _
                                            Integer.Parse(prm_Date1.Substring(4, 2)), _
                                            Integer.Parse(prm_Date1.Substring(6)), _
                                            Me.pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))

                ' prm_Date2 must be given here. With the empty default, Substring(0, 4) throws and
                ' the catch wraps the error.
                Case Is = clsHPrintKyusyokuZairyoavg.pro_DateFormat.kikan              '期間の場合
                    ' Years are copied as text, while months and days lose their leading zeros.
                    ' Example: start digits with month 04 and day 01 print as 4月 1日.
                    strDate = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日", _
                                            prm_Date1.Substring(0, 4), _
                                            Integer.Parse(prm_Date1.Substring(4, 2)), _
                                            Integer.Parse(prm_Date1.Substring(6, 2)), _
                                            prm_Date2.Substring(0, 4), _
                                            Integer.Parse(prm_Date2.Substring(4, 2)), _
                                            Integer.Parse(prm_Date2.Substring(6, 2)))
            End Select

            Return strDate

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' ページフォーマット
    ''' </summary>
    ''' <param name="prm_RowCntUp">ページカウントアップ変数</param>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByRef prm_RowCntUp As Long)

        ' prm_RowCntUp is the number of list rows the sheet needs, days plus footer rows. Nothing
        ' is written back to it.
        Try

            '最大行を超える場合は行を挿入
            If prm_RowCntUp > c_list.row_max_m Then

                ' One copied row is inserted for each needed row beyond 48, always just below the
                ' start row. A 31-day period needs 31+5+1 = 37 rows, so nothing is inserted. A
                ' 45-day period needs 51 rows, so three rows are inserted.
                For i As Long = c_list.row_max_m + 1 To prm_RowCntUp
                    Call Me.subRowInsertCopied(Me.fncGetRowStart + 1, Me.fncGetRowStart + 2)
                Next

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch EX1 As Exception
            Throw New clsShard.ThrowException( _
                EX1.Message, EX1, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' データのセット
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Merges the calendar dates of the period with the sorted data rows. It writes one row per
        ' calendar date, accumulates day and period sums, and then writes the footer through
        ' subOutputDataTotal.
        Try
            '----------------------------------------------------------------
            '初期処理
            '----------------------------------------------------------------
            Dim KaishiRow As Integer = 0
            Dim strKondate As String = ""
            Dim MaxRow As Integer = 0
            Dim KaishiH As Integer = 0
            Dim P_Day_Kondate As String = ""
            Dim P_haku_flg As Boolean = False
            Dim Daycnt As Integer = 0
            Dim RowCntA As Integer = 0
            Dim Day_Kondate As String = ""
            Dim Hou_day As String = ""
            Dim P_Shokushu As String
            Dim strJikankbn As String
            ' Serving counts taken from fncGetShsKbn for one data row: selected-type residents,
            ' other-type residents, and staff. They are reset for every row and used as that row's
            ' divisors.
            Dim nyu_sitei_shokusyu_cnt As Decimal = 0
            Dim nyu_gai_shokusyu_cnt As Decimal = 0
            Dim syokuin_shokusyu_cnt As Decimal = 0
            Dim dblHasu As Double = 0
            Dim RowCntUp As Integer

            Dim dtKondate As DataTable
            Dim drKondate As DataRow
            Dim drPrm_dt As DataRow

            '1日単位のデータ格納用
            Dim dicDayTotal As New Hashtable        '入所者以外の食種数カウント用
            ' Only the key counts of these two tables are used. dicDayTotal collects other food
            ' types that had residents that day, and dicShokushu collects food types that had
            ' staff. subOutputData divides by these counts.
            Dim dicShokushu As New Hashtable        '職員の食種数カウント用
            '献立期間単位の合計格納用
            Dim decKknNyusyoTtl As Decimal = 0
            ' decKknNyusyoTtl and decAllTtl collect each day's 入所者計 and 合計 through subOutputData's
            ' ByRef parameters. subOutputDataTotal then prints them.
            Dim decAllTtl As Decimal = 0

            '1日単位の食数　--> Define 始まり
            ReDim Me.pri_decDayTot(2)           '日単位の入所者・入所者以外別食数
            ' ReDim without Preserve creates zeroed arrays, so a second print on the same instance
            ' starts from empty day and period totals.
            ReDim Me.pri_decDayZei(2, 2)        '日単位の入所者・入所者以外別食数
            ReDim Me.pri_decKknTot(2)           '献立期間の入所者・入所者以外別食数
            ReDim Me.pri_decKknZei(2, 2)        '献立期間の入所者・入所者以外別食数
            '1日単位の食数　--> Define 終わり

            decKknNyusyoTtl = 0
            decAllTtl = 0
            ' The calendar from fncGetCalenDtEx lists the period's dates. Its row count plus five
            ' footer rows, plus one more when fncTaxRateMatchChk reports differing rates, is the
            ' row count subPageFormat sizes the sheet for.
            Me.pri_KondateDateCnt = 0

            '献立期間の期間（開始〜終了までの日付情報）
            dtKondate = Me.pro_clsDate.fncGetCalenDtEx(Me.pro_srtCdtn.srtDate.strS, Me.pro_srtCdtn.srtDate.strE, True)

            '改ページ処理（献立日数＋フッター行数）
            Me.subPageFormat(dtKondate.Rows.Count + c_list.row_fotter + IIf(Me.pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 0, 1))

            ' The start row is read after rows have been inserted. Those rows go below start+1, so
            ' the first day row is still the start row.
            KaishiRow = Me.fncGetRowStart()                         '開始行の取得

            ' Two cursors: Daycnt walks the calendar and RowCntA walks the data rows. A missing
            ' row comes back as Nothing, which later reads as the sentinel date.
            drKondate = fncTryGetDataRow(dtKondate, Daycnt)
            drPrm_dt = fncTryGetDataRow(prm_dt, RowCntA)

            ' Each pass compares the current calendar date with the current data date as strings.
            ' Equal-length digit strings order like dates, and the sentinel 99999999 sorts after
            ' every real date.
            Do               '繰り返し　始まり

                '-------------------------------------------------------------
                'プログレスバーの表示更新
                '-------------------------------------------------------------
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

                Day_Kondate = Me.fncTryGetKondateDate(drKondate, "年月日")
                Hou_day = Me.fncTryGetKondateDate(drPrm_dt, "献立日")

                'データが全部終わった場合はそこで終了
                If (Day_Kondate = "99999999") AndAlso (Hou_day = "99999999") Then
                    Exit Do
                End If

                ' Select Case True runs only the first branch whose comparison holds.
                Select Case True
                    Case Day_Kondate > Hou_day
                        'データがない場合、ブランク行を出力する

                        P_Day_Kondate = Day_Kondate

                        ' The data row is dated before the current calendar date. A zero row is
                        ' written for the calendar date and that data row is skipped, but the
                        ' calendar does not advance, so the next pass compares the same calendar
                        ' date again.
                        Call Me.subOutputDataZero(P_Day_Kondate, KaishiRow)

                        KaishiRow += 1          '行を１つ増やす
                        RowCntA += 1            '読込データも一行アップ
                        drPrm_dt = fncTryGetDataRow(prm_dt, RowCntA)

                        'プログレスバーの表示更新
                        If fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If


                    ' Same date: the inner loop consumes the whole block of data rows for this
                    ' date and then writes one sheet row.
                    Case Day_Kondate = Hou_day
                        '日数カウント
                        pri_KondateDateCnt += 1

                        ' Cleared per day, so the food-type counts passed to subOutputData cover
                        ' this date only.
                        dicDayTotal.Clear()
                        dicShokushu.Clear()

                        Do
                            'データの読込
                            strKondate = Hou_day '読込中の献立日付を保持
                            ' P_Shokushu and strJikankbn are Strings, so the parsed numbers are
                            ' stored as text. The comparisons below convert them back implicitly.
                            P_Shokushu = Integer.Parse(drPrm_dt("食種"))
                            strJikankbn = Integer.Parse(drPrm_dt("時間区分"))

                            '献立日、食種、時間区分
                            nyu_sitei_shokusyu_cnt = 0
                            nyu_gai_shokusyu_cnt = 0
                            syokuin_shokusyu_cnt = 0

                            ' The returned array holds one entry per resident or staff group, each
                            ' with its serving count jitu_nin. Both loops start at index 1, so
                            ' element 0 is never counted.
                            Dim shsKbn() As clsShard.srtShs = _
                                Me.pro_clsCom.fncGetShsKbn(Me.pro_srtCdtn.srtShisetsu.intNo, _
                                                           strJikankbn, _
                                                           CInt(P_Shokushu), _
                                                           Me.pro_srtCdtn.srtEda.intNo, _
                                                           strKondate, _
                                                           Me.pro_srtCdtn.intKonKind, _
                                                           True)
                            'shsKbn()に食種、時間区分に対する入所者や職員の食数が格納されている

                            If P_Shokushu = Me.pro_srtCdtn.srtShokusyu.intNo Then
                                '食種の場合のカウント処理
                                For i As Integer = 1 To shsKbn.Length - 1
                                    ' A row of the selected food type splits its servings into
                                    ' staff and selected-type residents.
                                    If shsKbn(i).shokuin_flg = True Then '職員
                                        syokuin_shokusyu_cnt += shsKbn(i).jitu_nin

                                    Else                                 '入所者
                                        nyu_sitei_shokusyu_cnt += shsKbn(i).jitu_nin
                                    End If
                                Next

                            Else
                                '食種以外（その他）のカウント処理
                                For i As Integer = 1 To shsKbn.Length - 1
                                    ' A row of any other food type splits its servings into staff
                                    ' and other-type residents.
                                    If shsKbn(i).shokuin_flg = True Then '職員
                                        syokuin_shokusyu_cnt += shsKbn(i).jitu_nin
                                    Else                                 '入所者
                                        nyu_gai_shokusyu_cnt += shsKbn(i).jitu_nin
                                    End If
                                Next
                            End If

                            ' Keys mark which food types had servings. Writing the same type again
                            ' keeps the count unchanged.
                            If nyu_gai_shokusyu_cnt > 0 Then
                                dicDayTotal(P_Shokushu) = 0
                            End If

                            If syokuin_shokusyu_cnt > 0 Then
                                dicShokushu(P_Shokushu) = 0
                            End If

                            'カウントした食数を加算する
                            For i As Integer = 0 To Me.pri_nyusyosya.Length - 1

                                ' Runs once per resident category slot and reads that slot's usage
                                ' column from the same data row.
                                Dim decShokushu As Decimal = 0   '個数
                                ' 課税区分 0 marks a taxable row. 消費税率区分 becomes the first index of
                                ' pri_decDayZei, so it must lie in 0 to 2.
                                Dim intKzeikbn As Integer = Integer.Parse(drPrm_dt("課税区分"))       '課税区分（０：課税，１：非課税）
                                Dim intShzritu As Integer = Integer.Parse(drPrm_dt("消費税率区分"))   '消費税率区分
                                ' Slot i reads usage column i+1. Slots beyond 4 would read
                                ' nothing, but the array has exactly five.
                                Select Case i
                                    Case 0
                                        decShokushu = Decimal.Parse(drPrm_dt("使用量集計1"))
                                    Case 1
                                        decShokushu = Decimal.Parse(drPrm_dt("使用量集計2"))
                                    Case 2
                                        decShokushu = Decimal.Parse(drPrm_dt("使用量集計3"))
                                    Case 3
                                        decShokushu = Decimal.Parse(drPrm_dt("使用量集計4"))
                                    Case 4
                                        decShokushu = Decimal.Parse(drPrm_dt("使用量集計5"))
                                End Select

                                '食種フィルター
                                If CDbl(P_Shokushu) <> Me.pro_srtCdtn.srtShokusyu.intNo Then
                                    ' Once set to 0, the row counts as another type for every
                                    ' remaining slot. The CDbl check keeps seeing 0 unless the
                                    ' selected type number is itself 0.
                                    P_Shokushu = 0              '食種以外の場合は食種以外とし１レコードとする。（帳票上必要）
                                End If

                                ' Staff slots divide by the row's staff serving count. Resident
                                ' slots divide by the count for the row's type group.
                                If Me.pri_nyusyosya(i).flg = True Then
                                    '職員の場合
                                    If syokuin_shokusyu_cnt > 0 Then
                                        ' The amount is divided per staff serving and passed to
                                        ' fncHasuShori in sisyagonyu mode with 0 digits. Example:
                                        ' usage 1200 with 8 staff servings gives 150. A zero count
                                        ' adds 0 instead of dividing.
                                        dblHasu = CDbl(Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decShokushu / syokuin_shokusyu_cnt, 0))
                                    Else
                                        dblHasu = 0
                                    End If
                                    decShokushu = dblHasu
                                    Me.pri_decDayTot(0) += decShokushu            '職員合計
                                    If intKzeikbn = 0 Then                        '課税
                                        Me.pri_decDayZei(intShzritu, 0) += decShokushu
                                    End If
                                Else
                                    '入所者の場合
                                    If CDbl(P_Shokushu) = 0 Then
                                        '食種以外（その他）の場合
                                        If nyu_gai_shokusyu_cnt > 0 Then
                                            ' Other food types share one bucket. Example: usage
                                            ' 900 with 6 other-type resident servings gives 150
                                            ' before fncHasuShori.
                                            dblHasu = CDbl(Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decShokushu / nyu_gai_shokusyu_cnt, 0))
                                        Else
                                            dblHasu = 0
                                        End If
                                        decShokushu = dblHasu
                                        Me.pri_decDayTot(1) += decShokushu            'その他合計
                                        If intKzeikbn = 0 Then                        '課税
                                            Me.pri_decDayZei(intShzritu, 1) += decShokushu
                                        End If
                                    Else
                                        '食種の場合
                                        If nyu_sitei_shokusyu_cnt > 0 Then
                                            ' Selected type. Example: usage 1200 with 7 servings
                                            ' gives about 171.43, which then goes through
                                            ' fncHasuShori with 0 digits.
                                            dblHasu = CDbl(Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decShokushu / nyu_sitei_shokusyu_cnt, 0))
                                        Else
                                            dblHasu = 0
                                        End If
                                        decShokushu = dblHasu
                                        Me.pri_decDayTot(2) += decShokushu            '食種合計
                                        If intKzeikbn = 0 Then                        '課税
                                            Me.pri_decDayZei(intShzritu, 2) += decShokushu
                                        End If
                                    End If
                                End If


                            Next

                            ' Moves on to the next data row. Past the end, fncTryGetDataRow gives
                            ' Nothing and the date reads as the sentinel.
                            RowCntA += 1            '次の行へ
                            drPrm_dt = fncTryGetDataRow(prm_dt, RowCntA)

                            ' The inner loop ends when the next row has another date or the rows
                            ' run out. This is why the data must be sorted by date.
                            Hou_day = Me.fncTryGetKondateDate(drPrm_dt, "献立日")

                        Loop Until Day_Kondate <> Hou_day               '終了条件

                        '---------------------------
                        '該当献立日の実データ出力
                        '---------------------------
                        P_Day_Kondate = strKondate
                        ' strKondate holds the last date read in the block, which equals the
                        ' calendar date. The counts of the two key tables become the food-type
                        ' divisors.
                        Call Me.subOutputData(P_Day_Kondate, _
                                              KaishiRow, _
                                              dicDayTotal.Count, _
                                              dicShokushu.Count, _
                                              decKknNyusyoTtl, _
                                              decAllTtl)

                        KaishiRow += 1

                        'カウント変数のクリア
                        ReDim Me.pri_decDayTot(2)                                     '日単位の入所者・入所者以外別食数
                        ' The day arrays must be zeroed here. Otherwise the next day's rows would
                        ' add onto this day's sums.
                        ReDim Me.pri_decDayZei(2, 2)                                  '日単位の入所者・入所者以外別食数

                        ' The calendar advances only after a matched date or a date with no data,
                        ' never when a data row is skipped.
                        Daycnt += 1
                        drKondate = fncTryGetDataRow(dtKondate, Daycnt)

                        '処理の中断
                        If fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If
                    ' The calendar date has no data rows. A zero row is written and the calendar
                    ' advances while the data cursor stays put.
                    Case Day_Kondate < Hou_day
                        P_Day_Kondate = Day_Kondate
                        Call Me.subOutputDataZero(P_Day_Kondate, KaishiRow)

                        KaishiRow += 1
                        Daycnt += 1
                        drKondate = fncTryGetDataRow(dtKondate, Daycnt)

                        '処理の中断
                        If fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If

                End Select

            Loop Until Day_Kondate = "99999999"

            ' The footer starts on the row after the last day row. Afterwards RowCntUp counts the
            ' day rows, the 合計 row and four more footer rows from the start row. Example: start
            ' row 7 and 30 days give KaishiRow 37, so 37-6+4 = 35.
            Call Me.subOutputDataTotal(KaishiRow, decKknNyusyoTtl, decAllTtl)

            '処理の中断
            If fncPrgrsBarCountUp() = False Then
                Exit Sub
            End If

            'ページ改行
            RowCntUp = KaishiRow - (Me.fncGetRowStart - 1) + 4

            'ページ改行
            Call Me.subNewPageLine(c_list_col.goukei, c_list.col_max, c_list.row_max_m, RowCntUp)

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 指定した行からデータロウを取得する
    ''' </summary>
    ''' <param name="prm_Dt">データテーブル</param>
    ''' <param name="prm_RowCnt">取得する行数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncTryGetDataRow(ByVal prm_Dt As DataTable, ByVal prm_RowCnt As Integer) As DataRow

        ' Returning Nothing past the end is how exhaustion reaches fncTryGetKondateDate. A
        ' negative index is not checked and throws from Rows.
        Try
            If prm_RowCnt < prm_Dt.Rows.Count Then
                Return prm_Dt.Rows(prm_RowCnt)
            Else
                Return Nothing
            End If

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 指定した行から年月日を取得する
    ''' </summary>
    ''' <param name="prm_Dr">データロウ</param>
    ''' <param name="prm_KoumokuName">項目名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncTryGetKondateDate(ByVal prm_Dr As DataRow, ByVal prm_KoumokuName As String) As String

        Try
            ' A missing row becomes the sentinel 99999999, so an exhausted source sorts after any
            ' real date. A DBNull field becomes the empty string, which sorts before every date.
            If prm_Dr Is Nothing Then
                Return "99999999"
            Else
                Return prm_Dr(prm_KoumokuName).ToString
            End If

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 出力
    ''' </summary>
    ''' <param name="prm_strDate">献立日付</param>
    ''' <param name="prm_intMeisaiCnt">行数</param>
    ''' <param name="prm_nyu_gai_shokusyu_cnt">入所者以外の食種数</param>
    ''' <param name="prm_shokuin_shokusyu_cnt">職員の食種数</param>
    ''' <param name="prm_nyu_ttl">入所者合計</param>
    ''' <param name="prm_all_ttl">総合計</param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_strDate As String, _
                                ByVal prm_intMeisaiCnt As Integer, _
                                ByVal prm_nyu_gai_shokusyu_cnt As Integer, _
                                ByVal prm_shokuin_shokusyu_cnt As Integer, _
                                ByRef prm_nyu_ttl As Decimal, _
                                ByRef prm_all_ttl As Decimal)
        ' prm_intMeisaiCnt is the sheet row to write. It reads pri_decDayTot, partly overwrites it
        ' with averaged values, and adds into the period arrays and the ByRef totals.
        Dim intItemCol As Integer = 0
        Dim strBuf As String = ""
        Dim dblBuf As Double = 0
        Dim decTotalmnys As Decimal = 0
        Dim dbTotal As Decimal = 0

        Dim m_wk As Decimal                           'データ(メンバー変数１次保存）
        Dim all_wk As Decimal                         '入所者合計(１次保存）

        Try
            '献立日付
            intItemCol = c_list_col.kondate_date
            strBuf = Me.fncConvDateFormat(pro_DateFormat.kondateDate, prm_strDate, "")
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, strBuf)

            '食種
            intItemCol = c_list_col.syokushu
            ' The selected-type column is the day's plain sum and is never divided.
            decTotalmnys = Me.pri_decDayTot(2)
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, decTotalmnys)

            'その他
            intItemCol = c_list_col.sonota
            m_wk = Me.pri_decDayTot(1)
            ' Other types are averaged over the number of other food types only when there is more
            ' than one. Example: 500 across 2 types prints 250.
            If prm_nyu_gai_shokusyu_cnt > 1 Then
                m_wk = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, m_wk / prm_nyu_gai_shokusyu_cnt, 0)
            End If

            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, m_wk)

            '入所者計
            intItemCol = c_list_col.nyushosha_kei
            ' 入所者計 uses the undivided other-type sum, divided by the other-type count plus one for
            ' the selected type. Example: 300 + 500 with 2 other types gives 800/3 ≈ 266.67 before
            ' fncHasuShori. With no other types, it is the plain sum.
            decTotalmnys = Me.pri_decDayTot(2) + Me.pri_decDayTot(1)

            If prm_nyu_gai_shokusyu_cnt > 0 Then
                decTotalmnys = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTotalmnys / (prm_nyu_gai_shokusyu_cnt + 1), 0)
            End If
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, decTotalmnys)
            all_wk = decTotalmnys
            prm_nyu_ttl = prm_nyu_ttl + all_wk
            ' The averaged value replaces the raw sum only after 入所者計 has been computed. Moving
            ' this line earlier would change 入所者計.
            Me.pri_decDayTot(1) = m_wk


            '職員
            intItemCol = c_list_col.shokuin
            decTotalmnys = Me.pri_decDayTot(0)
            ' Staff amounts are averaged over the food types that had staff when there is more
            ' than one. Example: 420 over 3 types gives 140.
            If prm_shokuin_shokusyu_cnt > 1 Then
                decTotalmnys = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTotalmnys / prm_shokuin_shokusyu_cnt, 0)
            End If
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, decTotalmnys)
            ' The averaged staff value is stored back so the period sum below adds the printed
            ' figure.
            Me.pri_decDayTot(0) = decTotalmnys

            '合計
            intItemCol = c_list_col.goukei
            ' 合計 is the mean of the printed 職員 and 入所者計 values. Example: (140 + 267)/2 = 203.5
            ' before fncHasuShori.
            decTotalmnys = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (Me.pri_decDayTot(0) + all_wk) / 2, 0)
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, decTotalmnys)
            ' The period grand total adds each day's printed 合計.
            prm_all_ttl = prm_all_ttl + decTotalmnys


            '献立期間の合計
            Me.pri_decKknTot(0) += Me.pri_decDayTot(0)                '職員
            ' Period sums take the day values as printed: the plain selected-type sum, and
            ' averaged values for other types and staff.
            Me.pri_decKknTot(1) += Me.pri_decDayTot(1)                'その他
            Me.pri_decKknTot(2) += Me.pri_decDayTot(2)                '食種

            ' Tax bases are carried only for rate kinds 1 and 2. Staff and other-type bases are
            ' divided by the same food-type counts as the printed values, while the selected-type
            ' base is added undivided.
            For i As Integer = 1 To 2

                '職員
                If prm_shokuin_shokusyu_cnt > 0 Then
                    Me.pri_decKknZei(i, 0) += Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decDayZei(i, 0) / prm_shokuin_shokusyu_cnt, 0)
                Else
                    Me.pri_decKknZei(i, 0) += Me.pri_decDayZei(i, 0)
                End If

                'その他
                If prm_nyu_gai_shokusyu_cnt > 0 Then
                    Me.pri_decKknZei(i, 1) += Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decDayZei(i, 1) / prm_nyu_gai_shokusyu_cnt, 0)
                Else
                    Me.pri_decKknZei(i, 1) += Me.pri_decDayZei(i, 1)
                End If

                '食種
                Me.pri_decKknZei(i, 2) += Me.pri_decDayZei(i, 2)


            Next

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 行のブランク出力
    ''' </summary>
    ''' <param name="prm_strDate">献立日付</param>
    ''' <param name="prm_intMeisaiCnt">行数</param>
    ''' <remarks></remarks>
    Protected Sub subOutputDataZero(ByVal prm_strDate As String, _
                                    ByVal prm_intMeisaiCnt As Integer)

        Dim intItemCol As Integer = 0
        Dim strBuf As String = ""
        Dim dblBuf As Decimal = 0

        ' Writes the date and a zero in the five value columns. Nothing is added to the day count
        ' or to any period total.
        Try
            '献立日付
            intItemCol = c_list_col.kondate_date
            strBuf = Me.fncConvDateFormat(pro_DateFormat.kondateDate, prm_strDate)
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, strBuf)

            '食種
            intItemCol = c_list_col.syokushu
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, dblBuf)

            'その他
            intItemCol = c_list_col.sonota
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, dblBuf)

            '入所者計
            intItemCol = c_list_col.nyushosha_kei
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, dblBuf)

            '職員
            intItemCol = c_list_col.shokuin
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, dblBuf)

            '合計
            intItemCol = c_list_col.goukei
            Call Me.subDataItemSet(intItemCol, prm_intMeisaiCnt, dblBuf)


        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 合計の出力
    ''' </summary>
    ''' <param name="prm_intMeisaiCnt">行数</param>
    ''' <param name="prm_nyu_ttl">献立期間の入所者合計</param>
    ''' <param name="prm_all_ttl">献立期間の総合計</param>
    ''' <remarks></remarks>
    Protected Sub subOutputDataTotal(ByVal prm_intMeisaiCnt As Integer, _
                                     ByVal prm_nyu_ttl As Decimal, _
                                     ByVal prm_all_ttl As Decimal)
        Dim intRow As Integer = 0              '出力行数
        Dim intCol As Integer = 0              '列数
        Dim strBuf As String = ""
        Dim dblBuf As Double = 0
        Dim decZeinukiTotal As Decimal = 0           '出力値
        Dim decZeinuki As Decimal = 0
        Dim decZeikomi As Decimal = 0
        Dim decAllTtl As Decimal = 0
        Dim decZeikomiTotal As Decimal = 0           '消費税額（第1税率）
        Dim decZeikomiTotal2 As Decimal = 0          '消費税額（第2税率）

        Dim KzeiStr1 As String = "消費税({0}%)"
        ' Int drops any fraction of the rate and PadLeft pads to two characters. A rate of 8 gives
        ' 消費税( 8%) and a rate of 10 gives 消費税(10%).
        Dim strTax1 As String = String.Format(KzeiStr1, Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))     '消費税ラベル(第1税率）
        Dim strTax2 As String = String.Format(KzeiStr1, Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))     '消費税ラベル(第2税率）


        Try
            ' Footer rows start at the row after the last day. Each section below moves intRow
            ' down itself.
            intRow = prm_intMeisaiCnt

            ' The loop index only sequences the five sections in a fixed order. Later sections
            ' depend on values set by earlier ones.
            For i As Integer = 0 To 4

                Select Case i

                    Case Is = 0

                        '合計
                        intCol = 1
                        strBuf = "合計"
                        Call Me.subDataItemSet(intCol, intRow, strBuf)

                        '食種
                        intCol = c_list_col.syokushu
                        decZeinukiTotal = Me.pri_decKknTot(2)
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        'その他
                        intCol = c_list_col.sonota
                        decZeinukiTotal = Me.pri_decKknTot(1)
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '入所者計
                        intCol = c_list_col.nyushosha_kei
                        ' 入所者計 uses the summed daily printed values passed in, not a value from
                        ' pri_decKknTot.
                        decZeinukiTotal = prm_nyu_ttl
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '職員
                        intCol = c_list_col.shokuin
                        decZeinukiTotal = Me.pri_decKknTot(0)
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '総合計
                        intCol = c_list_col.goukei
                        ' decAllTtl starts as the period grand total. The 総計 section adds the
                        ' taxes to it.
                        decAllTtl = prm_all_ttl
                        decZeinukiTotal = decAllTtl
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                    Case Is = 1
                        '消費税計算（第1税率）
                        intRow = intRow + 1
                        intCol = 1
                        strBuf = strTax1
                        Call Me.subDataItemSet(intCol, intRow, strBuf)

                        '職員
                        decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(1, 0), 0)
                        ' When the two rates match, the rate-2 base is folded into this row and
                        ' the second tax row is skipped.
                        If Me.pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then           '第1税率と第２税率が一致する場合は合算する
                            decZeinuki = decZeinuki + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 0), 0)
                        End If

                        ' The tax for each bucket is its rounded base times the rate over 100,
                        ' passed through fncHasuShori in kirisute mode with 0 digits. Example:
                        ' base 5000 at rate 10 gives 500.
                        decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(1) / 100)
                        decZeikomiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)

                        '食種
                        decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(1, 2), 0)
                        If Me.pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then           '第1税率と第２税率が一致する場合は合算する
                            decZeinuki = decZeinuki + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 2), 0)
                        End If
                        decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(1) / 100)
                        decZeikomiTotal = decZeikomiTotal + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)

                        'その他
                        decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(1, 1), 0)
                        If Me.pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then           '第1税率と第２税率が一致する場合は合算する
                            decZeinuki = decZeinuki + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 1), 0)
                        End If
                        decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(1) / 100)
                        decZeikomiTotal = decZeikomiTotal + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)

                        ' The three bucket taxes are summed and divided by 3. This mirrors the 合計
                        ' column, which is itself an average of groups.
                        decZeikomiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeikomiTotal / 3, 0)

                        '消費税
                        intCol = 6
                        ' Column 6 is the goukei column, so the tax lines up under 合計.
                        Call Me.subDataItemSet(intCol, intRow, decZeikomiTotal)

                        ' This row appears only when the rates differ, which matches the extra row
                        ' reserved in subOvrDataSet.
                        If Not Me.pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then           '第1税率と第２税率が異なる場合は２行目を表示
                            '消費税計算（第2税率）
                            intRow = intRow + 1
                            intCol = 1
                            strBuf = strTax2
                            Call Me.subDataItemSet(intCol, intRow, strBuf)

                            '職員
                            decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 0), 0)
                            decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(2) / 100)
                            decZeikomiTotal2 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)
                            '食種
                            decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 2), 0)
                            decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(2) / 100)
                            decZeikomiTotal2 = decZeikomiTotal2 + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)
                            'その他
                            decZeinuki = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Me.pri_decKknZei(2, 1), 0)
                            decZeikomi = decZeinuki * (pro_sys_inf.tax_rate(2) / 100)
                            decZeikomiTotal2 = decZeikomiTotal2 + Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decZeikomi, 0)
                            ' Same summing and division by 3 as the first rate, using rate 2.
                            decZeikomiTotal2 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeikomiTotal2 / 3, 0)

                            '消費税
                            intCol = 6
                            Call Me.subDataItemSet(intCol, intRow, decZeikomiTotal2)

                        End If

                    Case Is = 2
                        '総計計算
                        intRow = intRow + 1
                        intCol = 1
                        strBuf = "総計"
                        Call Me.subDataItemSet(intCol, intRow, strBuf)

                        '総計
                        decAllTtl = decAllTtl + (decZeikomiTotal + decZeikomiTotal2)
                        ' 総計 is 合計 plus both taxes. decZeikomiTotal2 stays 0 when the rates match.
                        ' Example: 9000 + 700 + 0 = 9700.
                        decZeinukiTotal = decAllTtl
                        intCol = 6
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                    Case Is = 3
                        '平均計算（税抜き）
                        intRow = intRow + 1
                        intCol = 1
                        strBuf = "平均(税抜)"
                        Call Me.subDataItemSet(intCol, intRow, strBuf)

                        '合計値／献立日数
                        '［食種］
                        intCol = c_list_col.syokushu
                        ' Each average is the period value divided by the days that had data,
                        ' through fncHasuShori with 3 digits. With no such days the average is 0,
                        ' with no division.
                        decZeinukiTotal = Me.pri_decKknTot(2)
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '［その他］
                        intCol = c_list_col.sonota
                        decZeinukiTotal = Me.pri_decKknTot(1)
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '［入所者計］
                        intCol = c_list_col.nyushosha_kei
                        ' The 入所者計 average uses the summed daily values passed in as prm_nyu_ttl.
                        decZeinukiTotal = prm_nyu_ttl
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '［職員］
                        intCol = c_list_col.shokuin
                        decZeinukiTotal = Me.pri_decKknTot(0)
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                        '［総合計］
                        intCol = c_list_col.goukei
                        ' decAllTtl must be reset here because the 総計 section already added the
                        ' taxes. The next section adds them again, so without this reset the taxes
                        ' would be counted twice.
                        decAllTtl = prm_all_ttl
                        decZeinukiTotal = decAllTtl
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If
                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)

                    Case Is = 4
                        '平均計算（税込み）
                        intRow = intRow + 1
                        intCol = 1
                        strBuf = "平均(税込)"
                        Call Me.subDataItemSet(intCol, intRow, strBuf)

                        '合計値／献立日数
                        decAllTtl = decAllTtl + (decZeikomiTotal + decZeikomiTotal2)
                        ' The tax-inclusive average is (合計 + taxes) divided by days with data.
                        ' Example: 9700 over 20 days gives 485. It is written only in the goukei
                        ' column.
                        decZeinukiTotal = decAllTtl
                        intCol = c_list_col.goukei
                        If Me.pri_KondateDateCnt > 0 Then
                            decZeinukiTotal = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZeinukiTotal / Me.pri_KondateDateCnt, 3)
                        Else
                            decZeinukiTotal = 0
                        End If

                        Call Me.subDataItemSet(intCol, intRow, decZeinukiTotal)


                End Select

            Next

            '施設の基準食数種別
            Dim ShisetuKisuShunyu As clsEnum.e_kijun_shokusuu
            ' The facility's standard serving basis decides whether the note below is printed.
            ShisetuKisuShunyu = Me.pro_clsCom.fncGetSisetuKijunSsu(Me.pro_srtCdtn.srtShisetsu.intNo, 0, "")

            '食種の場合は注釈を出力する
            If ShisetuKisuShunyu = clsEnum.e_kijun_shokusuu.shokusyu Then
                ' The note goes on row 55 (row_max 54 plus one), or on the row after the last
                ' footer row if the footer ends lower. Either way it lands below the list.
                If intRow < Integer.Parse(c_list.row_max) Then
                    intRow = Integer.Parse(c_list.row_max)
                End If
                Call Me.subDataItemSet(1, intRow + 1, pri_conZaiavgRyoShokuComment)
            End If

        Catch exExec As clsShard.ThrowException
            exExec.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), _
                                                   System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
