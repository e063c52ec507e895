' Builds a per-time-category list report. subSetCondition stores the filter in pro_srtCdtn, and
' fncOvrInitBefore loads the 時間区分 names and zeroes the per-category counters. fncOvrGetDataTable
' then builds and sorts a fixed-column DataTable, subOvrHeadItemSet fills the header cells, and
' subOvrDataSet writes the rows to the sheet. For each selected 時間区分 a person-level query picks
' the individuals, fncGetKojinData supplies their detail rows, and every detail row added raises
' pri_TimeKbnCnt for that category. subOvrDataSet reads those counters to grow the grid beyond 40
' rows, to decide group lines and to start a new page at each 時間区分 change, so fncOvrInitBefore
' must run before the data and output steps, with pro_srtCdtn set before all of them.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintHaizen
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As New clsHPrintFunc(Me)

    Private Const pri_KyusyokuFlg_Ari As Integer = 1
    Private Const pri_KyusyokuFlg_Nashi As Integer = 0

    '罫線種類(改ページ位置)
    Private Const pri_bdPageLine As AdvanceSoftware.VBReport7.BorderStyle = CType(33554432, AdvanceSoftware.VBReport7.BorderStyle)
    '罫線種類(区切り位置)
    Private Const pri_bdGroupLine As AdvanceSoftware.VBReport7.BorderStyle = CType(16777216, AdvanceSoftware.VBReport7.BorderStyle)
    '罫線色
    Private Const pri_xlcLine As xlColor = CType(1879048200, xlColor)
    '項目色
    Private Const pri_xlcItem As xlColor = CType(1879048192, xlColor)

    ''' <summary>
    ''' Column positions for header cells. Several members share a value because they sit on
    ''' different rows: shisetsu and date_YM are both column 1, written on rows 2 and 3, and title
    ''' and selmenu are both column 4. timekbn (5) is also where subOvrDataSet writes the category
    ''' name, and it is passed to subNewPageLine.
    ''' </summary>
    Private Enum c_header_col
        title = 4
        shisetsu = 1
        date_YM = 1
        selmenu = 4
        timekbn = 5
        print_date = 8
        ouin = 8
        ouin_offx = 9
    End Enum

    ''' <summary>
    ''' Body layout. Data rows start at row 6, and each page block holds 40 rows. In printed output
    ''' the first page break falls under row 45, and the body spans columns 1 to 8, the eight cells
    ''' subSetShnINfo writes.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 2
        row_start_item = 6
        row_max = 40
        row_max_All = 45
        col_max = 8
        col_start_pos = 1
    End Enum

    ''' <summary>
    ''' Names indexed directly by 時間区分 value and filled by subGetTimeKbn; slots 0 to pri_TimeKbnMax
    ''' exist, and a code with no master row leaves its slot Nothing.
    ''' </summary>
    Private pri_TimeKbnNm() As String
    ''' <summary>
    ''' Per-category count of detail rows added in fncOvrGetDataTable, indexed by 時間区分;
    ''' subOvrDataSet uses it to size each category's grid and in its group-line test.
    ''' </summary>
    Private pri_TimeKbnCnt() As Integer
    ''' <summary>
    ''' Highest usable index, so both arrays get 8 slots (0 to 7). A 時間区分 above 7, in the master or
    ''' in the selection, makes the array access throw, and the catch blocks wrap that into
    ''' clsShard.ThrowException.
    ''' </summary>
    Private Const pri_TimeKbnMax As Integer = 7

    ''' <summary>
    ''' When True, the next row written by subSetShnINfo shows its 棟名 in column 1. The flag is
    ''' cleared after every row, then set again on a 棟名 change, after each 40 rows and at startup.
    ''' </summary>
    Private pri_OutFlg_Tou As Boolean
    ''' <summary>
    ''' Same rule as pri_OutFlg_Tou, for the 部屋名 in column 2.
    ''' </summary>
    Private pri_OutFlg_Heya As Boolean

    ''' <summary>
    ''' Filter values stored by subSetCondition and read by the data queries and the header.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn

    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' Selected 時間区分 codes, queried one by one in array order by fncOvrGetDataTable; they also
        ''' index pri_TimeKbnCnt, so each must lie in 0 to 7.
        ''' </summary>
        Dim intTimeKbn() As Integer
        ''' <summary>
        ''' Zero or a negative value means no 棟番号 filter, because fncGetSqlWhere only adds the
        ''' condition when the value is above 0; intHeyaNo follows the same rule.
        ''' </summary>
        Dim intTouNo As Integer         '棟指定
        Dim intHeyaNo As Integer         '部屋指定
        ''' <summary>
        ''' Compared with preview in subOvrDataSet to choose the rows where page-break lines are
        ''' drawn.
        ''' </summary>
        Dim ePrintKind As clsEnum.e_print_kind '印刷種類
    End Structure

    '　コンストラクタ
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        '基本クラス呼び出し
        MyBase.New(prm_form)

    End Sub
    '=========================================================================
    ' 機能      : 抽出条件設定をする
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 印刷に使用する抽出条件を設定する
    '
    ' 備考      :
    '=========================================================================
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                                                ByVal prm_strShisetsuNm As String, _
                                                ByVal prm_intSelNo As Integer, _
                                                ByVal prm_strSelNm As String, _
                                                ByVal prm_strDateS As String, _
                                                ByVal prm_strDateE As String, _
                                                ByVal prm_intTimeKbn() As Integer, _
                                                ByVal prm_intTouNo As Integer, _
                                                ByVal prm_intHeyaNo As Integer, _
                                                ByVal prm_ePrintKind As clsEnum.e_print_kind)

        ' Plain copy of the arguments with no validation, so empty dates or names flow straight
        ' into the SQL text and the header.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE

        ' The array reference is kept rather than copied, so changes the caller makes to that
        ' array before printing finishes are seen here.
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        pro_srtCdtn.intTouNo = prm_intTouNo
        pro_srtCdtn.intHeyaNo = prm_intHeyaNo
        pro_srtCdtn.ePrintKind = prm_ePrintKind

    End Sub

    '=========================================================================
    ' 機能      : 初期化前処理をする
    '
    ' 返り値    : True=正常終了,False=異常終了
    '
    ' 機能説明  : 初期化を行う
    '
    ' 備考      :
    '=========================================================================
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            'グリッド開始位置設定
            subSetRowStart(c_list.row_start_item)

            '時間区分名取得
            subGetTimeKbn()

            ' Both flags start set, so the very first data row shows its 棟名 and 部屋名.
            pri_OutFlg_Tou = True
            pri_OutFlg_Heya = True
            ' ReDim discards old values, so each run starts with all eight counters at 0 before
            ' fncOvrGetDataTable increments them.
            ReDim pri_TimeKbnCnt(pri_TimeKbnMax)

            Return True

        Catch ue As clsShard.ThrowException
            ' A ThrowException raised further down gets this class and method appended to its
            ' route and is rethrown unchanged; the same pattern closes every method here.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped into a ThrowException that carries the original as
            ' inner exception and this method as origin.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '=========================================================================
    ' 機能      : データテーブル取得をする
    '
    ' 返り値    : データテーブル
    '
    ' 機能説明  : 印刷用データを取得する
    '
    ' 備考      :
    '=========================================================================
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            '画面からの抽出データを保存
            Dim dtResult As DataTable = New DataTable
            Dim dtReadResult As DataTable
            Dim i As Integer
            Dim strSQLFrom As String
            Dim strSQLWhere As String

            '寄り荷用献立日を取得 PJメニューをもとに献立日を追加取得
            '施設から発注Gを取得
            Dim intShisetsuTbl As Integer = pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtCdtn.srtShisetsu.intNo)

            'PJメニュー献立日取得
            pro_clsCom.subSetDayWkKojinTbl(intShisetsuTbl, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, False, False, False)

            '画面時間区分単位で印刷用データ取得
            For i = 0 To (pro_srtCdtn.intTimeKbn.Length) - 1

                ' The counter restarts here. If a code appears twice in intTimeKbn, its counter
                ' reflects only the second pass, while the rows of both passes stay in dtResult.
                pri_TimeKbnCnt(pro_srtCdtn.intTimeKbn(i)) = 0

                'Sql文字列(Where)
                strSQLWhere = fncGetSqlWhere(pro_srtCdtn.srtShisetsu.intNo, _
                                             pro_srtCdtn.srtDate.strS, False, True, _
                                             pro_srtCdtn.intTimeKbn(i), _
                                             pro_srtCdtn.srtEda.intNo, _
                                             pro_srtCdtn.intTouNo, pro_srtCdtn.intHeyaNo, 0, True)

                ' The base SQL for data kind j_kjn25 is built by clsDbSqlKojin around the WHERE
                ' text from fncGetSqlWhere.
                Dim cls As New clsDbSqlKojin
                'Sql文字列(From)
                strSQLFrom = cls.fncGetSqlString(clsEnum.e_data_kind.j_kjn25, "", strSQLWhere, "", "")

                'ON区切り文字列サーチ
                Dim intOnPos As Integer = strSQLFrom.IndexOf("ORDER")
                'ON前文字列取得
                Dim strSqlSelect As String = strSQLFrom.Substring(0, intOnPos - 1)
                ' Everything from the first "ORDER" on, plus the one character before it, is cut
                ' off and replaced by a fixed sort on JR.棟番号, JR.部屋番号, JJ.フリガナ and JJ.個人コード. If
                ' the text has no "ORDER", IndexOf returns -1 and Substring gets a negative
                ' length; the ArgumentOutOfRangeException is then wrapped by the catch below.
                strSqlSelect = strSqlSelect & "ORDER BY JR.棟番号, JR.部屋番号, JJ.フリガナ, JJ.個人コード"

                'データセット
                dtReadResult = New DataTable

                ' One row per matching individual; only 施設番号, 個人情報_個人コード, 氏名 and フリガナ are read
                ' from it below.
                dtReadResult = pro_clsDb.fncGetQueryData(strSqlSelect, "", clsEnum.e_db_kind.SolvovoDB)

                '取得結果があったとき
                If dtReadResult.Rows.Count > 0 Then
                    ' The output schema is created on the first non-empty result only, so if no
                    ' selected category returns rows, the method returns a table with neither
                    ' columns nor rows.
                    If (dtResult.Columns.Count = 0) Then
                        ' These names must match those read by subOvrDataSet and subSetShnINfo,
                        ' and the 特記事項 and アレルギー項目 names must match the columns fncGetKojinData
                        ' returns.
                        dtResult.Columns.Add("時間区分", GetType(Integer))
                        dtResult.Columns.Add("棟番号", GetType(Integer))
                        dtResult.Columns.Add("部屋番号", GetType(Integer))
                        dtResult.Columns.Add("個人情報_個人コード", GetType(Integer))
                        dtResult.Columns.Add("棟名", GetType(String))
                        dtResult.Columns.Add("部屋名", GetType(String))
                        dtResult.Columns.Add("氏名", GetType(String))
                        dtResult.Columns.Add("フリガナ", GetType(String))
                        dtResult.Columns.Add("食種名", GetType(String))
                        dtResult.Columns.Add("主食料理名", GetType(String))
                        dtResult.Columns.Add("主食特記事項", GetType(String))

                        dtResult.Columns.Add("特記事項1", GetType(String))
                        dtResult.Columns.Add("特記事項2", GetType(String))
                        dtResult.Columns.Add("特記事項3", GetType(String))
                        dtResult.Columns.Add("特記事項4", GetType(String))
                        dtResult.Columns.Add("特記事項5", GetType(String))
                        dtResult.Columns.Add("特記事項6", GetType(String))

                        dtResult.Columns.Add("アレルギー項目1", GetType(String))
                        dtResult.Columns.Add("アレルギー項目2", GetType(String))
                        dtResult.Columns.Add("アレルギー項目3", GetType(String))
                        dtResult.Columns.Add("アレルギー項目4", GetType(String))
                        dtResult.Columns.Add("アレルギー項目5", GetType(String))
                        dtResult.Columns.Add("アレルギー項目6", GetType(String))

                    End If
                    Dim drNew As DataRow
                    Dim j As Integer
                    For j = 0 To dtReadResult.Rows.Count - 1
                        Dim bufTable As New DataTable
                        ' Detail rows for this individual over the filter's whole date range; one
                        ' individual can contribute zero, one or several rows.
                        bufTable = fncGetKojinData(CType(dtReadResult.Rows(j).Item("施設番号"), Integer), _
                                                   CType(dtReadResult.Rows(j).Item("個人情報_個人コード"), Integer), _
                                                   pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                                   pro_srtCdtn.intTimeKbn(i), pro_srtCdtn.srtEda.intNo)

                        For ii As Integer = 0 To bufTable.Rows.Count - 1

                            drNew = dtResult.NewRow

                            ' 時間区分, 棟番号 and 部屋番号 come from the detail row, while the code, 氏名 and
                            ' フリガナ come from the individual row.
                            drNew.Item("時間区分") = CType(bufTable.Rows(ii).Item("時間区分"), Integer)
                            drNew.Item("棟番号") = CType(bufTable.Rows(ii).Item("棟番号"), Integer)
                            drNew.Item("部屋番号") = CType(bufTable.Rows(ii).Item("部屋番号"), Integer)
                            drNew.Item("個人情報_個人コード") = CType(dtReadResult.Rows(j).Item("個人情報_個人コード"), Integer)
                            drNew.Item("棟名") = bufTable.Rows(ii).Item("棟名")
                            drNew.Item("部屋名") = bufTable.Rows(ii).Item("部屋名")
                            drNew.Item("氏名") = dtReadResult.Rows(j).Item("氏名")
                            drNew.Item("フリガナ") = dtReadResult.Rows(j).Item("フリガナ")
                            drNew.Item("食種名") = bufTable.Rows(ii).Item("食種名")
                            drNew.Item("主食料理名") = bufTable.Rows(ii).Item("主食料理名")
                            drNew.Item("主食特記事項") = bufTable.Rows(ii).Item("主食特記事項")

                            drNew.Item("特記事項1") = bufTable.Rows(ii).Item("特記事項1")
                            drNew.Item("特記事項2") = bufTable.Rows(ii).Item("特記事項2")
                            drNew.Item("特記事項3") = bufTable.Rows(ii).Item("特記事項3")
                            drNew.Item("特記事項4") = bufTable.Rows(ii).Item("特記事項4")
                            drNew.Item("特記事項5") = bufTable.Rows(ii).Item("特記事項5")
                            drNew.Item("特記事項6") = bufTable.Rows(ii).Item("特記事項6")

                            drNew.Item("アレルギー項目1") = bufTable.Rows(ii).Item("アレルギー項目1")
                            drNew.Item("アレルギー項目2") = bufTable.Rows(ii).Item("アレルギー項目2")
                            drNew.Item("アレルギー項目3") = bufTable.Rows(ii).Item("アレルギー項目3")
                            drNew.Item("アレルギー項目4") = bufTable.Rows(ii).Item("アレルギー項目4")
                            drNew.Item("アレルギー項目5") = bufTable.Rows(ii).Item("アレルギー項目5")
                            drNew.Item("アレルギー項目6") = bufTable.Rows(ii).Item("アレルギー項目6")

                            dtResult.Rows.Add(drNew)

                            ' Counts detail rows, not individuals, so an individual with three
                            ' detail rows adds 3 to this category's counter.
                            pri_TimeKbnCnt(pro_srtCdtn.intTimeKbn(i)) += 1

                        Next

                    Next

                End If

                ' The per-category result is released before the next category is queried.
                dtReadResult.Dispose()
                dtReadResult = Nothing

            Next

            ' Re-sorts the merged rows so all rows of one 時間区分 are contiguous, which subOvrDataSet
            ' needs to detect category changes. With intTimeKbn = {3, 1}, the rows gathered for 3
            ' come first, but after sorting those for 1 lead.
            If dtResult.Rows.Count > 0 Then
                '時間区分, 棟番号, 部屋番号, フリガナ, 個人情報_個人コード
                '時間区分
                Dim dt As DataTable = dtResult.Copy()
                ' The view reads from a copy because dtResult is cleared below; importing back
                ' into dtResult keeps its own schema.
                Dim dv As DataView = New DataView(dt)
                Dim sort As String = "時間区分, 棟番号, 部屋番号, フリガナ, 個人情報_個人コード"
                dv.Sort = sort
                dtResult.Clear()
                For Each rv As DataRowView In dv
                    'データセット
                    dtResult.ImportRow(rv.Row)
                Next
            End If


            'データセット
            Return dtResult


        Catch ue As clsShard.ThrowException

            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Function

    '=========================================================================
    ' 機能      : Sql文字列(Where)を取得する
    '
    ' 返り値    : Sql文字列(Where)
    '
    ' 機能説明  : 引数の条件でSql文字列(Where)を取得する
    '
    ' 備考      :
    '=========================================================================
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer, ByVal prm_date As String,
                                    ByVal prm_taisyo_komi As Boolean, ByVal prm_spot_komi As Boolean,
                                    ByVal prm_time_kbn As Integer, ByVal prm_KonEda As Integer,
                                    Optional ByVal prm_tou As Integer = 0, Optional ByVal prm_heya As Integer = 0,
                                    Optional ByVal prm_KojinCd As Integer = 0, Optional ByVal prm_rireki_ari As Boolean = True) As String

        Dim dbMainClass As New clsDbMain

        Dim SQLWhere As String = String.Empty
        Dim posOn As String

        Dim strShoriteishu As String
        Dim strDateKey As String

        ' The first part filters the individual, history and processing tables. Each optional
        ' filter below is added only when its argument is above 0 or True.
        SQLWhere = String.Format("M_個人情報.施設番号 = {0} ", prm_sisetu)
        If prm_tou > 0 Then
            SQLWhere = SQLWhere & String.Format(" AND M_個人履歴.棟番号 = {0} ", prm_tou)
        End If
        If prm_heya > 0 Then
            SQLWhere = SQLWhere & String.Format(" AND M_個人履歴.部屋番号 = {0} ", prm_heya)
        End If

        'KojinCdが0より大きければ
        If prm_KojinCd > 0 Then
            ' fncOvrGetDataTable passes 0 here, so no single-person filter is added.
            SQLWhere = SQLWhere & String.Format(" AND M_個人情報.個人コード= {0} ", prm_KojinCd)
        End If

        ' Builds the IN list for 処理種別. The teishi code is always present, and taisyo_hen and
        ' sp_hen are appended when their flags are set. With the call in fncOvrGetDataTable
        ' (taisyo False, spot True), the list holds teishi and sp_hen.
        strShoriteishu = CType(clsEnum.e_shorihenkou_kbn.teishi, Integer).ToString
        If prm_taisyo_komi Then  ' 対象欄に値がある
            strShoriteishu = strShoriteishu & "," & CType(clsEnum.e_shorihenkou_kbn.taisyo_hen, Integer).ToString
        End If
        If prm_spot_komi Then
            strShoriteishu = strShoriteishu & "," & CType(clsEnum.e_shorihenkou_kbn.sp_hen, Integer).ToString
        End If
        SQLWhere = SQLWhere & String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", strShoriteishu)

        '履歴がない場合でも該当個人を載せる場合
        If prm_rireki_ari Then
            ' With the default True, only individuals that have a 個人履歴 row with a facility pass.
            SQLWhere = SQLWhere & " AND M_個人履歴.施設番号 IS NOT NULL "
        End If

        '完食記録は朝,昼,夕のいずれかで呼ばれるしかないので
        strDateKey = String.Empty
        posOn = String.Empty
        ' Both keys are simply the 時間区分 as text: posOn is appended to the date, and strDateKey is
        ' the single value of the IN list below.
        strDateKey = CType(prm_time_kbn, String)
        posOn = CType(prm_time_kbn, String)

        ' A Tab separates the first part from a second part written with unqualified column names
        ' (施設番号, 変更日, 時間区分, 処理種別); the whole string goes on to fncGetSqlString.
        SQLWhere = SQLWhere & ControlChars.Tab
        '各変更が下記日付の場合に表示の対象とする
        '以下の条件に当てはまるデータがある場合
        '1. 個人処理区分M.処理種別が2,3かつ「変更日＆時間区分」が下記＆下記と同じ時間区分
        ' －対象の変更
        '2. 臨時・スポットの変更が下記日付かつ（下記時間区分）
        ' －スポットの変更
        '3. 食止の変更
        SQLWhere = SQLWhere & _
                      (String.Format("施設番号={0} ", prm_sisetu)) & Environment.NewLine
        SQLWhere = SQLWhere & "AND ("
        SQLWhere = SQLWhere & _
                    (String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}{1}' AND 処理種別 IN (2,3)) ", fncEscSql(prm_date), posOn))
        SQLWhere = SQLWhere & _
            (String.Format("OR (変更日='{0}'", fncEscSql(prm_date)))
        SQLWhere = SQLWhere & _
            String.Format(" AND 時間区分 IN ({0}) AND 処理種別 IN ({1}))", strDateKey, If(prm_spot_komi, "3,4", "2,3"))

        ' Closes the AND ( group, so the two alternatives are evaluated together.
        SQLWhere = SQLWhere & ")"

        Return SQLWhere

    End Function

    '=========================================================================
    ' 機能      : SQL文字列値のエスケープ
    '
    ' 返り値    : エスケープ後の文字列
    '
    ' 機能説明  : 単一引用符を二重にする
    '
    ' 備考      :
    '=========================================================================
    Private Function fncEscSql(ByVal prm_str As String) As String
        ' Nothing passes through unchanged, and String.Format then renders it as an empty string
        ' between the quotes.
        If prm_str Is Nothing Then Return prm_str
        ' Doubling single quotes stops a quote inside a value from ending the SQL literal.
        Return prm_str.Replace("'", "''")
    End Function


    '=========================================================================
    ' 機能      : ヘッダーの項目を設定する
    '
    ' 返り値    : なし
    '
    ' 機能説明  : ヘッダーの項目を設定する
    '
    ' 備考      :
    '=========================================================================
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' Header row 2 holds the title and facility name; row 3 holds the date, menu name and
            ' print date.
            Dim intRow As Integer = 2

            'タイトル
            subHeadItemSetTitle(c_header_col.title, intRow, "")
            ' Placed one row above the title, in column 8 with offset value 9.
            subHeadItemSetOuin_S(c_header_col.ouin, intRow - 1, c_header_col.ouin_offx, 0)

            '施設名
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm, False)
            intRow = intRow + 1

            ' Only the start date is shown, as a Japanese date followed by its weekday in
            ' brackets; the end of the date range never appears in the header.
            subHeadItemSetItem(c_header_col.date_YM, intRow, _
               String.Format("{0}{1}", _
                             pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True), _
                             pro_clsDate.fncGetYoubiName(pro_srtCdtn.srtDate.strS, clsEnum.e_week_fmt.kakko)), False)

            '選択メニュー名********
            subHeadItemSetItem(c_header_col.selmenu, intRow, pro_srtCdtn.srtEda.strNm, False)

            '印刷日付設定
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)

        Catch ue As clsShard.ThrowException

            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    '=========================================================================
    ' 機能      : データ項目を設定する
    '
    ' 返り値    : なし
    '
    ' 機能説明  : データ項目を設定する
    '
    ' 備考      :
    '=========================================================================
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim strCurrentTou As String = String.Empty
            Dim strBefTou As String = String.Empty
            Dim strCurrentHeya As String = String.Empty
            Dim strBefHeya As String = String.Empty
            Dim intCurJikanKbn As Integer = 0
            Dim intBefJikanKbn As Integer = 0
            ' intPageRow counts rows toward the 40-row reprint of 棟名 and 部屋名. intNuHanger counts
            ' rows written for the current 時間区分 and drives the closing lines.
            Dim intPageRow As Integer = 0
            Dim intNuHanger As Integer = 0
            Dim rowStart As Integer

            ' First data row of the grid, used below to tell whether any rows have been written
            ' since the grid began.
            rowStart = fncGetRowStart()

            Dim intLineRow As Integer = 0

            strBefTou = ""
            strBefHeya = ""
            intBefJikanKbn = 0
            intPageRow = 0
            intNuHanger = 0

            'データセットから取得
            For intRow As Integer = 0 To prm_dt.Rows.Count - 1
                ' Groups are detected by the 棟名 and 部屋名 text, not by the 棟番号 and 部屋番号 the rows
                ' were sorted by.
                intCurJikanKbn = CType(prm_dt.Rows(intRow).Item("時間区分"), Integer)
                strCurrentTou = prm_dt.Rows(intRow).Item("棟名").ToString
                strCurrentHeya = prm_dt.Rows(intRow).Item("部屋名").ToString

                ' A new 時間区分 starts: the previous category, if any, is closed and a new page
                ' begun, then subPageFormat stretches the grid and the category name goes to
                ' column 5, row 3. On the first row intBefJikanKbn is 0, so nothing is closed; a
                ' row whose own 時間区分 is 0 never enters this branch.
                If intCurJikanKbn <> intBefJikanKbn Then
                    '時間区分が変わったとき
                    If intBefJikanKbn > 0 Then

                        '前区分が0より大きい場合
                        If intNuHanger / 40 >= 1 Then
                            ' Closing a category of 40 or more rows: NHA becomes ceiling(n / 40) -
                            ' 1. For n = 95, 95 \ 40 = 2, the remainder 15 raises it to 3, minus 1
                            ' gives 2, and intNuHanger becomes 2 * 40 + 1 = 81. For n = 80 the
                            ' results are 1 and 41; for n = 40 they are 0 and 1.
                            Dim NHA As Double = (intNuHanger \ 40)
                            Dim NHB As Double = CType((intNuHanger Mod 40), Double)
                            If NHB > 0 Then
                                NHA = NHA + 1.0
                            End If
                            NHA = NHA - 1
                            intNuHanger = (CInt((NHA) * 40) + 1)
                            ' intNuHanger, now the first row of the last page block, goes to
                            ' subNewPageLine together with c_header_col.timekbn, c_list.col_max
                            ' and c_list.row_max.
                            subNewPageLine(c_header_col.timekbn, c_list.col_max, c_list.row_max, intNuHanger, 0, False)
                            ' One page-break line per page boundary; for n = 40, NHA is 0 and no
                            ' line is drawn.
                            For koumoku As Integer = 1 To CInt(NHA)

                                If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                                    ' Preview draws the lines every 45 rows: under rows 45, 90,
                                    ' 135 and so on.
                                    intLineRow = (koumoku * 45)
                                Else

                                    ' Printed output draws under row 45 and then every 40 rows
                                    ' (45, 85, 125 ...), so n = 95 gives lines under rows 45 and
                                    ' 85.
                                    intLineRow = (c_list.row_max_All + (c_list.row_max * (koumoku - 1)))

                                End If
                                subSetLineBottom(c_list.col_start_pos, c_list.col_max, intLineRow, pri_bdPageLine, pri_xlcLine, False)
                            Next
                        Else
                            ' With fewer than 40 rows, a group line under the last written row
                            ' closes the category.
                            subSetLineBottom(c_list.col_start_pos, c_list.col_max, pro_intRowCnt - 1, pri_bdGroupLine, pri_xlcLine, False)
                        End If
                        ' Each 時間区分 starts on a new page of Sheet1.
                        subNewPage("Sheet1")

                        ' Clearing the previous keys forces the 棟名 and 部屋名 change branches for the
                        ' new category's first row, so both print again. Resetting intBefJikanKbn
                        ' to 0 lets the code below format the new category.
                        strBefTou = ""
                        strBefHeya = ""
                        intBefJikanKbn = 0
                        intPageRow = 0
                        intNuHanger = 0
                    End If

                    '改ページn(時間区分ごとのレコード数)
                    subPageFormat(pri_TimeKbnCnt(intCurJikanKbn))

                    '時間区分項目
                    subDataItemSet(c_header_col.timekbn, 3, pri_TimeKbnNm(intCurJikanKbn),
                                    False, pri_xlcItem, pri_xlcItem)

                End If

                ' On a 棟名 change, a group line is drawn under the previous row across columns 1 to
                ' 8. This happens only when the rows written since the grid start are fewer than
                ' this category's count and at least one row exists. With count 12, start row 6
                ' and pro_intRowCnt 9, 3 < 12 and 9 > 6, so row 8 gets the line.
                If strCurrentTou <> strBefTou Then
                    '棟名が変わったとき

                    If (pro_intRowCnt - rowStart) < pri_TimeKbnCnt(intCurJikanKbn) AndAlso pro_intRowCnt > rowStart Then
                        'サマリー：件数が1ページに収まる場合に罫線を引く
                        '棟最後
                        subSetLineBottom(c_list.col_start_pos, c_list.col_max, pro_intRowCnt - 1, pri_bdGroupLine, pri_xlcLine, False)
                    End If
                    pri_OutFlg_Tou = True
                End If

                ' Same test for a 部屋名 change, but the line starts at column 2, leaving the 棟名
                ' column without it.
                If strCurrentHeya <> strBefHeya Then
                    '部屋名が変わったとき
                    If (pro_intRowCnt - rowStart) < pri_TimeKbnCnt(intCurJikanKbn) AndAlso pro_intRowCnt > rowStart Then
                        'サマリー：件数が1ページに収まる場合に罫線を引く
                        '部屋最後
                        subSetLineBottom(2, c_list.col_max, pro_intRowCnt - 1, pri_bdGroupLine, pri_xlcLine, False)
                    End If
                    pri_OutFlg_Heya = True

                End If

                'データ設定
                subSetShnINfo(prm_dt.Rows(intRow), intCurJikanKbn)

                ' After each 40 rows both flags are set, so the next block starts with its 棟名 and
                ' 部屋名 whether or not they changed.
                intPageRow += 1
                If intPageRow = 40 Then
                    pri_OutFlg_Tou = True
                    pri_OutFlg_Heya = True
                    intPageRow = 0
                End If

                ' If fncPrgrsBarCountUp returns False, the method exits at once and the closing
                ' lines below are skipped for that run.
                intNuHanger += 1
                strBefTou = strCurrentTou
                strBefHeya = strCurrentHeya
                intBefJikanKbn = intCurJikanKbn

                'プログレスバーカウントアップ
                If Not fncPrgrsBarCountUp() Then Exit Sub

            Next

            ' The last category is closed with the same arithmetic as at a category change. With
            ' an empty table intNuHanger is 0, so only the group line under pro_intRowCnt - 1 is
            ' drawn.
            If intNuHanger / 40 >= 1 Then
                Dim NHA As Double = (intNuHanger \ 40)
                Dim NHB As Double = CType((intNuHanger Mod 40), Double)
                If NHB > 0 Then
                    NHA = NHA + 1.0
                End If
                NHA = NHA - 1
                intNuHanger = (CInt((NHA) * 40) + 1)
                subNewPageLine(c_header_col.timekbn, c_list.col_max, c_list.row_max, intNuHanger, 0, False)
                For koumoku As Integer = 1 To CInt(NHA)

                    If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                        intLineRow = (koumoku * 45)
                    Else

                        intLineRow = (c_list.row_max_All + (c_list.row_max * (koumoku - 1)))

                    End If
                    subSetLineBottom(c_list.col_start_pos, c_list.col_max, intLineRow, pri_bdPageLine, pri_xlcLine, False)
                Next
            Else
                subSetLineBottom(c_list.col_start_pos, c_list.col_max, pro_intRowCnt - 1, pri_bdGroupLine, pri_xlcLine, False)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '=========================================================================
    ' 機能      : 個人データを取得する
    '
    ' 返り値    : 個人データ
    '
    ' 機能説明  : 食事欠食のための情報をとる
    '             対象欄のデータがあれば登録されている数ではなく対象で上書きして取得する
    ' 備考      :
    '=========================================================================
    Private Function fncGetKojinData(ByVal prm_intShisetuNo As Integer, _
                                     ByVal prm_intKojinCode As Integer, _
                                     ByVal prm_strDateS As String, _
                                     ByVal prm_strDateE As String, _
                                     ByVal prm_intTimeKbn As Integer, _
                                     ByVal prm_intEdaNo As Integer) As DataTable

        ' Starts as an empty table that the query result replaces; on failure the exception is
        ' rethrown, so the empty table is not returned.
        fncGetKojinData = New DataTable

        Try

            Dim strWhere As String = String.Empty

            ' Integers go into the text directly and the date strings through fncEscSql; BETWEEN
            ' includes both ends of the date range.
            strWhere = String.Format("WK.施設番号 = {0} ", prm_intShisetuNo.ToString)
            strWhere = strWhere & String.Format(" AND WK.献立日 BETWEEN '{0}' AND '{1}' ", fncEscSql(prm_strDateS), fncEscSql(prm_strDateE))
            strWhere = strWhere & String.Format(" AND WK.時間区分 = {0} ", prm_intTimeKbn.ToString)
            strWhere = strWhere & String.Format(" AND WK.献立枝番 = {0} ", prm_intEdaNo.ToString)
            strWhere = strWhere & String.Format(" AND WK.個人コード = {0} ", prm_intKojinCode.ToString)

            '表示用データを取得する
            fncGetKojinData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print138, "", strWhere, "", "", "", clsEnum.e_db_kind.SolvovoDB)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Function

    '空白データ追加モジュール
    '=========================================================================
    ' 機能      : 空白データ追加後ページフォーマット実行をする
    '
    ' 返り値    :
    '
    ' 機能説明  : ページフォーマットを行う
    '
    ' 備考      :
    '=========================================================================
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        '改ページ_行挿入(テーブル行位置，空白を入れる行数,基本の行数)

        Dim cntrow As Long

        Try
            ' A category of up to 40 rows fits the template grid, so nothing is inserted.
            If prm_RowCnt <= c_list.row_max Then Exit Sub

            ' One copied row is inserted, just after the grid start, for each row beyond 40, so a
            ' category of 95 rows inserts 55. The count comes from pri_TimeKbnCnt, so that counter
            ' has to match the rows actually written.
            For cntrow = c_list.row_max + 1 To prm_RowCnt

                subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)

            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes one data row at pro_intRowCnt across columns 1 to 8 (棟名, 部屋名, 氏名, 食種名, 主食料理名, 主食特記事項,
    ''' joined 特記事項, joined アレルギー項目), then advances pro_intRowCnt.
    ''' </summary>
    Private Sub subSetShnINfo(ByVal prm_Meisai As DataRow, ByVal prm_TimeKbn As Integer)
        Dim colIdx As Integer
        Try
            colIdx = 0

            With prm_Meisai

                colIdx = colIdx + 1
                ' The 棟名 cell is filled only for the first row of a group or page block. The flag
                ' is cleared either way, so the rows that follow leave column 1 empty.
                If pri_OutFlg_Tou = True Then
                    subDataItemSet(colIdx, pro_intRowCnt, .Item("棟名").ToString, _
                                False, pri_xlcItem, pri_xlcItem)
                End If
                pri_OutFlg_Tou = False

                colIdx = colIdx + 1
                ' Same rule for the 部屋名 in column 2.
                If pri_OutFlg_Heya = True Then
                    subDataItemSet(colIdx, pro_intRowCnt, .Item("部屋名").ToString, _
                    False, pri_xlcItem, pri_xlcItem)
                End If
                pri_OutFlg_Heya = False

                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, .Item("氏名").ToString, _
                False, pri_xlcItem, pri_xlcItem)

                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, .Item("食種名").ToString, _
                False, pri_xlcItem, pri_xlcItem)

                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, .Item("主食料理名").ToString, _
                False, pri_xlcItem, pri_xlcItem)

                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, .Item("主食特記事項").ToString, _
                False, pri_xlcItem, pri_xlcItem)

                Dim strDisp As String

                ' DBNull values become empty strings through ToString and are therefore skipped by
                ' the join.
                strDisp = GetDispTokkiJikou(.Item("特記事項1").ToString, .Item("特記事項2").ToString, _
                                            .Item("特記事項3").ToString, .Item("特記事項4").ToString, _
                                            .Item("特記事項5").ToString, .Item("特記事項6").ToString)
                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, strDisp, _
                       False, pri_xlcItem, pri_xlcItem)

                Dim strDispArrelgy As String

                ' Allergy items are joined with the same comma rule as the notes and land in
                ' column 8, the grid's last column.
                strDispArrelgy = GetDispTokkiJikou(.Item("アレルギー項目1").ToString, .Item("アレルギー項目2").ToString, _
                                            .Item("アレルギー項目3").ToString, .Item("アレルギー項目4").ToString, _
                                            .Item("アレルギー項目5").ToString, .Item("アレルギー項目6").ToString)
                colIdx = colIdx + 1
                subDataItemSet(colIdx, pro_intRowCnt, strDispArrelgy, _
                       False, pri_xlcItem, pri_xlcItem)

                ' subOvrDataSet reads pro_intRowCnt - 1 as the last written row, so this increment
                ' must stay after the cells are written.
                pro_intRowCnt = pro_intRowCnt + 1

            End With


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub


    '=========================================================================
    ' 機能      : 時間区分の名前を取得する
    '
    ' 返り値    :
    '
    ' 機能説明  : 時間区分の配列に名前をセット
    '
    ' 備考      :
    '=========================================================================
    Private Sub subGetTimeKbn()

        Try

            '時間区分WHERE、ORDER文セット
            Dim strTimeWhere As String = "時間区分 > 0"


            ' A fresh array of 8 slots on each call; codes missing from the master stay Nothing.
            ReDim pri_TimeKbnNm(pri_TimeKbnMax)

            '処理結果を返す
            Using dtTimeKbn As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", strTimeWhere, "", "", "", clsEnum.e_db_kind.SolvovoDB)

                For i As Integer = 0 To dtTimeKbn.Rows.Count - 1
                    ' Each master row stores its name at the index equal to its 時間区分; only codes
                    ' above 0 are read, per the filter string. A code above 7 throws
                    ' IndexOutOfRangeException, which is wrapped below.
                    pri_TimeKbnNm(CType(dtTimeKbn.Rows(i).Item("時間区分"), Integer)) = CType(dtTimeKbn.Rows(i).Item("時間区分名"), String)
                Next

            End Using


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '=========================================================================
    ' 機能      : 特記事項表示処理
    '
    ' 返り値    :
    '
    ' 機能説明  : 特記事項を表示する文字列を作成する。
    '
    ' 備考      :
    '=========================================================================
    Private Function GetDispTokkiJikou(ByVal prm_strTokki1 As String, _
                                       ByVal prm_strTokki2 As String, _
                                       ByVal prm_strTokki3 As String, _
                                       ByVal prm_strTokki4 As String, _
                                       ByVal prm_strTokki5 As String, _
                                       ByVal prm_strTokki6 As String) As String

        ' Joins the non-empty values in order 1 to 6 with commas. ("A", "", "B", "", "", "")
        ' builds "A,B," and becomes "A,B" once the trailing comma is dropped; six empty values
        ' give an empty string. A Nothing argument throws on .Length, and that exception is
        ' wrapped below.
        Dim strTMP As String = ""

        Try
            Dim strRtn As String = ""


            If prm_strTokki1.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki1)
            End If

            If prm_strTokki2.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki2)
            End If

            If prm_strTokki3.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki3)
            End If

            If prm_strTokki4.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki4)
            End If

            If prm_strTokki5.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki5)
            End If

            If prm_strTokki6.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strTokki6)
            End If

            ' Trims the single trailing comma; the length check keeps Substring from getting -1
            ' when nothing was added.
            If strRtn.Length > 0 Then
                strTMP = strRtn.Substring(0, strRtn.Length - 1)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strTMP

    End Function

    '=========================================================================
    ' 機能      : アレルギー項目表示処理
    '
    ' 返り値    :
    '
    ' 機能説明  : アレルギー項目を表示する文字列を作成する。
    '
    ' 備考      :
    '=========================================================================
    Private Function GetDispArrelgy(ByVal prm_strArrelgy1 As String, _
                                       ByVal prm_strArrelgy2 As String, _
                                       ByVal prm_strArrelgy3 As String, _
                                       ByVal prm_strArrelgy4 As String, _
                                       ByVal prm_strArrelgy5 As String, _
                                       ByVal prm_strArrelgy6 As String) As String

        Dim strTMP As String = ""

        Try
            Dim strRtn As String = ""


            If prm_strArrelgy1.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy1)
            End If

            If prm_strArrelgy2.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy2)
            End If

            If prm_strArrelgy3.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy3)
            End If

            If prm_strArrelgy4.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy4)
            End If

            If prm_strArrelgy5.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy5)
            End If

            If prm_strArrelgy6.Length > 0 Then
                strRtn = strRtn & String.Format("{0},", prm_strArrelgy6)
            End If


            If strRtn.Length > 0 Then
                strTMP = strRtn.Substring(0, strRtn.Length - 1)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strTMP

    End Function

End Class
