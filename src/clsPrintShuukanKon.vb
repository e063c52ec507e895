''' <summary>
''' 献立週間
''' </summary>
Public Class clsPrintShuukanKon
    Inherits clsBasePrint

    'Classスコープ定数定義
    Const PRI_ALLERGIE_MARK As String = "A"             'アレルギーマーク(発生すればblnAllergieマークフラグを使用し"A"）
    ''' <summary>
    ''' Number of menu days placed side by side on one page: subOvrDataSet prints the page when a
    ''' new date arrives while column index 4 (the fifth day) is already filled.
    ''' </summary>
    Const PRI_COL_MAX As Integer = 5                    'データセットは５日単位で行う

    '印刷項目座標
    Private Enum c_list
        row_start_header = 1
        ''' <summary>
        ''' First sheet row of the detail area: subSetData writes detail entry j of each day to row
        ''' 7 + j, and fncOvrInitBefore registers the same row with the base class.
        ''' </summary>
        row_start_item = 7
        ''' <summary>
        ''' Footer row for nutrient values when no extra rows are inserted; subSetData uses the same
        ''' value 62 as a literal.
        ''' </summary>
        row_start_footer = 62
        ''' <summary>
        ''' Detail rows that fit the template; subPageFormat and subSetData use 55 and 56 as
        ''' literals that follow this value, so all three must change together.
        ''' </summary>
        row_max = 55
    End Enum
    Private Enum c_list_col
        title = 12
        konYM = 1
        eda = 10
        school = 33
        printymd = 37
        page = 38
        ouin = 31

        konday = 1
        ''' <summary>
        ''' Columns taken by one day: day i starts at column 1 + i * 8, so the third day (i = 2) has
        ''' its name at 17, quantity at 23 and grams at 24.
        ''' </summary>
        konday_interval = 8
        ryo_nm = 1
        hitori = 7
        hitorig = 8
        eiyo_start = 1
        eiyo_interval = 4
    End Enum

    '栄養その他
    Private pri_srtCdtn As srtCdtn                      '出力条件
    ''' <summary>
    ''' Holds the day columns of the page being built; it is set to Nothing after each printed page
    ''' so that ReDim Preserve starts again from index 0.
    ''' </summary>
    Private pri_srtPrintData() As srtPrintData          '印刷データ

    ''' <summary>
    ''' Passes the owning print form straight to the base class; this class adds no construction
    ''' state of its own.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 出力条件設定
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
                               ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, _
                               ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String)

        '条件書き込み
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        ' Stores the school, eda and date range that the data query, the header, the per-day line
        ' count and the nutrient calculation all read, so this must be called before printing
        ' runs.
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE


    End Sub

    ''' <summary>
    ''' 初期処理前に行う追加処理
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Registers row 7, the first detail row that subSetData also writes to, as the starting
        ' row in the base class before its own initialisation.
        Try

            '開始行・列の設定
            subSetRowStart(c_list.row_start_item)

            Return True

        Catch ex As clsShard.ThrowException
            ' Adds this class and method name to the exception's route and rethrows, so the route
            ' builds up as the exception passes through each method's catch block.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that records this location, so
            ' callers only ever see that one exception type from here.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    ''' <summary>
    ''' ＤＢデータ取得処理（要オーバーライド）
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            ' The WHERE clause limits menu-food rows to the chosen school, eda and date range, and
            ' the added condition keeps only rows with 個付番号 0. subOvrDataSet expects rows grouped
            ' by 献立日 and, within a day, by 料理番号; a date that reappears later would open another
            ' column.
            Dim strSql As String = ""

            'SQL文Where句作成
            strSql = pro_clsPrintFunc.fncGetSqlWhere( _
                                    "T_献立食品", _
                                    pri_srtCdtn.srtSchool.intNo, _
                                    pri_srtCdtn.srtEda.intNo, _
                                    pri_srtCdtn.srtDate.strS, _
                                    pri_srtCdtn.srtDate.strE _
            )

            'Where個付除外
            strSql &= "AND T_献立食品.個付番号 =0 " & Environment.NewLine

            'データセット取得
            Return pro_clsDb.fncGetTblData( _
                                            clsEnum.e_data_kind.p_Print2_yti, _
                                            , strSql _
            )

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目設定処理（要オーバーライド）
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            '行列上で使っているが処理後 +1 なので初期値0

            Dim intOutCol As Integer = 0
            Dim intPage As Integer = 0

            '------------------------------------------------------------------
            'タイトル
            '------------------------------------------------------------------
            intOutCol += 1
            ' intOutCol is passed in the position the data setters use for the row, so the title
            ' and seal go on row 1 and, after += 2, the remaining header fields go on row 3.
            Call subHeadItemSetTitle(c_list_col.title, intOutCol)
            Call subHeadItemSetOuin(c_list_col.ouin, intOutCol)

            intOutCol += 2
            ' The menu year-month header text is built from the whole date range condition rather
            ' than from any single row.
            Call subHeadItemSetItem(c_list_col.konYM, intOutCol, fncGetYmdJp(pri_srtCdtn.srtDate))
            Call subHeadItemSetPrintDate(c_list_col.printymd, intOutCol)
            Call subHeadItemSetPage(c_list_col.page, intOutCol)
            Call subHeadItemSetItem(c_list_col.eda, intOutCol, pri_srtCdtn.srtEda.strNm)
            Call subHeadItemSetItem(c_list_col.school, intOutCol, pri_srtCdtn.srtSchool.strNm)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' データ項目設定処理（要オーバーライド）
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try

            '行列上で使っているが処理後 +1 なので初期値0
            Dim strKonday As String = ""            '献立日
            ' Starts empty so that the first record always opens a new day column.
            Dim strKonday_Bf As String = ""         '献立日前レコード
            Dim intRyoNo As Integer = 0             '料理番号
            ' Reset to 0 for each day, so the first dish of every day gets a heading row; a dish
            ' number of 0 would get none.
            Dim intRyoNo_Bf As Integer = 0          '料理番号前レコード
            ' intRow indexes the current day's detail array, and intCol is the day's position on
            ' the page, from 0 to 4.
            Dim intRow As Integer = 0
            Dim intCol As Integer = 0
            ' Largest detail-line count of any day on the current page; subSetData uses it to
            ' insert template rows and move the footer down.
            Dim lngMeisaiCnt As Long = 0            '最大明細行
            ' Dish heading rows show the dish name inside 【】 brackets.
            Dim strRyo As String = "【{0}】"        '料理フォーマット
            Dim strNm As String                     '献立名
            Dim lngConCnt As Long                   '献立行

            For i As Integer = 0 To prm_dt.Rows.Count - 1

                With prm_dt.Rows(i)

                    '日付
                    strKonday = .Item("献立日").ToString

                    '料理番号退避
                    intRyoNo = Integer.Parse(.Item("料理番号"))

                    If strKonday <> strKonday_Bf Then
                        ' A sixth date is found with intCol at 4: the five collected days are
                        ' printed, a new page is started and all counters are reset before this
                        ' date is placed.
                        If intCol = PRI_COL_MAX - 1 Then
                            '１ページ印刷
                            Call subSetData(pri_srtPrintData, lngMeisaiCnt)
                            Call subNewPage()
                            pri_srtPrintData = Nothing
                            intCol = 0
                            intRow = 0
                            lngMeisaiCnt = 0
                        End If

                        ' intRow > 0 means the current column already holds entries, so the new
                        ' date moves one column right; on the first record and right after a page
                        ' break intRow is 0 and column 0 is reused.
                        If intRow > 0 Then
                            intCol += 1
                        End If

                        ' Adds the new day's slot and keeps the days already collected for this
                        ' page.
                        ReDim Preserve pri_srtPrintData(intCol)
                        pri_srtPrintData(intCol).strKonday = strKonday

                        '明細出力ライン数をカウント
                        lngConCnt = 0
                        ' The line count used to size the page comes from fncGetKonMeisaiCnt for
                        ' this day, not from the rows counted in this loop.
                        lngConCnt = pro_clsPrintFunc.fncGetKonMeisaiCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, strKonday, False, clsEnum.e_kon_kind.yotei, True)
                        If lngMeisaiCnt < lngConCnt Then
                            lngMeisaiCnt = lngConCnt
                        End If

                        ' Detail numbering and the previous-dish marker start again for each day.
                        intRow = 0
                        intRyoNo_Bf = 0
                    End If

                    ' A change of dish number adds a heading row (blnRyoFlg True) before the food
                    ' row, so each dish takes one line plus one line per food.
                    If intRyoNo <> intRyoNo_Bf Then
                        ReDim Preserve pri_srtPrintData(intCol).srtMeisai(intRow)

                        ' Heading rows carry only a name; subSetData writes no quantity or grams
                        ' for them.
                        pri_srtPrintData(intCol).srtMeisai(intRow).blnRyoFlg = True
                        pri_srtPrintData(intCol).srtMeisai(intRow).strRyoNm = String.Format(strRyo, .Item("料理名").ToString)
                        intRow += 1
                    End If

                    '配列再定義
                    ReDim Preserve pri_srtPrintData(intCol).srtMeisai(intRow)

                    pri_srtPrintData(intCol).srtMeisai(intRow).blnRyoFlg = False
                    ' Either allergy flag set to 1 gives the prefix "A " and otherwise two spaces,
                    ' so with the two leading spaces below food names line up: "  A name" against
                    ' "    name".
                    strNm = If(.Item("アレルギーフラグ") = 1 Or .Item("複合食品アレルギーフラグ") = 1, PRI_ALLERGIE_MARK & Space(1), Space(2))
                    pri_srtPrintData(intCol).srtMeisai(intRow).strRyoNm = Space(2) & strNm & .Item("呼び名").ToString


                    '一人分量
                    Dim strHitori As String = ""
                    Dim decHitori As Decimal
                    ' Quantity text is set only when a unit is present (value > 0); otherwise
                    ' strHitori stays unset. The "0.##" format drops trailing zeros, so 12.50
                    ' becomes "12.5" and 3 becomes "3", followed by the unit name.
                    If .Item("一人分量単位") > 0 Then
                        ' When 個付フラグ is set, the 個付 quantity columns are used in place of the
                        ' normal per-person values; the grams below follow the same choice.
                        If .Item("個付フラグ") = False Then
                            decHitori = Decimal.Parse(.Item("一人分量"))
                            strHitori = decHitori.ToString("0.##") & .Item("一人分量単位名").ToString
                        Else
                            decHitori = Decimal.Parse(.Item("個付一人分量"))
                            strHitori = decHitori.ToString("0.##") & .Item("一人分量単位名").ToString
                        End If
                        pri_srtPrintData(intCol).srtMeisai(intRow).strHitori = strHitori
                    End If

                    '一人分量g
                    If .Item("個付フラグ") = False Then
                        pri_srtPrintData(intCol).srtMeisai(intRow).dblHitoriG = Double.Parse(.Item("一人分量g"))
                    Else
                        pri_srtPrintData(intCol).srtMeisai(intRow).dblHitoriG = Double.Parse(.Item("個付一人分量g"))
                    End If

                    ' The row index moves past the food row, and the current date and dish are
                    ' kept so the next record can detect a change.
                    intRow += 1
                    strKonday_Bf = strKonday
                    intRyoNo_Bf = intRyoNo

                    ' If the progress bar signals a stop, the method leaves at once and the page
                    ' still being collected is not printed.
                    If Not fncPrgrsBarCountUp() Then Exit Sub

                End With

            Next

            ' Prints the last group of days, which never reaches the page-break branch inside the
            ' loop.
            Call subSetData(pri_srtPrintData, lngMeisaiCnt)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' ページ単位の印刷フォーマットを作成する
    ''' </summary>
    ''' <param name="prm_RowCnt">明細行数</param>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        Try

            ' Each line over 55 adds one copied template row just below the start row: 58 lines
            ' run the loop for 56, 57 and 58, inserting 3 rows.
            If prm_RowCnt > c_list.row_max Then
                For i As Long = 56 To prm_RowCnt
                    '行：明細行を追加
                    subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)

                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 印刷データ設定処理
    ''' </summary>
    ''' <param name="prm_MeisaiCnt">明細行数</param>
    Private Sub subSetData(ByVal prm_srtPrintData() As srtPrintData, ByVal prm_MeisaiCnt As Long)

        Try

            Dim intFooterRow As Integer = 0             'フッダ行
            Dim dblEiyo() As Double                     '印刷栄養値
            Dim dtKon As Date
            Dim intRow As Integer
            Dim strKonday As String                     '献立日


            ' Rows must be inserted before writing so that the detail rows and the footer row
            ' computed below match the enlarged template.
            Call subPageFormat(prm_MeisaiCnt)

            ' The footer moves down by the same number of rows that subPageFormat inserted: 58
            ' lines put it at 62 + 3 = 65.
            If prm_MeisaiCnt > 55 Then
                intFooterRow = 62 + (prm_MeisaiCnt - 55)
            Else
                intFooterRow = 62
            End If

            For i As Integer = 0 To prm_srtPrintData.Length - 1

                ' Despite its name, intRow here is a column offset: 0, 8, 16, and so on for each
                ' day.
                intRow = i * c_list_col.konday_interval

                ' strKonday must be in yyyyMMdd form; the two day digits are parsed as an integer,
                ' so "05" becomes "5日", and ParseExact below throws on any other form.
                strKonday = Integer.Parse(prm_srtPrintData(i).strKonday.Substring(6, 2)) & "日"
                dtKon = Date.ParseExact(prm_srtPrintData(i).strKonday, "yyyyMMdd", Nothing)
                strKonday = strKonday & " " & pro_clsDate.fncGetYoubiName(dtKon, clsEnum.e_week_fmt.kakko)


                ' The day label goes on row 5 in the day's first column.
                Call subDataItemSet(c_list_col.konday + intRow, 5, strKonday)


                ' Each detail entry j goes to row 7 + j; food rows also get quantity text in
                ' column 7 and grams in column 8 of the day's block.
                For j As Integer = 0 To prm_srtPrintData(i).srtMeisai.Length - 1
                    '料理名
                    Call subDataItemSet(c_list_col.konday + intRow, c_list.row_start_item + j, prm_srtPrintData(i).srtMeisai(j).strRyoNm)

                    If prm_srtPrintData(i).srtMeisai(j).blnRyoFlg = False Then

                        '一人分量・量・単位
                        Call subDataItemSet(c_list_col.hitori + intRow, c_list.row_start_item + j, prm_srtPrintData(i).srtMeisai(j).strHitori)

                        '一人分量g
                        Call subDataItemSet(c_list_col.hitorig + intRow, c_list.row_start_item + j, prm_srtPrintData(i).srtMeisai(j).dblHitoriG)

                    End If

                Next

                '栄養計算
                dblEiyo = fncGetEiyo(prm_srtPrintData(i).strKonday, pro_sys_inf.netu)

                ' The first four nutrients form a 2 x 2 grid under each day: j=0 at the footer row
                ' and the day's first column, j=1 four columns right, j=2 one row down, and j=3
                ' one row down and four right. For day 1, j=3 lands at column 13, footer row + 1.
                Dim intBaseRow As Integer
                Dim intBaseCol As Integer
                For j As Integer = 0 To pro_intEiyoMax - 1

                    intBaseCol = c_list_col.konday + intRow
                    intBaseRow = intFooterRow

                    Select Case j
                        Case 0
                            '1行目左

                        Case 1
                            '1行目右
                            intBaseCol += 4

                        Case 2
                            '2行目左
                            intBaseRow += 1

                        Case 3
                            '2行目右
                            intBaseRow += 1
                            intBaseCol += 4

                    End Select

                    '栄養素名
                    Call subDataItemSet(intBaseCol, intBaseRow, pro_srtEiyoInfo(j).syu_name)
                    '印刷栄養値
                    Call subCellFormat(intBaseCol + 2, intBaseRow, intBaseCol + 2, intBaseRow, pro_srtEiyoInfo(j).deci_keta)
                    ' The value cell at base column + 2 is formatted first with the nutrient's
                    ' decimal places; its name sits at + 0 and its unit at + 3.
                    Call subDataItemSet(intBaseCol + 2, intBaseRow, dblEiyo(j))
                    '栄養素単位
                    Call subDataItemSet(intBaseCol + 3, intBaseRow, pro_srtEiyoInfo(j).tani)
                Next
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 栄養素計算
    ''' </summary>
    ''' <param name="prm_strDate">献立日付</param>
    ''' <param name="prm_blnNetu">加熱調理使用可</param>
    Private Function fncGetEiyo(ByVal prm_strDate As String, ByVal prm_blnNetu As Boolean) As Double()

        ' Computes nutrient values for one day with the stored school and eda, the base class's
        ' time and food-kind categories and the heating flag, then formats them to each nutrient's
        ' decimal places; the result is indexed like pro_srtEiyoInfo, which subSetData relies on.
        Try

            '栄養素計算
            Dim dblEiyo As Double() = pro_clsCom.fncGetKonEiyoka( _
                                                                pro_srtEiyoInfo, _
                                                                pri_srtCdtn.srtSchool.intNo, _
                                                                pro_timeKbn, _
                                                                pro_shokushuKbn, _
                                                                pri_srtCdtn.srtEda.intNo, _
                                                                prm_strDate, _
                                                                -1, _
                                                                prm_blnNetu _
            )

            '画面精度、小数点精度を算出
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    'クラス固有構造体定義

    ''' <summary>
    ''' 条件
    ''' </summary>
    Private Structure srtCdtn
        ''' <summary>
        ''' Filled only by subSetCondition and read by the query, the header, the line count and the
        ''' nutrient calculation.
        ''' </summary>
        Dim srtSchool As CdtnSub_No         '学校
        Dim srtEda As CdtnSub_No            '枝番
        Dim srtDate As CdtnSub_RangeDt      '献立日付範囲
    End Structure
    ''' <summary>
    ''' 印刷データ
    ''' </summary>
    ''' <remarks>印刷計算先取り</remarks>
    Private Structure srtPrintData
        ''' <summary>
        ''' Holds the source 献立日 text unchanged; subSetData requires it in yyyyMMdd form.
        ''' </summary>
        Dim strKonday As String                 '献立日
        Dim srtMeisai() As srtMeisai            '献立明細配列
    End Structure
    ''' <summary>
    ''' 印刷データ明細
    ''' </summary>
    Private Structure srtMeisai
        Dim strRyoNm As String                  '料理名前
        Dim strHitori As String                 '一人分量
        Dim dblHitoriG As Double                '一人分量g
        ''' <summary>
        ''' When True the entry is a dish heading and only strRyoNm is filled; when False it is a
        ''' food row with quantity text and grams.
        ''' </summary>
        Dim blnRyoFlg As Boolean                'True_料理レコードとして扱う

    End Structure


End Class
