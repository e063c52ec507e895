''' <summary>
''' 給食材料費
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintKyusyokuZairyouhi
    Inherits clsBasePrint
    '-----------------------------------
    '帳票パラメータ・コンストラクタ
    '-----------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base printer is built from the form first, and the print helper is then given this
        ' instance so that both work against the same report state.
        MyBase.New(prm_form)
        Me.pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

#Region " 設定値 "
    ''' <summary>
    ''' Created in the constructor with this instance.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    '入所者欄数
    Private pri_NyusyoshaColumn As Integer = 5
    '条件
    Protected pro_srtCdtn As srtCdtn
    '集計
    Private pri_nyusyosya(4) As srtNyusyosya
    ''' <summary>
    ''' Per-day usage totals in three groups. Index 0 collects categories whose staff flag is set.
    ''' Index 1 collects unflagged categories on rows whose food type parses to 0. Index 2 collects
    ''' unflagged categories on all other food types. The array is reset to zeros after each dated
    ''' line is written.
    ''' </summary>
    Private pri_decDayTot(2) As Decimal
    ''' <summary>
    ''' Per-day taxable amounts, indexed by (消費税率区分, group). The group index follows pri_decDayTot.
    ''' Only rows with 課税区分 0 add to it, and only tax divisions 1 and 2 are later rolled into the
    ''' period totals.
    ''' </summary>
    Private pri_decDayZei(2, 2) As Decimal
    ''' <summary>
    ''' Period totals by group, built by adding each finished day into it. subOutputDataTotal prints
    ''' them on the 合計 row.
    ''' </summary>
    Private pri_decKknTot(2) As Decimal
    ''' <summary>
    ''' Period taxable amounts by tax division and group. Division 1 is taxed at tax_rate(1).
    ''' Division 2 is taxed at tax_rate(2), or is merged into division 1 when fncTaxRateMatchChk
    ''' reports the rates as matching.
    ''' </summary>
    Private pri_decKknZei(2, 2) As Decimal
#End Region

