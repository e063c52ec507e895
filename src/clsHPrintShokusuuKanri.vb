' Builds a monthly meal-count sheet with one seven-row block per resident, one column per day of
' the month, and one row per time category inside each block. subSetCondition stores the facility,
' month, category and code filter; fncOvrInitBefore sets the block count and reads the
' time-category abbreviations; fncOvrGetDataTable reads the history rows and the facility's time
' categories. subOvrHeadItemSet prints the header and day columns and records the number of days.
' subOvrDataSet depends on that day count: it groups the rows by personal code, fills the shared
' day grid through subSetSyoriMain, prints each resident through subOutputData and ends with
' subFinishPage.
Option Explicit On

Public Class clsHPrintShokusuuKanri
    Inherits clsBasePrint


#Region "内部定数定義"

    ''' <summary>
    ''' Row geometry of the sheet; a resident block is row_max_item rows tall, so blocks start at
    ''' rows 6, 13, 20 and so on.
    ''' </summary>
    Private Enum c_list
        row_max = 54        '最大行数
        row_max_m = 49      '最大行数(明細末尾)
        ''' <summary>
        ''' Used as the divisor in subFinishPage to count full groups of seven residents.
        ''' </summary>
        row_max_item = 7    '明細数
        col_max_m = 45      '最大列数(明細時)
        row_start_header = 1     '各ヘッダーを印字し始める行位置
        ''' <summary>
        ''' Passed to subSetRowStart; subOvrDataSet starts writing one row above it because
        ''' subOutputData steps down before its first write.
        ''' </summary>
        row_start_item = 6       '各明細を印字する行位置
    End Enum

    ''' <summary>
    ''' Header column positions; several members share a value, which an Enum allows.
    ''' </summary>
    Private Enum c_header_col

        title = 20

        shisetsu = 1
        taisyou_month = 1
        ''' <summary>
        ''' First day column: day 1 prints here, and a 31-day month ends at column 45, the same
        ''' column as print_date and c_list.col_max_m.
        ''' </summary>
        taisyou_month_d = 15
        nyusho = 15
        print_date = 45

        ouin = 38
        ouin_offx = 0
    End Enum

    ''' <summary>
    ''' Column offsets inside one resident block, used by subOutputData; shared values put different
    ''' fields in the same column on different rows.
    ''' </summary>
    Private Enum c_list_col
        '選択項目列の位置(指定式エリア開始位置)

        nyusyo_date = 5
        code = 4
        id = 9
        name = 1
        nenrei = 7
        sex = 10
        shokushu = 2
        kasan = 4
        hikasan = 11
        goukei = 4
        sentaku = 11
        taisyou_month_d = 15

    End Enum

    ''' <summary>
    ''' Selects the output pattern in fncConvDateFormat.
    ''' </summary>
    Protected Enum pro_DateFormat
        taisyou_month = 0
        header_date = 1
        nyusho_date = 2
    End Enum


#End Region

#Region "内部クラス定義"
    ' 処理ロジックで使用するTimeKubunクラス
    Protected Structure srtPrintMeisaiTime
        ''' <summary>
        ''' One cell of the grid for a single day and time category; subOutputData prints strSyori
        ''' plus strKasan and counts the non-empty strShokuji, strKasan and strSentaku values.
        ''' </summary>
        Public intTimeKubun As Integer  '時間区分
        Public strShokuji As String     '食事
        Public strSyori As String       '処理名
        Public strKasan As String       '加算
        Public strSentaku As String     '*
    End Structure

    ''' <summary>
    ''' Holds the seven time-category cells of one day, keyed 1 to 7 so that they iterate in row
    ''' order.
    ''' </summary>
    Protected Structure srtPrintMeisai
        ''' <summary>
        ''' Every key from 1 to 7 is created first; only the categories listed in prm_TimeKubun are
        ''' then set to empty strings, and the rest keep Nothing strings, which VB string comparison
        ''' treats as equal to "".
        ''' </summary>
        Sub New(ByVal prm_TimeKubun() As String)
            strTimeKubun = New SortedList(Of Integer, srtPrintMeisaiTime)

            strTimeKubun.Add(1, New srtPrintMeisaiTime)
            strTimeKubun.Add(2, New srtPrintMeisaiTime)
            strTimeKubun.Add(3, New srtPrintMeisaiTime)
            strTimeKubun.Add(4, New srtPrintMeisaiTime)
            strTimeKubun.Add(5, New srtPrintMeisaiTime)
            strTimeKubun.Add(6, New srtPrintMeisaiTime)
            strTimeKubun.Add(7, New srtPrintMeisaiTime)

            Dim mei As srtPrintMeisaiTime
            ' Each entry is converted with CInt, so a value outside 1 to 7 fails the lookup and
            ' throws; a Nothing array throws on Length.
            For iLoop As Integer = 0 To prm_TimeKubun.Length - 1
                mei = strTimeKubun(CInt(prm_TimeKubun(iLoop)))
                mei.strShokuji = ""
                mei.strSyori = ""
                mei.strKasan = ""
                mei.strSentaku = ""
                ' The cell is a structure, so the edited copy must be written back or the change
                ' is lost.
                strTimeKubun(CInt(prm_TimeKubun(iLoop))) = mei
            Next
        End Sub
        ''' <summary>
        ''' A SortedList is a reference type, so copies of this structure share the same cell list.
        ''' </summary>
        Public strTimeKubun As SortedList(Of Integer, srtPrintMeisaiTime)
    End Structure

    ''' <summary>
    ''' Per-resident values printed at the top of each block; the three totals and intSelCnt start
    ''' at zero in fncCreatePrintHeader.
    ''' </summary>
    Protected Structure srtPrintHead
        Public strNyusyoDate As String      '入所日時のString
        Public intTimeKubun As Integer      '時間区分
        Public intKojinCode As Integer
        Public strId As String              '利用者ID
        Public strSimei As String           '名前
        Public strFurigana As String        'フリガナ
        Public intNenrei As Integer         '年齢
        Public strSex As String             '性別
        Public strShokushu As String        '種別
        Public intKasan As Integer          '加算(管理票のみ)
        Public intHikasan As Integer        '非加算(管理票のみ)
        Public intGoukei As Integer         '合計食数(管理票のみ)
        Public intSelCnt As Integer         ' *付与数（※を印字する条件で使用)
    End Structure

    ''' <summary>
    ''' Print conditions stored by subSetCondition and read by every later step.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No '施設チェックボタン
        Public srtDate As CdtnSub_RangeDt    'テキストコンボ
        Public srtNyusho As CdtnSub_No '入所区分
        ''' <summary>
        ''' An empty array sets the block count to zero and adds no code filter to the query.
        ''' </summary>
        Public intKojinCode() As Integer
        ''' <summary>
        ''' When True, the resident category is left off the header.
        ''' </summary>
        Public blnKojinSitei As Boolean 'True:個人指定 False:入所者区分指定
        Public printkind As clsEnum.e_print_kind
    End Structure

#End Region


#Region "クラス変数定義"
    ''' <summary>
    ''' Created in the constructor and used in fncOvrInitBefore to read the abbreviation list.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' The day grid of the resident currently being built, keyed by day number; subOvrDataSet
    ''' clears and refills it for each resident, and subOutputData reads it.
    ''' </summary>
    Dim pri_ListPrintInfo As New SortedList(Of Integer, srtPrintMeisai)

    ''' <summary>
    ''' Set in fncOvrGetDataTable and passed to each new srtPrintMeisai, so it must be filled before
    ''' subOvrDataSet builds the first grid.
    ''' </summary>
    Dim pri_SisetuTimeKbn() As String = Nothing     '施設設定時の時間区分情報を格納
    ''' <summary>
    ''' Looked up by subOutputData with the time category of the admission entry to print its short
    ''' name.
    ''' </summary>
    Dim pri_TimeKbnNmList As New Hashtable          '時間区分略称リスト Key=区分(1〜) Data=Value

    ''' <summary>
    ''' Set by subOvrHeadItemSet from the calendar rows; it sets how many days subOvrDataSet creates
    ''' and how far subSetSyoriMain carries changes forward.
    ''' </summary>
    Dim pri_TaisyotukiNissu As Integer          '対象月の日数

    ''' <summary>
    ''' Number of resident blocks; it drives both the template copies in subPageFormat and the
    ''' footer position in subFinishPage.
    ''' </summary>
    Dim pri_PrintKensuu As Integer

#End Region

#Region "■コンストラクタ"
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The helper is created after the base constructor because it receives this instance.
        MyBase.New(prm_form)

        '印刷Function系 生成
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

#End Region

#Region "条件設定 Sub"

    ''' <summary>
    ''' サブフォーム用 初期化前に情報をセットする
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDate">日付</param>
    ''' <param name="prm_intNyushoNo">入所者区分番号</param>
    ''' <param name="prm_strNyushoNm">入所者区分名</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDate As String, ByVal prm_intNyushoNo As Integer, ByVal prm_strNyushoNm As String, _
                               ByVal prm_kojin_code() As Integer, ByVal prm_kojin_sitei As Boolean, _
                               ByVal prm_printkind As clsEnum.e_print_kind)
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        ' prm_strDate is a yyyyMM value; appending "01" gives the first day as yyyyMMdd.
        pro_srtCdtn.srtDate.strS = String.Format("{0}{1}", prm_strDate, "01")
        ' Gets the month's last day in yyyyMMdd form; for a 30-day month strE ends in "30".
        pro_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))
        pro_srtCdtn.srtNyusho.intNo = prm_intNyushoNo
        pro_srtCdtn.srtNyusho.strNm = prm_strNyushoNm
        ' The array itself is stored, not a copy, so the caller's later changes to it are seen
        ' here.
        pro_srtCdtn.intKojinCode = prm_kojin_code
        pro_srtCdtn.blnKojinSitei = prm_kojin_sitei
        pro_srtCdtn.printkind = prm_printkind

    End Sub

#End Region

#Region "初期処理"
    ''' <summary>
    ''' ---用 個別初期処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' The block count comes only from the number of codes given, so a run with no codes gets a
        ' count of zero and no extra blocks.
        Try
            ' 印刷件数を求める。
            pri_PrintKensuu = pro_srtCdtn.intKojinCode.Length
            '印刷明細開始行を設定
            Call subSetRowStart(c_list.row_start_item)
            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")  '時間区分略称リスト取得

            Return True

        Catch ex As clsShard.ThrowException
            ' Adds this class and method to the exception's route and rethrows it; any other
            ' exception is wrapped in the same type below, so callers only ever receive
            ' ThrowException.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

#End Region

#Region "抽出処理"
    ''' <summary>
    ''' ---用 データテーブル生成用 Read処理 共通処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strRdDB As String

            ' The where string is a tab-separated bundle that the p_Print118 read takes apart; its
            ' field order must match what that read expects.
            strRdDB = fncGetReadWhere()
            Dim tbl As DataTable = _
            pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print118, _
                                    "", strRdDB, "", "", "", Nothing)

            ' Read after the table so that the facility's time categories are at hand when
            ' subOvrDataSet builds its day grids.
            pri_SisetuTimeKbn = pro_clsCom.fncGetSisetuTimeDisp(Me.pro_srtCdtn.srtShisetsu.intNo)

            Return tbl

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' ---用 抽出条件の作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetReadWhere() As String

        ' Always restricts the query to the chosen facility; the code filters below are appended
        ' after it with a leading AND.
        Dim strWHERE As String = String.Format("M_個人情報.施設番号={0} ", pro_srtCdtn.srtShisetsu.intNo)

        ' One or more codes narrow the query; with no code, every resident of the facility is
        ' read.
        If pro_srtCdtn.intKojinCode.Length = 1 Then
            ' 個人コード指定あり
            strWHERE &= String.Format("AND M_個人情報.個人コード={0} ", pro_srtCdtn.intKojinCode(0))
        ElseIf pro_srtCdtn.intKojinCode.Length > 1 Then
            ' Joins the codes into an IN list, for example codes 5 and 8 give "個人コード IN (5,8)".
            strWHERE &= String.Format("AND M_個人情報.個人コード IN ({0}) ", _
                                      String.Join(",", Array.ConvertAll(Of Integer, String)(pro_srtCdtn.intKojinCode, AddressOf Convert.ToString)))
        End If

        Dim strDayS As String = pro_srtCdtn.srtDate.strS    ' 先頭日
        Dim strDayE As String = pro_srtCdtn.srtDate.strE    ' 末尾日
        ' Category 0 selects every category through ">-1"; category 3 gives "(入所者区分=3)".
        Dim strExpression As String = _
            String.Format("(入所者区分{0}) " & Environment.NewLine, _
                          If(pro_srtCdtn.srtNyusho.intNo = 0, ">-1", "=" & pro_srtCdtn.srtNyusho.intNo))

        ' The date condition is only added when a specific category is chosen, and the
        ' placeholders {0} and {1} are filled with the first and last day just below.
        If pro_srtCdtn.srtNyusho.intNo > 0 Then
            ' 変更日が先月以前、又は、変更日が今月の1日かつ時間区分=1 又は、変更日が今月全て
            strExpression &= " AND (変更日 < '{0}' OR (変更日='{0}' AND 時間区分=1) OR ((変更日 BETWEEN '{0}' AND '{1}') AND NOT (変更日='{0}' AND 時間区分=1)))"
            ' The same first day fills every {0}, so the three alternatives share one month
            ' boundary.
            strExpression = String.Format(strExpression, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

        End If

        ' Five tab-separated fields in a fixed order: condition, the condition again, first
        ' day, last day, category expression.
        ' 末尾日までの履歴が無い入所者は読まない（誰にも無い月は該当データ無し）
        Return strWHERE & "AND T_個人履歴.個人コード IS NOT NULL " & vbTab & strWHERE & vbTab & strDayS & vbTab & strDayE & vbTab & strExpression

    End Function

#End Region
    ''' <summary>
    ''' ---用 ヘッダー項目設定 
    ''' 　　　施設名・対象月・印刷日などの項目を設定します
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try

            ' スプレッド行Index
            Dim intRow As Integer = 0
            ' 日付列位置
            Dim intPageRow As Integer = 0
            '日付表記用
            Dim strDisp As String = ""

            ' Header layout: row 1 holds the title and the seal area, row 3 the month, category
            ' and print date, and row 5 the day labels.
            intRow = 1
            ' 「食数管理票」タイトルの設定
            Call subHeadItemSetTitle(c_header_col.title, intRow)
            Call subHeadItemSetOuin_S(c_header_col.ouin, intRow)

            ' 施設名
            Call subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm)
            ' 2行スキップ
            intRow += 2
            ' 対象月
            Call subHeadItemSetItem(c_header_col.taisyou_month, intRow, _
                                    fncConvDateFormat(pro_DateFormat.taisyou_month, pro_srtCdtn.srtDate.strS))
            ' The category name is only shown when residents were chosen by category, not by code.
            If pro_srtCdtn.blnKojinSitei = False Then
                ' 入所者区分表示
                Call subHeadItemSetItem(c_header_col.nyusho, intRow, pro_srtCdtn.srtNyusho.strNm)
            End If
            ' 印刷日
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRow)

            ' Moves down to row 5, the day-label row just above the first block.
            intRow += 2

            ' Despite its name, intPageRow is a column index here: one column per calendar day,
            ' starting at column 15.
            intPageRow = c_header_col.taisyou_month_d

            ' 日付を取得する。
            Dim dtCalen As DataTable
            ' One row per day from the first to the last day; the True argument is passed through
            ' unchanged.
            dtCalen = pro_clsDate.fncGetCalenDtEx(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)

            Using dtCalen
                For iLoop As Integer = 0 To dtCalen.Rows.Count - 1
                    ' Integer.Parse drops the leading zero of the day, so "...07" with its weekday
                    ' name prints as "7" followed by that name.
                    strDisp = String.Format("{0}{1}", _
                                            Integer.Parse(dtCalen.Rows(iLoop).Item("年月日").ToString.Substring(6, 2)), _
                                            dtCalen.Rows(iLoop).Item("曜日名").ToString)

                    Call subHeadItemSetItem(intPageRow, intRow, strDisp)
                    intPageRow += 1
                Next

                ' 対象月の日数を設定する。
                pri_TaisyotukiNissu = dtCalen.Rows.Count
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 日付変換Function
    ''' </summary>
    ''' <param name="prm_FormatKbn"></param>
    ''' <param name="prm_Date1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_Date1 As String) As String
        Try
            Dim strDispYM As String = ""

            Select Case prm_FormatKbn
                ' Year and month from yyyyMM...; the month keeps both digits, so "yyyy04" gives
                ' "yyyy年04月".
                Case pro_DateFormat.taisyou_month
                    strDispYM = String.Format("{0}年{1}月", _
                                              Integer.Parse(prm_Date1.Substring(0, 4)), _
                                              prm_Date1.Substring(4, 2).PadLeft(2))

                ' Day without a leading zero followed by the weekday name in the kakko format.
                Case pro_DateFormat.header_date
                    strDispYM = String.Format("{0}{1}", _
                                              Integer.Parse(prm_Date1.Substring(6, 2)), _
                                              pro_clsDate.fncGetYoubiName(prm_Date1, _
                                                                          clsEnum.e_week_fmt.kakko))

                ' yyyyMMdd becomes yyyy/MM/dd; any input shorter than 8 characters throws in
                ' Substring.
                Case pro_DateFormat.nyusho_date
                    strDispYM = String.Format("{0}/{1}/{2}", prm_Date1.Substring(0, 4), prm_Date1.Substring(4, 2), prm_Date1.Substring(6, 2))

            End Select

            ' An unmatched format kind returns an empty string.
            Return strDispYM

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Copies the first resident's block once for every extra resident, so that each resident has a
    ''' ready-formatted seven-row area.
    ''' </summary>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Try
            ' 印刷対象人数を求める。
            Dim person_cnt As Integer = prm_RowCnt

            'データのコピー処理開始行を求める。
            Dim base_start_row As Long = 13

            ' With one resident or none, the single template block already on the sheet is enough.
            If person_cnt >= 2 Then
                ' 人数分のコピーを行う。
                For person_idx As Long = 2 To person_cnt
                    ' The literals 6 and 45 equal c_list.row_start_item and c_list.col_max_m; each
                    ' copy is placed at base_start_row.
                    Call subDataCopyPaste(1, 6, 45, 12, 1, CType(base_start_row, Integer))
                    ' Blocks are seven rows apart, so for three residents the copies land at rows
                    ' 13 and 20.
                    base_start_row += 7
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' ---用 データテーブル→出力用変数格納推奨
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' 前レコードの入所者コード
        Dim intBeforeNo As Integer = -1

        Dim intCurrentNo As Integer

        ' 明細出力行インデックス
        Dim intRow As Integer = 0

        Dim strShokushu As String = ""
        Dim mst_head As New srtPrintHead
        Dim flgFirst As Boolean = True
        Dim iSyoriKbn As Integer = 0
        ' "-1" marks that no transfer has been seen yet for this resident.
        Dim strBeforeShokuhinKikakuNm As String = "-1"
        ' Set once an in-range admission row is seen; after that, an empty header meal type is
        ' taken from the row.
        Dim blnHohou As Boolean = False

        Try
            '''
            ' 初期化
            '''
            Call subPageFormat(pri_PrintKensuu)
            ' The row just above the first block; subOutputData steps down before writing and
            ' returns the last row it wrote, so the next block follows directly.
            intRow = fncGetRowStart() - 1

            ' Rows must arrive grouped by personal code; a code that came back after another code
            ' would start a second block.
            For iLoop As Integer = 1 To prm_dt.Rows.Count
                Dim dr As DataRow = prm_dt.Rows(iLoop - 1)
                '個人CODEの取得
                intCurrentNo = Integer.Parse(dr.Item("個人情報_個人コード"))

                ' A new code ends the previous resident: the block is printed and all per-resident
                ' state is reset.
                If intBeforeNo <> intCurrentNo Then
                    If intBeforeNo <> -1 Then
                        '前の利用者を出力
                        Call subOutputData(mst_head, intRow)

                        ' Resetting to -1 makes the next row that qualifies build a fresh header
                        ' and grid.
                        intBeforeNo = -1
                        mst_head = New srtPrintHead
                        flgFirst = True
                        iSyoriKbn = 0
                        strShokushu = ""
                        strBeforeShokuhinKikakuNm = "-1"
                        blnHohou = False
                    End If
                End If

                ' Rows without history are skipped, and they do not set intBeforeNo.
                If dr.Item("履歴存在フラグ").ToString = "1" Then
                    ' 履歴が存在する場合

                    If dr.Item("範囲外").ToString = "1" AndAlso _
                       CDbl(dr.Item("個人処理区分").ToString) = clsEnum.e_kojin_syori_kbn.taisyo Then
                        ' 範囲外の場合は対象外

                    Else

                        ' Only the first qualifying row of a resident builds the header and resets
                        ' the grid to pri_TaisyotukiNissu empty days.
                        If intBeforeNo = -1 Then

                            '印刷ヘッダー情報タイプの配列に格納する
                            mst_head = Me.fncCreatePrintHeader(dr)
                            ' 明細出力行数毎に配列を作成する。
                            Dim mst_list As SortedList(Of Integer, srtPrintMeisai) = pri_ListPrintInfo
                            ' mst_list refers to the same SortedList as pri_ListPrintInfo, so
                            ' clearing and adding here change the shared grid; setting it to
                            ' Nothing afterward only drops the local reference.
                            mst_list.Clear()

                            For mList As Integer = 1 To pri_TaisyotukiNissu
                                mst_list.Add(mList, New srtPrintMeisai(pri_SisetuTimeKbn))
                            Next
                            mst_list = Nothing
                        End If

                        ' An in-range admission row enables taking the meal type from the rows for
                        ' a header that still has none.
                        If dr.Item("範囲外").ToString = "0" AndAlso _
                           CDbl(dr.Item("個人処理区分").ToString) = clsEnum.e_kojin_syori_kbn.nyusyo Then
                            ' 該期間内に入所日がある場合
                            blnHohou = True
                        End If

                        '食種名の取得
                        If blnHohou = True AndAlso mst_head.strShokushu = "" Then
                            ' Only fills an empty header meal type, so the value found by
                            ' fncCreatePrintHeader is kept when present.
                            mst_head.strShokushu = dr.Item("食種名").ToString
                        End If

                        iSyoriKbn = Integer.Parse(dr.Item("個人処理区分"))
                        strShokushu = dr.Item("食種名").ToString

                        '異動情報がある場合
                        If iSyoriKbn = 2 Then

                            ' On the first transfer the header's meal type becomes the starting
                            ' point, so nothing is appended yet.
                            If flgFirst = True Then
                                strShokushu = mst_head.strShokushu
                            Else
                                ' Later transfers append "→" and the short name only when the meal
                                ' type changes, for example A then B then B gives "A→b" once; when
                                ' the previous name was empty, two spaces go before the arrow.
                                If strBeforeShokuhinKikakuNm <> strShokushu Then
                                    '食種名が異なれば追加
                                    mst_head.strShokushu &= IIf(strBeforeShokuhinKikakuNm = "", Space(2), "") & "→" & dr.Item("食種略称").ToString
                                End If
                            End If

                            ' Recording the name after each transfer makes the next comparison use
                            ' the latest meal type.
                            flgFirst = False
                            strBeforeShokuhinKikakuNm = strShokushu

                        End If
                        ' Day of month from the yyyyMMdd change date, used as the grid key, so it
                        ' must fall inside the month.
                        Dim iDay As Integer = Integer.Parse(dr.Item("変更日").ToString.Substring(6, 2))
                        Dim iTimeKubun As Integer = Integer.Parse(dr.Item("時間区分"))
                        Dim iSyori As Integer = Integer.Parse(dr.Item("範囲外"))
                        ' An out-of-range row dated before the month is applied from day 1, time
                        ' category 1, so its state covers the month from the start.
                        If iSyori = 1 Then
                            '範囲外
                            Call subSetSyoriMain(1, 1, dr)
                        Else
                            Call subSetSyoriMain(iDay, iTimeKubun, dr)
                        End If

                        ' 前レコードの入所者コードを入れ換え
                        intBeforeNo = intCurrentNo

                    End If

                End If

                ' A False result from the progress bar stops the method at once, so the current
                ' resident, the footer and the page edits are not written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next
            ' The last resident has no following code to trigger printing, so it is printed here.
            If intBeforeNo <> -1 Then
                Call subOutputData(mst_head, intRow)
            End If

            ' ページ編集処理を行う。
            Call subFinishPage(pri_PrintKensuu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one history row into the day grid at the given day and time category; for categories
    ''' between 2 and 19 it also overwrites every later day of the month, so the grid shows the
    ''' state of the last call that touched each day.
    ''' </summary>
    Protected Sub subSetSyoriMain(ByVal prm_intDay As Integer, ByVal prm_intTime As Integer, ByVal prm_dtRow As DataRow)

        Try
            Dim iSyoriKbn As Integer = Integer.Parse(prm_dtRow.Item("個人処理区分"))
            ' Only the first two characters of the process name are printed; a shorter name
            ' throws.
            Dim strSyori As String = prm_dtRow.Item("処理名").ToString.Substring(0, 2)
            Dim iRyouSyoku As Integer = Integer.Parse(prm_dtRow.Item("治療食"))

            Dim strSyoriTime As String = prm_dtRow.Item("変更日").ToString
            Dim strKasan As String = "" ' 加算・非加算の判定
            Dim strTimekubun As String = "" '加算表示
            Dim intGengou As Integer = Integer.Parse(prm_dtRow.Item("献立枝番"))
            Dim flgFree1 As String = ""
            Dim flgAstrisk As Boolean = False

            Dim calenPos As New clsDate.srtCalendarPosition
            Dim wd As Integer = 0       '変更日の曜日（週間サイクル作成のため）

            Dim strSyoriWk As String = ""

            ' For a transfer the name is held back so that, if no cell on the change day takes it,
            ' the first cell filled on a later day shows the name instead of "→".
            If iSyoriKbn = 2 Then
                strSyoriWk = strSyori
            End If

            ' 予定変更日の曜日の取得
            wd = calenPos.getWeekday(CType(pro_clsDate.fncSetYmdSlash(pro_srtCdtn.srtDate.strE.Substring(0, 6) & prm_intDay.ToString("00"), True), Date))

            ' 加算区分セット
            Select Case iSyoriKbn
                ' strKasan, stored in strShokuji, is "*" for every kind except 11, 12, 31, 32 and
                ' 33, and subOutputData counts these cells as meals.
                Case 11, 12, 31, 32, 33
                    strKasan = ""
                Case Else
                    strKasan = "*"
            End Select


            '給食資格区分
            If iRyouSyoku = 1 Then
                '選択フラグ設定
                Select Case iSyoriKbn
                    Case 11, 12, 31, 32, 33
                        strTimekubun = ""
                    Case Else
                        strTimekubun = "*"
                End Select
            End If

            ' Kind 20 with a menu branch number above zero is marked in strSentaku and counted by
            ' subOutputData once per day.
            Select Case iSyoriKbn
                Case 20
                    If intGengou > 0 Then
                        flgFree1 = "*"
                    End If
            End Select


            ' 食数管理票の場合
            Dim kanriShokuji As String = prm_dtRow.Item("給食曜日").ToString
            ' Two 7-character strings of 0 or 1: kanriShokuji holds one flag per weekday index 0
            ' to 6, and kanriRyoushokuTime one flag per time category 1 to 7; any other character
            ' or a shorter string throws.
            Dim kanriRyoushokuTime As String = prm_dtRow.Item("給食時間").ToString

            '時間区分有効無効セット
            Dim SisetsuKbn As New Hashtable
            Dim RyoushokuKbn As New Hashtable
            Dim iLoop1 As Integer = 0

            Dim list_mei As srtPrintMeisai = Nothing
            Dim kbn_time As Integer = 0

            ' Kind 11 treats every weekday and every time category as allowed.
            If iSyoriKbn = 11 Then
                kanriShokuji = "1111111"
                kanriRyoushokuTime = "1111111"
            End If

            ' Keys 0 to 6 follow the string positions, so the weekday index from getWeekday must
            ' fall in that range.
            For iLoop As Integer = 0 To 6
                SisetsuKbn.Add(iLoop, CBool(Integer.Parse(kanriShokuji.Substring(iLoop, 1))))
            Next iLoop

            ' Keys are shifted by one so that they match the time-category numbers 1 to 7.
            For iLoop1 = 0 To 6
                RyoushokuKbn.Add(iLoop1 + 1, CBool(Integer.Parse(kanriRyoushokuTime.Substring(iLoop1, 1))))
            Next iLoop1

            ' The copy shares its cell list with the grid, so edits to its cells reach
            ' pri_ListPrintInfo.
            list_mei = pri_ListPrintInfo(prm_intDay)
            kbn_time = prm_intTime

            Dim time_kbn As srtPrintMeisaiTime
            ' 処理区分の時間区分から順に、該当する時間区分を探す
            While kbn_time <= 7
                ' The cell must allow both the time category and the weekday; otherwise kinds 20
                ' and above, 11 and 12 still take the requested time, while other kinds move on to
                ' the next time category, for example time 2 with flags "1010000" lands on time 3.
                If RyoushokuKbn.Item(kbn_time) And SisetsuKbn.Item(wd) Then   '給食資格 & 曜日
                    '該当時間区分
                    time_kbn = list_mei.strTimeKubun.Item(kbn_time)

                    '時間区分別処理内容、加算。非加算は全て同じ
                    time_kbn.strSyori = strSyori
                    time_kbn.strShokuji = strKasan
                    time_kbn.strKasan = strTimekubun

                    time_kbn.strSentaku = flgFree1

                    strSyoriWk = "" '最初の時間区分以外は後続処理の実行内容にて登録を行わない
                    Exit While

                ElseIf iSyoriKbn >= 20 Then
                    '該当時間区分
                    time_kbn = list_mei.strTimeKubun.Item(kbn_time)

                    '時間区分別処理内容、加算。非加算は全て同じ
                    time_kbn.strSyori = strSyori
                    time_kbn.strShokuji = strKasan
                    time_kbn.strKasan = strTimekubun

                    time_kbn.strSentaku = flgFree1

                    strSyoriWk = "" '最初の時間区分以外は後続処理の実行内容にて登録を行わない
                    Exit While

                ElseIf iSyoriKbn = 11 Then
                    '該当時間区分
                    time_kbn = list_mei.strTimeKubun.Item(kbn_time)

                    '時間区分別処理内容、加算。非加算は全て同じ
                    time_kbn.strSyori = ""
                    time_kbn.strShokuji = ""
                    time_kbn.strKasan = ""

                    time_kbn.strSentaku = ""

                    strSyoriWk = "" '最初の時間区分以外は後続処理の実行内容にて登録を行わない
                    Exit While


                ElseIf iSyoriKbn = 12 Then
                    '該当時間区分
                    time_kbn = list_mei.strTimeKubun.Item(kbn_time)

                    '時間区分別処理内容、加算。非加算は全て同じ
                    time_kbn.strSyori = strSyori
                    time_kbn.strShokuji = strKasan
                    time_kbn.strKasan = strTimekubun

                    time_kbn.strSentaku = flgFree1

                    strSyoriWk = "" '最初の時間区分以外は後続処理の実行内容にて登録を行わない

                    Exit While
                End If

                ' When no cell matches, the loop ends with kbn_time at 8 and time_kbn is never
                ' assigned.
                kbn_time += 1
            End While


            ' 明細行リストの要素を戻す。
            If kbn_time <= 7 Then
                ' The cell is a structure, so it is written back; this is skipped when no cell was
                ' found.
                list_mei.strTimeKubun.Item(kbn_time) = time_kbn
            End If
            pri_ListPrintInfo.Item(prm_intDay) = list_mei

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' 変更日の次の時間区分から月末までを設定する
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If iSyoriKbn > 1 AndAlso iSyoriKbn < 20 Then

                ' Kinds 11 and 12 carry blank text forward; other kinds show "→" on later cells.
                Select Case iSyoriKbn
                    Case 11, 12, 31, 32, 33
                        strSyori = ""
                    Case Else
                        strSyori = "→"
                End Select

                ' The remaining cells of the change day are cleared and then marked again only
                ' where both flags allow; with kbn_time at 8 nothing runs.
                For id As Integer = kbn_time + 1 To 7
                    time_kbn = list_mei.strTimeKubun.Item(id)
                    time_kbn.strSyori = ""
                    time_kbn.strShokuji = ""
                    time_kbn.strKasan = ""
                    list_mei.strTimeKubun.Item(id) = time_kbn

                    ' The same weekday flag applies to every cell on the day, so on a disallowed
                    ' weekday all later cells stay empty.
                    If RyoushokuKbn.Item(id) And SisetsuKbn.Item(wd) Then   '給食資格 & 曜日
                        time_kbn = list_mei.strTimeKubun.Item(id)
                        time_kbn.strSyori = strSyori
                        time_kbn.strShokuji = strKasan
                        time_kbn.strKasan = strTimekubun
                        list_mei.strTimeKubun.Item(id) = time_kbn
                    End If

                Next id

                ' Writes the day back for consistency, although the cells were already changed
                ' through the shared list.
                pri_ListPrintInfo.Item(prm_intDay) = list_mei

                ' For example, kind 2 on day 10 at time 3 with time flags "1110000" leaves time 3
                ' with the name and times 4 to 7 empty, and gives days 11 to the month end "→" in
                ' times 1 to 3.
                For day As Integer = prm_intDay + 1 To pri_TaisyotukiNissu
                    list_mei = pri_ListPrintInfo.Item(day)

                    For x As Integer = 1 To 7
                        time_kbn = list_mei.strTimeKubun.Item(x)
                        time_kbn.strSyori = ""
                        time_kbn.strShokuji = ""
                        time_kbn.strKasan = ""
                        list_mei.strTimeKubun.Item(x) = time_kbn
                    Next x

                    ' 曜日が合致したら、処理区分をセットする
                    wd = calenPos.getWeekday(CType(pro_clsDate.fncSetYmdSlash(pro_srtCdtn.srtDate.strE.Substring(0, 6) & day.ToString("00"), True), Date))

                    ' Each later day is cleared first, so a disallowed weekday ends up with all
                    ' seven cells empty.
                    If CBool(SisetsuKbn.Item(wd)) = True Then
                        For y As Integer = 1 To 7

                            '給食資格
                            If CBool(RyoushokuKbn.Item(y)) = True Then
                                time_kbn = list_mei.strTimeKubun.Item(y)

                                ' 先頭行のみ処理区分をセットする
                                If strSyoriWk = "" Then
                                    ' strSyoriWk is still set only when the change day found no
                                    ' cell; it is used once and then cleared.
                                    time_kbn.strSyori = strSyori
                                Else
                                    time_kbn.strSyori = strSyoriWk
                                    strSyoriWk = ""
                                End If

                                time_kbn.strShokuji = strKasan
                                time_kbn.strKasan = strTimekubun
                                list_mei.strTimeKubun.Item(y) = time_kbn

                            End If
                        Next y
                    End If

                    pri_ListPrintInfo.Item(day) = list_mei
                Next day

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷ヘッダー情報タイプの配列に格納
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintHeader(ByVal prm_dtRow As DataRow) As srtPrintHead
        Try
            Dim prt_head As New srtPrintHead
            Dim iNyuityo As String
            Dim sSisetuNo As String
            Dim sKojinCode As String
            Dim sNyutyo As String
            Dim sNyutyoSisetu As String
            Dim sKigen As String
            Dim iFlagHani As Integer
            Dim sShokushu As String

            sSisetuNo = prm_dtRow.Item("施設番号").ToString
            sKojinCode = prm_dtRow.Item("個人情報_個人コード").ToString
            iFlagHani = Integer.Parse(prm_dtRow.Item("範囲外"))
            ' "0" defaults remain when no admission row exists; the date "0" then has length 1 and
            ' subOutputData prints a blank admission cell.
            sNyutyo = "0"
            sNyutyoSisetu = "0"
            sKigen = "0"
            iNyuityo = "0"
            sShokushu = ""

            Dim dtPrint1 As DataTable
            ' Admission rows up to the last day of the month, newest first; the loop keeps the
            ' first row with a non-empty date.
            dtPrint1 = Me.fncGetNyushoDate(sSisetuNo, sKojinCode, iFlagHani, 0)

            Using dtPrint1
                For iLoop As Integer = 0 To dtPrint1.Rows.Count - 1
                    sNyutyo = dtPrint1.Rows(iLoop).Item("変更日").ToString
                    sNyutyoSisetu = dtPrint1.Rows(iLoop).Item("時間区分").ToString
                    sShokushu = dtPrint1.Rows(iLoop).Item("食種名").ToString

                    ' 入所 -> 変更日/時間区分を設定して退避
                    If sNyutyo <> "" Then
                        Exit For
                    End If
                Next
            End Using

            ' 対象月時点の食種名を取得する
            Dim dtPrint2 As DataTable
            ' Rows of kinds 2, 12 and 11 up to the first day, newest first, used to find the meal
            ' type in effect at the start of the month.
            dtPrint2 = Me.fncGetNyushoDate(sSisetuNo, sKojinCode, iFlagHani, 1)

            Using dtPrint2
                For iLoop As Integer = 0 To dtPrint2.Rows.Count - 1
                    ' A row of the taisyo kind that is not on the first day stops the search
                    ' before its values are taken.
                    If dtPrint2.Rows(iLoop).Item("個人処理区分") = clsEnum.e_kojin_syori_kbn.taisyo _
                        And dtPrint2.Rows(iLoop).Item("変更日") <> pro_srtCdtn.srtDate.strS Then
                        Exit For
                    End If

                    ' Each visited row overwrites the meal type, so the value left is that of the
                    ' row where the loop stops.
                    sKigen = dtPrint2.Rows(iLoop).Item("変更日").ToString
                    iNyuityo = dtPrint2.Rows(iLoop).Item("時間区分").ToString
                    sShokushu = dtPrint2.Rows(iLoop).Item("食種名").ToString

                    ' On the first day, only a time-category 1 row that is not of the taisyo kind
                    ' ends the search; later times on that day give way to older rows, so (first
                    ' day, time 3) followed by an earlier change ends with the earlier change's
                    ' meal type.
                    If sKigen = pro_srtCdtn.srtDate.strS Then
                        If iNyuityo = 1 And dtPrint2.Rows(iLoop).Item("個人処理区分") <> clsEnum.e_kojin_syori_kbn.taisyo Then
                            Exit For
                        End If
                    Else
                        Exit For
                    End If

                Next


            End Using


            '印刷予定日付格納
            prt_head.strNyusyoDate = sNyutyo
            '印刷予定時間区分格納
            prt_head.intTimeKubun = Integer.Parse(sNyutyoSisetu)
            '個人コード
            prt_head.intKojinCode = Integer.Parse(sKojinCode)
            '利用者ID
            prt_head.strId = prm_dtRow.Item("個人情報_個人ID").ToString
            '名前
            prt_head.strSimei = prm_dtRow.Item("氏名").ToString
            'フリガナ
            prt_head.strFurigana = prm_dtRow.Item("フリガナ").ToString
            '年齢
            prt_head.intNenrei = Integer.Parse(prm_dtRow.Item("年齢"))
            '性別
            prt_head.strSex = IIf(Integer.Parse(prm_dtRow.Item("性別")) = 1, "男性", "女性")
            '種別
            prt_head.strShokushu = sShokushu
            '加算
            prt_head.intKasan = 0
            '非加算
            prt_head.intHikasan = 0
            '合計食数
            prt_head.intGoukei = 0
            'おまかせカウント
            prt_head.intSelCnt = 0
            ' When the second query returns no rows, the meal type from the admission row is kept.
            Return prt_head
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 入所、変更日を取得(戻り dataTable)
    ''' </summary>
    ''' <param name="prm_intFlgHani">範囲外</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetNyushoDate(ByVal prm_strSisetuNo As String, _
                                        ByVal prm_strKojinCode As String, _
                                        ByVal prm_intFlgHani As Integer, _
                                        Optional ByVal prm_intKind As Integer = 0) As DataTable

        Dim strWhere As String
        Dim strWithOrder As String

        ' Newest first, and within one day the later time category first, so the first row read is
        ' the latest entry.
        Const strSelectOrderby As String = "ORDER BY 変更日 DESC, 時間区分 DESC"

        Try
            Dim strSELECT As String = ""
            Dim strFROM As String = ""
            Dim strSyoriKbn As String = ""
            Dim strTrnDtS As String = ""
            Dim strTrnDtE As String = ""

            ' IIf evaluates both branches; kind 0 uses the admission kind number, and any other
            ' kind uses the fixed list "2, 12, 11".
            strSyoriKbn = CStr(IIf(prm_intKind = 0, clsEnum.e_kojin_syori_kbn.nyusyo, "2, 12, 11"))

            strTrnDtS = pro_srtCdtn.srtDate.strS
            strTrnDtE = pro_srtCdtn.srtDate.strE

            strSELECT = "SELECT KR.変更日, KR.時間区分, SM.食種名,KR.個人処理区分 " & Environment.NewLine
            strFROM = "FROM   T_個人履歴 KR " & Environment.NewLine
            strFROM &= "LEFT JOIN M_食種 SM ON KR.食種区分 = SM.食種区分 " & Environment.NewLine

            ' Kind 0 compares with one kind number; other kinds use an IN list.
            If prm_intKind = 0 Then
                strWhere = "WHERE  施設番号 = {0} AND 個人コード = {1} AND 変更日 <= {2} AND 個人処理区分 = {3} " & Environment.NewLine
            Else
                strWhere = "WHERE  施設番号 = {0} AND 個人コード = {1} AND 変更日 <= {2} AND 個人処理区分 IN({3}) " & Environment.NewLine
            End If

            strWithOrder = strSELECT & strFROM & strWhere & strSelectOrderby
            ' The date is placed as a bare yyyyMMdd number: the last day for admissions, the first
            ' day for changes.
            Dim strQUERY As String = String.Format( _
                                        strWithOrder, _
                                        prm_strSisetuNo, _
                                        prm_strKojinCode, _
                                        IIf(prm_intKind = 0, strTrnDtE, strTrnDtS), _
                                        strSyoriKbn)

            ' The query text is built entirely by string formatting, so the arguments are inserted
            ' as they are.
            Return pro_clsDb.fncGetQueryData(strQUERY, "", Nothing)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 利用者の集約データの印字処理
    ''' </summary>
    ''' <param name="prm_PrintHead"></param>
    ''' <param name="prm_intRowCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_PrintHead As srtPrintHead, _
                                ByRef prm_intRowCnt As Integer)
        ' スプレッド行Index
        Dim intRow As Integer = 0
        Dim colKeep As Integer = 0
        Dim strData As String = ""

        Dim intKasanCount As Integer = 0
        Dim intsentaku As Integer = 0
        Dim intshokuji As Integer = 0
        ' 明細行Index
        Dim intItemRow As Integer = 0

        ' prm_intRowCnt is the row above the block; from row 6 the block uses rows 6 through 12
        ' and returns 12, so the next resident starts at 13.
        intRow = prm_intRowCnt

        ' The seven time-category rows of the day columns share the block's rows, one per
        ' category.
        intItemRow = prm_intRowCnt + 1

        Try
            ' 利用者制度用行がスキップされる為行の処理
            intRow += 1

            ' 入所日
            colKeep = c_list_col.nyusyo_date

            ' Only a full yyyyMMdd date is printed, together with the short name of its time
            ' category; the "0" default prints blank.
            If prm_PrintHead.strNyusyoDate.Length = 8 Then
                strData = String.Format("{0} {1}", fncConvDateFormat(pro_DateFormat.nyusho_date, _
                                                                     prm_PrintHead.strNyusyoDate), _
                                        pri_TimeKbnNmList.Item(prm_PrintHead.intTimeKubun))
            Else
                strData = ""
            End If
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, strData)


            '2行目
            intRow += 1

            '個人コード
            colKeep = c_list_col.code
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, prm_PrintHead.intKojinCode)
            'ID
            colKeep = c_list_col.id
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, prm_PrintHead.strId)

            ' 行を一行下げる
            intRow += 1

            '名前
            colKeep = c_list_col.name
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, prm_PrintHead.strSimei)

            ' 行を一行下げる
            intRow += 1

            '年齢 
            colKeep = c_list_col.nenrei
            strData = String.Format("{0}歳", prm_PrintHead.intNenrei)
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, strData)
            '性別
            colKeep = c_list_col.sex
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, prm_PrintHead.strSex)

            ' 行を一行下げる
            intRow += 1


            '種別
            colKeep = c_list_col.shokushu

            Call subDataItemSet(colKeep, intRow, prm_PrintHead.strShokushu)

            ' Only the meal-type cell is fitted, because its text grows with each "→" transfer.
            Call subSetColumnFit(colKeep, intRow)

            ''''食数管理票
            colKeep = 14
            ' 時間区分ごとに値を設定する
            Dim mei_attr As srtPrintMeisai
            Dim intcnt As Integer = 0
            Dim befor_sentaku_col As Integer = 0
            Dim kasan As String = ""

            ' Day column 15 holds day 1 because colKeep starts at 14 and is increased before each
            ' day; the SortedList keeps the days in ascending order.
            For Each pri_list_attr As KeyValuePair(Of Integer, srtPrintMeisai) In Me.pri_ListPrintInfo
                '日付ごとに列を進める
                colKeep += 1


                ' 初期化
                intcnt = 0

                mei_attr = pri_list_attr.Value
                For Each key_time_kbn As KeyValuePair(Of Integer, srtPrintMeisaiTime) In mei_attr.strTimeKubun

                    ' Key:時間区分
                    Dim time_kbn As srtPrintMeisaiTime = key_time_kbn.Value

                    ' Every cell with a meal mark is counted toward the total.
                    If time_kbn.strShokuji <> "" Then
                        intshokuji += 1
                    End If

                    kasan = time_kbn.strKasan

                    ' Only time categories 1, 3 and 5 count as added meals; marks in other
                    ' categories are hidden on print, for example marks at times 1, 2 and 3 add 2
                    ' to the count and print at times 1 and 3 only.
                    If time_kbn.strKasan <> "" Then
                        Select Case key_time_kbn.Key
                            Case 1, 3, 5    '加算時間区分
                                intKasanCount += 1
                            Case Else
                                kasan = ""
                        End Select
                    End If

                    ' The column check counts a day once, even when several of its cells carry the
                    ' mark.
                    If time_kbn.strSentaku <> "" And colKeep <> befor_sentaku_col Then
                        intsentaku += 1
                        befor_sentaku_col = colKeep
                    End If

                    ' 「加算」の設定
                    Call subDataItemSet(colKeep, _
                                         intItemRow + intcnt, _
                                         String.Format("{0}{1}", time_kbn.strSyori, kasan))
                    intcnt += 1

                Next

            Next

            ''''
            ' //(1) 加算合計の設定
            ' -------------------
            '加算食数
            intRow += 1
            ' Totals go below the grid: added and non-added meals on the sixth row, total and
            ' selection count on the seventh.
            colKeep = c_list_col.kasan
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, intKasanCount)

            ' Non-added is the total minus the added count, so a mark in strKasan without a meal
            ' mark would make this smaller.
            colKeep = c_list_col.hikasan
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, intshokuji - intKasanCount)

            ' //(2) 合計の設定
            ' -------------------
            intRow += 1
            colKeep = c_list_col.goukei
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, intshokuji)
            ' The number of days with a selection mark, not the number of cells.
            colKeep = c_list_col.sentaku
            ' 値の設定
            Call subDataItemSet(colKeep, intRow, intsentaku)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

            ' Runs even after an exception, so the caller's row always moves to the last row
            ' reached.
            prm_intRowCnt = intRow
        End Try
    End Sub

    ''' <summary>
    ''' 最後に行区切り、その他編集処理を行う。
    ''' </summary>
    ''' <param name="prm_MeisaiCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subFinishPage(ByVal prm_MeisaiCnt As Integer)
        Try

            Dim intKeepRowCnt As Integer

            Dim set_msg As String      '印刷する文字列
            Dim colKeep As Integer      '前値

            Dim needNewPageLine As Boolean  ' 改ページが必要ならTrue

            ''''''''''''''''''''''''''''''''''''
            ' 切り取り線の処理
            ''''''''''''''''''''''''''''''''''''
            intKeepRowCnt = prm_MeisaiCnt

            ' (1)ページの改ページ判定 (2)※の追記 を判定してから
            ' 表示用のUIを編集する処理
            colKeep = 0
            set_msg = ""

            needNewPageLine = False

            ' 印刷明細開始行
            intKeepRowCnt = c_list.row_start_item
            ' 利用者の処理区情報を求める。
            Dim user_pg_line_cnt As Integer = prm_MeisaiCnt \ c_list.row_max_item
            ' Residents are split into groups of seven, for example 10 residents give one full
            ' group and a remainder of 3.
            Dim row_cnt As Integer = prm_MeisaiCnt Mod c_list.row_max_item
            ' 改ページ処理　改ページ行の表示を切り替え
            Dim sabunPageLine As Integer = 0
            ' Page-break lines are only drawn from seven residents on; fewer fit without one.
            If user_pg_line_cnt >= 1 Then
                If row_cnt = 0 Then
                    If user_pg_line_cnt = 1 Then
                        sabunPageLine = 0
                    Else
                        ' An exact multiple with more groups, for example 14 residents, gives 7 +
                        ' (1 × 7 − 1) = 13, so the offset is 13 × 7 = 91.
                        sabunPageLine = 7 + ((user_pg_line_cnt - 1) * 7 - 1)
                    End If
                Else
                    ' With a remainder, the offset is the resident count, for example 10 residents
                    ' give 10 × 7 = 70.
                    sabunPageLine = prm_MeisaiCnt
                End If
                ' 改ページ行印刷
                Call subNewPageLine(5, 45, 49, _
                                    sabunPageLine * 7, _
                                    0, False)
            Else
                ' 必要なし
            End If

            ''''''''''''''''''''''''''''''''''''''
            '　※の追記処理
            ''''''''''''''''''''''''''''''''''''''
            colKeep = 1
            ' The footer note goes in column 1, directly below the last block.
            set_msg = "※加算食には「*」を印字します"

            ' For 3 residents the footer row is 6 + 21 = 27, the row after the last block.
            intKeepRowCnt += prm_MeisaiCnt * 7

            ' 改ページ途中か判定
            ' 判定 & 必要があればインデント対応
            Dim sabun As Integer = 0

            ' Only the preview moves the footer further down: 5 rows for each full group, one
            ' group fewer when the count is an exact multiple, for example 10 residents put it at
            ' 6 + 70 + 5 = 81.
            If pro_srtCdtn.printkind = clsEnum.e_print_kind.preview Then

                Select Case user_pg_line_cnt
                    Case 0
                    Case 1
                        If row_cnt = 0 Then
                        Else
                            sabun = 5
                        End If
                    Case Is > 1
                        If row_cnt = 0 Then
                            sabun = (user_pg_line_cnt - 1) * 5
                        Else
                            sabun = (user_pg_line_cnt) * 5
                        End If
                End Select
            End If

            'footer行
            Call subDataItemSet(colKeep, intKeepRowCnt + sabun, set_msg)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw '大元の処理でMsgBoxを表示する為、上位にThrowする
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