#Region " 列挙体定義 "
    ''' <summary>
    ''' データ区分 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_data_kbn
        head = 1
    End Enum

    ''' <summary>
    ''' リスト固定設定値
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list
        row_start_header = 1
        ''' <summary>
        ''' fncOvrInitBefore passes this to subSetRowStart, so the first detail line is written on
        ''' sheet row 7.
        ''' </summary>
        row_start_item = 7
        row_max = 54
        ''' <summary>
        ''' subOvrDataSet passes this and the column range 6 to 9 to subNewPageLine. subPageFormat
        ''' uses the same 48 as its literal threshold for inserting extra rows.
        ''' </summary>
        row_max_m = 48
        col_start_header_m = 6
        col_max = 9
        row_fotter = 3
    End Enum

    ''' <summary>
    ''' ヘッダカラム
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col

        title = 3               'タイトル
        shisetsu = 1            '施設
        ''' <summary>
        ''' Shares column 1 with the facility name; the two are told apart by the header row they
        ''' are written on.
        ''' </summary>
        kondate_kikan = 1       '献立期間
        syokusyu = 2            '食種
        syubetu = 4             '種類
        eda = 5                 '献立枝番
        print_date = 9          '出力日付
        ''' <summary>
        ''' Besides giving the column of the seal block, this value is also reused as the header row
        ''' that holds the food-type name.
        ''' </summary>
        ouin = 6                '押印欄
    End Enum

    ''' <summary>
    ''' リストカラム
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_col

        ''' <summary>
        ''' The detail and total routines write the literal column numbers 1 to 6, not these values.
        ''' </summary>
        kondate_date = 1        '献立日付
        syokushu = 2            '食種
        sonota = 3              'その他
        nyushosha_kei = 4       '入所者計
        shokuin = 5             '職員
        goukei = 6              '合計
        bikou = 8               '備考
    End Enum

    ''' <summary>
    ''' 日付フォーマット区分
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum pro_DateFormat
        ''' <summary>
        ''' The two layouts handled by fncConvDateFormat: a two-date period for the header, and one
        ''' day for the first column of a detail line.
        ''' </summary>
        kikan = 0
        kondateDate = 1
    End Enum

    ''' <summary>
    ''' 集計区分
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_sum_kbn
        syokuin = 0
        nyu_siteigai = 1
        nyu_sitei = 2
    End Enum
#End Region

#Region " 構造体定義 "

    ''' <summary>
    ''' 印刷条件
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        '施設
        Dim srtShisetsu As CdtnSub_No
        '食種区分
        Dim srtShokusyu As CdtnSub_No
        '献立枝番
        Dim srtEda As CdtnSub_No
        '期間
        Dim srtDate As CdtnSub_RangeDt
        '献立区分
        Dim intKonKind As clsEnum.e_kon_kind
        '献立区分名称
        Dim strKonKindNm As String
    End Structure

    ''' <summary>
    ''' 入所者構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtNyusyosya
        ''' <summary>区分</summary>
        ''' <remarks></remarks>
        Dim kbn As Integer
        ''' <summary>職員フラグ</summary>
        ''' <remarks></remarks>
        Dim flg As Boolean
    End Structure
#End Region

#Region " サブオーバーロード "
    ''' <summary>
    ''' 条件設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String _
                               , ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String _
                               , ByVal prm_intKondateEda As Integer, ByVal prm_strKondateEda As String _
                               , ByVal prm_strDateS As String, ByVal prm_strDateE As String _
                               , ByVal prm_intKonKind As Integer, ByVal prm_strKonKindNm As String)

        '施設
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        ' Every later step reads these conditions. The query filters by facility number, branch
        ' number and date range, the header prints the names, and the calendar walk runs from strS
        ' to strE. This method must therefore be called before printing starts.
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        '食種
        pro_srtCdtn.srtShokusyu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokusyu.strNm = prm_strShokushuNm

        '献立枝番
        pro_srtCdtn.srtEda.intNo = prm_intKondateEda
        pro_srtCdtn.srtEda.strNm = prm_strKondateEda

        '期間
        pro_srtCdtn.srtDate.strS = prm_strDateS
        ' Both dates are sliced as 8-character year, month and day text. Characters 0 to 3 are the
        ' year, 4 and 5 the month, and 6 and 7 the day. The same strings are also passed to the
        ' calendar lookup and the SQL date range.
        pro_srtCdtn.srtDate.strE = prm_strDateE

        '献立区分コード
        pro_srtCdtn.intKonKind = prm_intKonKind

        '献立区分名称
        pro_srtCdtn.strKonKindNm = prm_strKonKindNm
    End Sub

    ''' <summary>
    ''' 初期化処理（前）
    ''' 
    ''' 　初期化処理が実行される前に呼び出されます。
    ''' </summary>
    ''' <returns>True　：正常終了　／　False　：一覧なし</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Sets the detail start row and loads the resident categories that decide which group each
        ' usage column is added to.
        Try
            '開始行セット
            Call Me.subSetRowStart(CInt(c_list.row_start_item))

            '入所者区分データ取得
            Using Dt_Nyusyosya = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya, "", "", "", "", "", clsEnum.e_db_kind.MainDB)

                ' Category rows are stored in table order, so slot i governs the usage column
                ' 使用量集計(i+1) in subOvrDataSet.
                For i As Integer = 0 To Dt_Nyusyosya.Rows.Count - 1

                    Dim drRow As DataRow = Dt_Nyusyosya.Rows(i)

                    '区分
                    pri_nyusyosya(i).kbn = Integer.Parse(drRow.Item("入所者区分"))
                    '職員フラグ
                    pri_nyusyosya(i).flg = Boolean.Parse(drRow.Item("職員フラグ"))

                Next i

            End Using

            ' Returns True whenever the category data loads without an exception.
            Return True

        Catch exTrw As ThrowException
            ' A ThrowException from deeper code gets this class and method added to its route and
            ' is rethrown. The same pattern is repeated in every method below.
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a new ThrowException that carries this method as
            ' its origin.
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データ取得処理
    ''' 
    ''' 　印刷のデータを取得します。
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Dim eData_kind As clsEnum.e_data_kind

            '実績
            If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                eData_kind = clsEnum.e_data_kind.p_Print113_jsk
            '予定
            Else
                eData_kind = clsEnum.e_data_kind.p_Print113_yti
            End If

            Dim strOrderByMem As String
            Dim strOrderByHad As String

            Dim strKonHead As String
            ' Builds the table prefix used to qualify the columns in the WHERE text. The middle
            ' part is looked up from the menu kind, so it follows the same choice as eData_kind.
            strKonHead = "T_献立" + pro_strKonKind(pro_srtCdtn.intKonKind) + "食品"

            '条件設定
            Dim strWhere As String = ""
            ' The facility and branch numbers are integers and are placed into the SQL text
            ' directly.
            strWhere &= String.Format(" {0}.施設番号 = {1} ", strKonHead, pro_srtCdtn.srtShisetsu.intNo)
            strWhere &= String.Format(" AND {0}.献立枝番 = {1} ", strKonHead, pro_srtCdtn.srtEda.intNo)
            ' Single quotes in the two date strings are doubled so that each value stays inside
            ' its quoted SQL literal.
            strWhere &= String.Format(" AND {0}.献立日 BETWEEN '{1}' AND '{2}' ", strKonHead, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"))

            '単位
            strOrderByMem = ""
            ' The food-type number goes into the argument position fncGetTblData takes for
            ' ordering; how it is applied is up to that method.
            strOrderByHad = pro_srtCdtn.srtShokusyu.intNo.ToString
            Dim dv As New DataView(pro_clsDb.fncGetTblData(eData_kind, "", strWhere, "", strOrderByHad, "", clsEnum.e_db_kind.MainDB))


            ' Ascending 献立日 order is what the date merge in subOvrDataSet depends on, because all
            ' rows of one day must be contiguous and in step with the calendar. The branch and
            ' food type only order rows within a day.
            dv.Sort = "献立日, 献立枝番, 食種"
            Return dv.ToTable
        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' ヘッダー項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            ' The header rows are laid out as follows. Row 1 holds the title and the seal block.
            ' Row 2 holds the facility. Row 3 holds the period, kind, branch and print date. The
            ' row taken from c_header_col.ouin holds the food type.
            Dim intRow As Integer = 0
            intRow = 1

            'タイトルヘッダー
            Call subHeadItemSetTitle(CInt(c_header_col.title), intRow, "")

            '押印欄
            Call subHeadItemSetOuin_S(CInt(c_header_col.ouin), intRow, 0, 0)

            intRow += 1

            '施設ヘッダー
            Call subHeadItemSetItem(CInt(c_header_col.shisetsu), intRow, pro_srtCdtn.srtShisetsu.strNm, False)

            intRow += 1

            '献立期間
            Call subHeadItemSetItem(CInt(c_header_col.kondate_kikan), intRow, fncConvDateFormat(pro_DateFormat.kikan, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE), False)

            '種類
            Call subHeadItemSetItem(CInt(c_header_col.syubetu), intRow, pro_srtCdtn.strKonKindNm, False)

            '献立枝番
            Call subHeadItemSetItem(CInt(c_header_col.eda), intRow, pro_srtCdtn.srtEda.strNm, False)

            '印刷日
            Call subHeadItemSetPrintDate(CInt(c_header_col.print_date), intRow)

            ' Jumps to row 6 by reusing the seal-block column value as a row number.
            intRow = CInt(c_header_col.ouin)
            '食種
            Call subHeadItemSetItem(CInt(c_header_col.syokusyu), intRow, pro_srtCdtn.srtShokusyu.strNm, False)

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 日付フォーマット変更
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_Date1 As String, Optional ByVal prm_Date2 As String = "") As String

        ' Kind kondateDate gives month/day with leading zeros dropped, followed by the weekday
        ' text from fncGetYoubiName. For example, month "01" and day "07" become "1/7" plus the
        ' weekday. Kind kikan formats both dates with their years kept as text. Any other kind
        ' returns an empty string.
        Dim strRetDate As String

        Try
            strRetDate = ""

            Select Case prm_FormatKbn

                Case pro_DateFormat.kondateDate
                    ' Substring(6) takes everything after the month, so only an 8-character input
                    ' yields just the day.
                    strRetDate = String.Format("{0}/{1}{2}" _
                                               , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                               , Integer.Parse(prm_Date1.Substring(6)) _
                                               , pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))
                Case pro_DateFormat.kikan
                    Dim strFomat As String
                    strFomat = "{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日"
                    ' Integer.Parse removes the leading zeros of the month and day, while the year
                    ' is kept exactly as written. This kind needs prm_Date2 to be a full date as
                    ' well.
                    strRetDate = String.Format(strFomat _
                                    , prm_Date1.Substring(0, 4) _
                                    , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                    , Integer.Parse(prm_Date1.Substring(6, 2)) _
                                    , prm_Date2.Substring(0, 4) _
                                    , Integer.Parse(prm_Date2.Substring(4, 2)) _
                                    , Integer.Parse(prm_Date2.Substring(6, 2)))
            End Select

            Return strRetDate

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ページフォーマット設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByRef prm_RowCntUp As Long)

        ' The template holds 48 detail rows. The caller passes the calendar day count, plus 3
        ' total rows, plus 1 when the tax rates differ. For example, 31 days with differing rates
        ' gives 35, so nothing is inserted. A value of 51 loops for 49, 50 and 51, which is 3
        ' insertions.
        Try
            '行が49以上ある時
            If prm_RowCntUp > 48 Then
                '行を追加
                For ins As Long = 49 To prm_RowCntUp
                    ' Each insertion calls subRowInsertCopied with the two rows just after the
                    ' detail start row, so new rows are added inside the detail block.
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データセット処理
    ''' 
    ''' 　明細のデータセットを行います。
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            Dim decTotal As Decimal     '集計用
            Dim decZei As Decimal       '集計用

            Dim intRowCntFtr As Integer = 0   '出力行
            Dim strMeisaiDt As String = ""    '明細の献立日
            Dim cnt As Integer = 0      '行カウント用
            Dim inskei_kei As Integer = 0 '入所者計カウント用
            Dim strKeyDt As String = "" '明細出力時の日付キー
            Dim SyukeiFlag As Boolean = False

            Dim strSYokusyu As String
            Dim intShokuin As Integer = 0
            Dim intNyusyo As Integer = 0

            Dim strKondate_1 As String = ""
            Dim strKondate_2 As String = ""

            ' All four accumulators are cleared so that a repeated print does not carry totals
            ' over from an earlier run.
            pri_decDayTot = New Decimal() {0, 0, 0}
            pri_decDayZei = New Decimal(2, 2) {}
            pri_decKknTot = New Decimal() {0, 0, 0}
            pri_decKknZei = New Decimal(2, 2) {}

            'カレンダー取得
            Dim Dt_Cal As DataTable = pro_clsDate.fncGetCalenDtEx(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)

            'ページフォーマットの設定
            Call Me.subPageFormat(Dt_Cal.Rows.Count + 3 + IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) = False, 1, 0))

            'データ行のみ開始行から設定
            intRowCntFtr = Me.fncGetRowStart

            '初期化
            Dim drDtIns As DataRow = Me.fncTryGetDataRow(Dt_Cal, intShokuin)
            ' Two cursors start at index 0. intShokuin walks the calendar rows and intNyusyo walks
            ' the data rows. A cursor past the end yields Nothing, which fncTryGetKondateDate
            ' turns into "99999999".
            Dim dr As DataRow = Me.fncTryGetDataRow(prm_dt, intNyusyo)

            ' Merges the two ascending date streams, one step per pass. When fncPrgrsBarCountUp
            ' returns False, the method returns at once without writing the totals.
            While Not strKondate_1 = "99999999"

                'プログレスバーカウント(条件付き)
                If Not Me.fncPrgrsBarCountUp() Then
                    Return
                End If

                '------------------------------------------------ 
                'データカレンダー付きデータのカウンター例
                '------------------------------------------------ 

                strKondate_1 = Me.fncTryGetKondateDate(drDtIns, "年月日")   'カレンダーデータの献立日
                ' Both dates are 8-digit strings, so the string comparisons below order them the
                ' same way as the dates.
                strKondate_2 = Me.fncTryGetKondateDate(dr, "献立日")       'データテーブルの献立日

                ' Stops only when both streams are used up; while either remains, one of the three
                ' cases always applies.
                If strKondate_1 = "99999999" AndAlso strKondate_2 = "99999999" Then Exit While

                ' Select Case True runs the first case whose condition holds, and exactly one of
                ' >, = and < matches.
                Select Case True

                    '明細の献立日がカレンダーの献立日より前の場合
                    Case strKondate_1 > strKondate_2

                        'データ出力
                        strKeyDt = strKondate_1
                        ' A data row dated before the current calendar day gets a zero line keyed
                        ' by the calendar date. Only the data cursor then moves, so that row's
                        ' usage never enters the totals.
                        Call subOutputDataZero(strKeyDt, intRowCntFtr)

                        intRowCntFtr += 1

                        '明細を次の行に移動
                        intNyusyo += 1
                        dr = Me.fncTryGetDataRow(prm_dt, intNyusyo)

                        'プログレスバーカウント(条件付き)
                        If Not Me.fncPrgrsBarCountUp() Then
                            Return
                        End If

                    '献立日が同じ場合
                    Case strKondate_1 = strKondate_2

                        ' Takes every data row of this day. The loop ends when the next row has
                        ' another date, or when the data runs out and the date becomes "99999999".
                        While strKondate_1 = strKondate_2

                            strMeisaiDt = strKondate_2

                            '食種毎にセット
                            strSYokusyu = CStr(Integer.Parse(CStr(dr.Item("食種"))))

                            'for入所者区分
                            For i As Integer = 0 To pri_nyusyosya.Length - 1

                                Dim decShokeiKei As Decimal = 0
                                ' The tax division is used as the first index of pri_decDayZei, so
                                ' it must be 0, 1 or 2.
                                Dim intKazeiKbn As Integer = Integer.Parse(CStr(dr.Item("課税区分")))
                                Dim intSyoRate As Integer = Integer.Parse(CStr(dr.Item("消費税率区分")))

                                '区分
                                Select Case i
                                    ' Slot i of the categories reads usage column i+1.
                                    Case 0
                                        decShokeiKei = Decimal.Parse(CStr(dr.Item("使用量集計1")))
                                    Case 1
                                        decShokeiKei = Decimal.Parse(CStr(dr.Item("使用量集計2")))
                                    Case 2
                                        decShokeiKei = Decimal.Parse(CStr(dr.Item("使用量集計3")))
                                    Case 3
                                        decShokeiKei = Decimal.Parse(CStr(dr.Item("使用量集計4")))
                                    Case 4
                                        decShokeiKei = Decimal.Parse(CStr(dr.Item("使用量集計5")))
                                End Select

                                '区分の区別フラグ
                                If pri_nyusyosya(i).flg Then

                                    ' A staff-flagged category always goes to group 0, whatever
                                    ' the food type.
                                    pri_decDayTot(0) += decShokeiKei    '入所者1
                                    ' Only rows with 課税区分 0 add to the taxable amounts; every row
                                    ' adds to the usage totals.
                                    If intKazeiKbn = 0 Then
                                        pri_decDayZei(intSyoRate, 0) += decShokeiKei    '入所者1（食種）
                                    End If

                                Else

                                    ' The food-type text is compared with 0 as a number. For
                                    ' example, "00" goes to group 1, and "03" parses to 3 and goes
                                    ' to group 2.
                                    If strSYokusyu = 0 Then
                                        pri_decDayTot(1) += decShokeiKei    '員外
                                        '税率が異なる場合に処理
                                        If intKazeiKbn = 0 Then
                                            pri_decDayZei(intSyoRate, 1) += decShokeiKei
                                        End If
                                    Else
                                        pri_decDayTot(2) += decShokeiKei    '職員
                                        If intKazeiKbn = 0 Then
                                            pri_decDayZei(intSyoRate, 2) += decShokeiKei
                                        End If
                                    End If
                                End If

                            Next

                            '献立日が異なる場合に次のデータを読むように処理
                            intNyusyo += 1
                            ' The data cursor moves on here, so the next outer pass resumes at the
                            ' first row of a later date.
                            dr = Me.fncTryGetDataRow(prm_dt, intNyusyo)

                            strKondate_2 = Me.fncTryGetKondateDate(dr, "献立日")

                        End While

                        '日合計データセット
                        pri_decKknTot(0) += pri_decDayTot(0)
                        ' The finished day is added into the period totals before it is printed
                        ' and cleared.
                        pri_decKknTot(1) += pri_decDayTot(1)
                        pri_decKknTot(2) += pri_decDayTot(2)

                        ' Only tax divisions 1 and 2 are rolled up, because subOutputDataTotal
                        ' taxes only those two.
                        For i As Integer = 1 To 2
                            pri_decKknZei(i, 0) += pri_decDayZei(i, 0)
                            pri_decKknZei(i, 1) += pri_decDayZei(i, 1)
                            pri_decKknZei(i, 2) += pri_decDayZei(i, 2)
                        Next

                        'データ出力
                        strKeyDt = strMeisaiDt
                        ' Must run before the reset below, because subOutputData reads
                        ' pri_decDayTot.
                        Call subOutputData(strKeyDt, intRowCntFtr)

                        intRowCntFtr += 1

                        pri_decDayTot = New Decimal() {0, 0, 0}
                        pri_decDayZei = New Decimal(2, 2) {}

                        '行を次の行に移動
                        intShokuin += 1
                        ' Only the calendar cursor moves; the data cursor already sits past this
                        ' day.
                        drDtIns = Me.fncTryGetDataRow(Dt_Cal, intShokuin)

                        'プログレスバーカウント(条件付き)
                        If Not Me.fncPrgrsBarCountUp() Then
                            Return
                        End If

                    '献立日が異なる場合（明細は無いが献立日があるパターン）
                    Case strKondate_1 < strKondate_2

                        'データ出力
                        strKeyDt = strKondate_1
                        ' A calendar day with no data rows still gets a zero line, so every day in
                        ' the period appears once it is reached.
                        Call subOutputDataZero(strKeyDt, intRowCntFtr)

                        intRowCntFtr += 1

                        '行を次の行に移動
                        intShokuin += 1
                        drDtIns = Me.fncTryGetDataRow(Dt_Cal, intShokuin)

                        'プログレスバーカウント(条件付き)
                        If Not Me.fncPrgrsBarCountUp() Then
                            Return
                        End If

                End Select

            End While

            '日計--------------------------------------------------
            pri_decKknTot(0) += pri_decDayTot(0)
            ' Whatever the day arrays hold at this point is added in; each day that was printed
            ' has already been cleared.
            pri_decKknTot(1) += pri_decDayTot(1)
            pri_decKknTot(2) += pri_decDayTot(2)

            For i As Integer = 1 To 2
                pri_decKknZei(i, 0) += pri_decDayZei(i, 0)
                pri_decKknZei(i, 1) += pri_decDayZei(i, 1)
                pri_decKknZei(i, 2) += pri_decDayZei(i, 2)
            Next

            '５）日合計
            ' データセット済のデータ行数から集計箇所の行数を加算
            ' (タイトル４行＝「合計」＋「消費税」×２＋「総計」)
            Call subOutputDataTotal(intRowCntFtr)
            ' プログレスバーカウントを行う。
            If Not Me.fncPrgrsBarCountUp() Then
                Return
            End If

            '出力後の行数
            Dim intRow As Integer = intRowCntFtr - (fncGetRowStart() - 1) + 2

            ' Only the three detail-count lines that follow the loop are counted. With start row 7
            ' and 31 detail lines, intRowCntFtr ends at 38, so intRow = 38 - 6 + 2 = 34. That is
            ' the detail lines plus the 合計, first tax and 総計 rows. This value goes to
            ' subNewPageLine with columns 6 to 9 and a limit of 48.
            Call Me.subNewPageLine(CInt(c_list.col_start_header_m), CInt(c_list.col_max), CInt(c_list.row_max_m), intRow, 0, False)

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Function fncTryGetDataRow(ByVal prm_Dt As DataTable, ByVal prm_RowCnt As Integer) As DataRow
        Try
            ' An index at or past the row count returns Nothing instead of throwing; the merge
            ' relies on this to detect a finished stream.
            If prm_RowCnt < prm_Dt.Rows.Count Then
                Return prm_Dt.Rows(prm_RowCnt)
            Else
                Return Nothing
            End If

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    Private Function fncTryGetKondateDate(ByVal prm_Dr As DataRow, ByVal prm_KoumokuName As String) As String

        Try
            ' A missing row reads as "99999999", which sorts after any real 8-digit date, so a
            ' finished stream never wins a date comparison.
            If prm_Dr Is Nothing Then Return "99999999"
            Return prm_Dr.Item(prm_KoumokuName).ToString

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_strDate">日付</param>
    ''' <param name="prm_intMeisaiCnt">明細カウント</param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_strDate As String, ByVal prm_intMeisaiCnt As Integer)

        ' Writes one dated line from the day totals. Column 2 is group 2, column 3 is group 1,
        ' column 4 is their sum, column 5 is group 0, and column 6 is all three. For example,
        ' groups 1200, 300 and 500 give 800 in column 4 and 2000 in column 6.
        Dim cnt As Integer = 0
        Dim strkondate_date As String = ""
        Dim dblData As Double = 0
        Dim dblDay As Decimal = 0 'スプレッドに代入する日の値
        Dim dblKei As Decimal = 0

        Try
            '日付
            cnt = 1
            ' Column 1 shows month/day with the weekday, for example "1/7" followed by the weekday
            ' text.
            strkondate_date = fncConvDateFormat(pro_DateFormat.kondateDate, prm_strDate)
            Call subDataItemSet(cnt, prm_intMeisaiCnt, strkondate_date, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '職員
            cnt = 2
            dblDay = pri_decDayTot(2)
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            'その他
            cnt = 3
            dblDay = pri_decDayTot(1)
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '入所者計（職員＋員外）
            cnt = 4
            dblKei = pri_decDayTot(2) + pri_decDayTot(1)
            dblDay = dblKei
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '入所者
            cnt = 5
            dblDay = pri_decDayTot(0)
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '合計
            cnt = 6
            dblKei += pri_decDayTot(0)
            dblDay = dblKei
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データセット（データが無い場合）
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_intMeisaiCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subOutputDataZero(ByVal prm_strDate As String, ByVal prm_intMeisaiCnt As Integer)

        ' Same column layout as subOutputData but with every amount written as 0. The day and
        ' period totals are not changed.
        Dim cnt As Integer = 0
        Dim strkondate_date As String = ""
        Dim dblZero As Decimal = 0

        Try
            '日付
            cnt = 1
            strkondate_date = fncConvDateFormat(pro_DateFormat.kondateDate, prm_strDate)
            Call subDataItemSet(cnt, prm_intMeisaiCnt, strkondate_date, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '職員
            cnt = 2
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblZero, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            'その他
            cnt = 3
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblZero, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '入所者計（職員＋員外）
            cnt = 4
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblZero, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '入所者
            cnt = 5
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblZero, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            '合計
            cnt = 6
            Call subDataItemSet(cnt, prm_intMeisaiCnt, dblZero, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データセット（合計）
    ''' </summary>
    ''' <param name="prm_intMeisaiCnt">明細カウント</param>
    ''' <remarks></remarks>
    Protected Sub subOutputDataTotal(ByVal prm_intMeisaiCnt As Integer)

        ' Writes the total rows starting at prm_intMeisaiCnt: 合計, one or two tax rows, then 総計,
        ' each on the next row. The loop order matters, because 総計 reuses dblKei and the tax
        ' values set by the earlier steps.
        Dim cnt As Integer = 0
        Dim idxY As Integer = 0
        Dim strTitle As String = ""
        Dim dblData As Double = 0
        Dim dblDay As Decimal = 0 'スプレッドに代入する日の値
        Dim dblShozeiGoukei As Decimal = 0  '課税対象額
        Dim dblShozei As Decimal = 0
        Dim dblKei As Decimal = 0
        Dim dblZeiGoukei10 As Decimal = 0
        Dim dblZeiGoukei8 As Decimal = 0

        Dim strShoFormat As String = "消費税({0}%)"
        ' The labels use the integer part of each rate, padded to two characters. For example, a
        ' rate of 8 becomes " 8" inside the label.
        Dim strShoZei10 As String = String.Format(strShoFormat, Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim strShoZei8 As String = String.Format(strShoFormat, Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))

        Try
            cnt = prm_intMeisaiCnt

            For i As Integer = 0 To 2

                Select Case i

                    '合計
                    Case 0
                        idxY = 1
                        strTitle = "合計"
                        Call subDataItemSet(idxY, cnt, strTitle, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        '職員
                        idxY = 2
                        dblDay = pri_decKknTot(2)
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        'その他
                        idxY = 3
                        dblDay = pri_decKknTot(1)
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        '入所者計（職員＋員外）
                        idxY = 4
                        ' Column 4 sums groups 2 and 1, and column 6 adds group 0 to that. The
                        ' final dblKei is kept for the 総計 row.
                        dblKei = pri_decKknTot(2) + pri_decKknTot(1)
                        dblDay = dblKei
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        '入所者
                        idxY = 5
                        dblDay = pri_decKknTot(0)
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        '合計
                        idxY = 6
                        dblKei += pri_decKknTot(0)
                        dblDay = dblKei
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                    '消費税
                    Case 1
                        cnt += 1
                        idxY = 1
                        strTitle = strShoZei10
                        Call subDataItemSet(idxY, cnt, strTitle, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        ' Each group's division-1 base is rounded by fncHasuShori in sisyagonyu
                        ' mode to 0 places before the three are added.
                        dblShozeiGoukei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(1, 0), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(1, 2), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(1, 1), 0)

                        ' When the rates match, the division-2 bases are added to this base and
                        ' taxed at tax_rate(1), so no second tax row is written.
                        If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                            dblShozeiGoukei += pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 0), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 2), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 1), 0)
                        End If

                        ' The tax is the base times the rate over 100, then passed through
                        ' fncHasuShori in kirisute mode to 0 places. For example, a base of 12345
                        ' at 10 gives 1234.5 before that step.
                        dblShozei = dblShozeiGoukei * (pro_sys_inf.tax_rate(1) / 100)
                        dblZeiGoukei10 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, dblShozei, 0)
                        dblDay = dblZeiGoukei10
                        idxY = 6
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                        '税率が異なる場合
                        If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then

                            cnt += 1
                            idxY = 1
                            strTitle = strShoZei8
                            Call subDataItemSet(idxY, cnt, strTitle, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                            dblShozeiGoukei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 0), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 2), 0) + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKknZei(2, 1), 0)
                            dblShozei = dblShozeiGoukei * (pro_sys_inf.tax_rate(2) / 100)
                            dblZeiGoukei8 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, dblShozei, 0)
                            dblDay = dblZeiGoukei8
                            idxY = 6
                            dblDay = dblZeiGoukei8
                            Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                        End If

                    '総計
                    Case 2
                        cnt += 1
                        idxY = 1
                        strTitle = "総計"
                        Call subDataItemSet(idxY, cnt, strTitle, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        ' The grand total is the period total from the 合計 step plus both tax
                        ' amounts; dblZeiGoukei8 stays 0 when the rates match. For example, 2000 +
                        ' 200 + 0 gives 2200.
                        dblKei += dblZeiGoukei10 + dblZeiGoukei8
                        dblDay = dblKei
                        idxY = 6
                        Call subDataItemSet(idxY, cnt, dblDay, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                End Select

            Next

        Catch exTrw As ThrowException
            exTrw.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

End Class
