''' <summary>
''' 印刷基本[献立予定表]クラス
''' </summary>
Public Class clsHPrintGekkanKon_2
    Inherits clsHPrintGekkanKon

#Region "列挙定数"

    ''' <summary>
    ''' 月間献立表内で使用される行列の定義
    ''' </summary>
    Private Enum c_list_2

        ''' <summary>
        ''' Vertical distance between week blocks. One day block uses the row above the start row
        ''' for the date, start rows +0 to +5 for dishes and +6 to +8 for nutrients, so ten rows in
        ''' all.
        ''' </summary>
        row_span = 10 ''栄養素エリアの行幅

    End Enum

    ''' <summary>
    ''' 月間献立表内で使用される列の定義
    ''' </summary>
    Private Enum c_list_col

        '------------------------------------
        ' ヘッダーエリア項目設定列
        '------------------------------------
        title = 13      ''献立表タイトル


        ouin = 32       ''押印欄

        printymd = 42   ''印刷日付

        ''' <summary>
        ''' Header columns for row 3. Column 1 is shared by konYM (row 3) and shisetsu (row 2),
        ''' which sit on different header rows.
        ''' </summary>
        konYM = 1             ''献立作成年月
        shisetsu = 1          ''施設
        shokushu = 5          ''職種
        sel = 12              ''献立選択行
        time = 16                 ''食事区分

        '' 献立表データ設定
        konday = 1        ''献立日-日（曜日）

        ''' <summary>
        ''' Each day is six cells wide: two nutrient items side by side, each taking eiyo_span (3)
        ''' cells for name, value and unit.
        ''' </summary>
        col_span = 6 '献立単位の列幅
        eiyo_span = 3 '栄養素単位の列幅

    End Enum

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' 印刷フォームから呼ばれるコンストラクタ
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The form is passed straight to the base class; this class adds no state of its own here.
        MyBase.New(prm_form)
    End Sub

#End Region

#Region "共通メソッド"


    ''' <summary>
    ''' Passed to fncGetColPos as its weekend flag for every day. Until subOvrSetCondition runs it
    ''' holds the Boolean default False.
    ''' </summary>
    Private pri_blnPrintDonichi As Boolean

#Region "条件設定　オーバーライドメソッド"

    ''' <summary>
    ''' Turns on the weekend-printing condition in the base class and mirrors it into
    ''' pri_blnPrintDonichi, so the layout code uses the same setting.
    ''' </summary>
    Protected Overrides Sub subOvrSetCondition()
        Try

            subSetCdtnPrintDonichi(True)

            pri_blnPrintDonichi = True

        Catch exth As clsShard.ThrowException
            ' A ThrowException already raised below gets this class and method appended to its
            ' route and is rethrown. Any other exception is wrapped in a new ThrowException
            ' carrying the same location.
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 【オーバーライド】
    ''' 月間献立表印刷時　献立のある食事区分を返却
    ''' </summary>
    ''' <history>
    ''' Ver.1　Ｈ25.5.1　Ｈ25制度改正
    ''' </history>
    Protected Overrides Function fncOvrGetTimeKbn() As Integer()
        Try
            ' Only the one meal category chosen in the conditions is returned, as a single-element
            ' array.
            Return New Integer() {pro_srtCdtn.srtTimeKbn.intNo}

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

#End Region

#Region "ヘッダー印字項目設定　オーバーライドメソッド"
    ''' <summary>
    ''' 【オーバーライド】
    ''' 月間献立表印刷　ヘッダ項目設定
    ''' </summary>
    ''' <history>
    ''' Ver.1　Ｈ22.7.1
    ''' </history>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer '行指定変数

            ' The header fills three rows: row 1 has the title and seal area, row 2 the facility,
            ' row 3 the print date, year-month, job type, menu selection and meal category. On row
            ' 3, full-width and half-width spaces are stripped from the meal category name.
            intRow = 0

            '※タイトルはフォームの初期表示時にセット済み。
            ' サブクラスの変更により、引数を無効にする。
            intRow = 1 'タイトル・押印欄
            'タイトル　引数を無効にするため、空のデータを渡す
            subHeadItemSetTitle(c_list_col.title, intRow, "")
            '押印欄
            subHeadItemSetOuin(c_list_col.ouin, intRow)

            intRow = 2 '抽出条件＿施設名（ヘッダー中段)
            '施設
            subHeadItemSetItem(c_list_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm)

            intRow = 3 '抽出条件（ヘッダー下段)
            '印刷日付
            subHeadItemSetPrintDate(c_list_col.printymd, intRow)
            '献立作成年月
            subHeadItemSetItem(c_list_col.konYM, intRow, pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True))
            '職種
            subHeadItemSetItem(c_list_col.shokushu, intRow, pro_srtCdtn.srtShokushu.strNm)

            '献立選択
            subHeadItemSetItem(c_list_col.sel, intRow, pro_srtCdtn.srtEda.strNm)
            '食事区分
            subHeadItemSetItem(c_list_col.time, intRow, pro_srtCdtn.srtTimeKbn.strNm.Replace("　", "").Replace(" ", ""))

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#End Region

#End Region

#Region "明細印字項目のオーバーライド"

    ''' <summary>
    ''' 【オーバーライド】
    ''' 栄養素情報の取得を行う。
    ''' </summary>
    ''' <history>
    ''' Ver.1　12/05/07
    ''' </history>
    Protected Overrides Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, ByVal prm_strDate As String) As Double()
        Dim dblEiyo() As Double '共通処理で取得した栄養素データを格納
        Try
            ' Nutrient values are fetched for the selected facility, meal category, job type and
            ' menu branch at the given date. The remaining arguments are fixed, including the
            ' planned-menu kind (yotei) and the system's netu setting.
            dblEiyo = pro_clsCom.fncGetKonEiyokaSisetu(prm_strEiyoInfo, pro_srtCdtn.srtShisetsu.intNo, _
                                                       pro_srtCdtn.srtTimeKbn.intNo, pro_srtCdtn.srtShokushu.intNo, _
                                                       pro_srtCdtn.srtEda.intNo, prm_strDate, _
                                                       -1, pro_sys_inf.netu, 0, clsEnum.e_kon_kind.yotei, _
                                                            clsEnum.e_zanshoku.koumoku, "", "", 0, Nothing, Nothing)

            ' The raw values are returned only after the decimal-digit and constant settings in
            ' prm_strEiyoInfo have been applied.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, prm_strEiyoInfo, Nothing) '桁数・定数を反映

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' 【オーバーライド】
    ''' 月間献立表印刷　明細項目設定
    ''' </summary>
    ''' <remarks>
    ''' 引数のデータテーブルは1クラス先　[m_print_main].[fncGetData]で設定
    ''' </remarks>
    ''' <history>
    ''' Ver.1　Ｈ22.7.1
    ''' </history>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Dim strDate As String = ""          '対象となる行の日付を格納
        Dim strDate_zen As String = ""      '対象となる前行の日付を格納
        Dim intCol As Integer               '列位置を格納
        Dim intWeek As Integer              '週毎の位置を格納変数

        Dim intRryCnt As Integer
        Dim strRyouri As String
        Dim strRyouri_All As String
        Dim data_row As DataRow
        Dim dblEiyo() As Double '栄養素分の配列値を格納(小数点横)
        Try

            strDate = ""
            strDate_zen = ""
            intCol = 0

            strRyouri_All = ""
            ' Rows must arrive grouped by 献立日. A new day block starts only when the date differs
            ' from the previous row, so a date seen again later would start its block over.
            For intRow As Integer = 0 To prm_dt.Rows.Count - 1

                data_row = prm_dt.Rows(intRow)

                strDate = data_row("献立日").ToString()
                ' The value in the pro_strEiyoKey column of each row is what fncGetEiyo later
                ' receives as its date argument.
                strRyouri = data_row(pro_strEiyoKey).ToString()


                '#初回表示時(char_row=0)と行インクリメントが発生するとき
                If strDate <> strDate_zen Then
                    '▼列位置の初期化
                    intRryCnt = 0
                    ' The dish counter and the joined dish-name text are reset at each new date,
                    ' so neither carries over between days.
                    strRyouri_All = ""

                    ' The weekday position from fncGetColPos times 6 plus 1 gives the first cell.
                    ' For example, position 2 gives column 13.
                    intCol = fncGetColPos(strDate, intWeek, _
                        pri_blnPrintDonichi) * c_list_col.col_span + 1
                    ' For example, if fncGetRowStart returns 5 and the date is in week 2, the
                    ' dishes start at row 25 and the date goes on row 24.
                    pro_intRowCnt = fncGetRowStart() + intWeek * c_list_2.row_span

                    '▼日付を指定書式で印字する
                    subDataItemSet(intCol, pro_intRowCnt - 1, _
                                      CStr(Integer.Parse(strDate.Substring(6, 2))) & "日", _
                                      , _
                                      clsPrintForm.enumFontColor.BlackColor, _
                                      clsPrintForm.enumFillColor.WhiteColor _
                                      )

                    '栄養素値のフォーマット（小数点桁数）を行った、栄養素情報を戻り値へ返す
                    dblEiyo = fncGetEiyo(pro_srtEiyoInfo, strRyouri)

                    '栄養素印字
                    For iec As Integer = 0 To pro_intEiyoMax - 1

                        '栄養素印字位置
                        Dim intColOfs As Integer = intCol
                        ' Nutrients are printed once per date, six rows below the first dish row,
                        ' beneath the six dish rows.
                        Dim intRowOfs As Integer = pro_intRowCnt + 6

                        ' Items 0 to 5 form a 2-by-3 grid. Even indexes stay in the left half, odd
                        ' ones move 3 cells right, and each pair drops one row. For example, item
                        ' 3 lands at intCol+3 on row +7.
                        Select Case iec
                            Case 0
                            Case 1
                                '栄養素エリアの項目は3段とする
                                intColOfs += c_list_col.eiyo_span
                            Case 2
                                intRowOfs += 1
                            Case 3
                                intColOfs += c_list_col.eiyo_span
                                intRowOfs += 1
                            Case 4
                                intRowOfs += 2
                            Case 5
                                intColOfs += c_list_col.eiyo_span
                                intRowOfs += 2
                        End Select

                        '名称
                        subDataItemSet( _
                            intColOfs, _
                            intRowOfs, _
                            pro_srtEiyoInfo(iec).name, _
                            , _
                            clsPrintForm.enumFontColor.BlackColor, _
                            clsPrintForm.enumFillColor.WhiteColor _
                            )

                        '書式
                        subCellFormat( _
                            intColOfs + 1, _
                            intRowOfs, _
                            intColOfs + 2, _
                            intRowOfs, _
                            pro_srtEiyoInfo(iec).deci_keta)

                        '数値
                        subDataItemSet( _
                            intColOfs + 1, _
                            intRowOfs, _
                            dblEiyo(iec), _
                            clsPrintForm.enumFontColor.BlackColor)

                        '単位
                        subDataItemSet( _
                            intColOfs + 2, _
                            intRowOfs, _
                            pro_srtEiyoInfo(iec).tani, _
                            , _
                            clsPrintForm.enumFontColor.BlackColor, _
                            clsPrintForm.enumFillColor.WhiteColor _
                            )

                    Next

                End If

                ' Counts dishes within the current date, starting from 1 for its first row.
                intRryCnt += 1

                ' From the sixth dish on, if the day's 料理数 exceeds c_list.row_max, names are
                ' gathered into a comma-joined text instead of each being printed. Both conditions
                ' are always evaluated because And does not short-circuit.
                If intRryCnt >= 6 And data_row("料理数") > c_list.row_max Then
                    '料理の数が最大数の場合、2行にわたり料理名表示をするため、情報を保持
                    strRyouri_All += IIf(strRyouri_All = "", data_row("料理名").ToString(), "," & data_row("料理名").ToString())

                    ' The joined names are written once, when the last dish of the day is reached.
                    ' For example, with 料理数 8, dishes 6, 7 and 8 become "A,B,C" on the sixth dish
                    ' row.
                    If intRryCnt = data_row("料理数") Then
                        subDataItemSet(intCol, pro_intRowCnt, _
                                   strRyouri_All, _
                                   , _
                                   clsPrintForm.enumFontColor.BlackColor, _
                                   clsPrintForm.enumFillColor.WhiteColor _
                                   )
                    End If

                Else

                    ' Otherwise the dish name is written on the current dish row.
                    subDataItemSet(intCol, pro_intRowCnt, _
                       data_row("料理名").ToString(), _
                       , _
                       clsPrintForm.enumFontColor.BlackColor, _
                       clsPrintForm.enumFillColor.WhiteColor _
                       )
                End If

                ' The row advances only after the first five dishes. Dishes 1 to 5 take rows +0 to
                ' +4, and everything from the sixth dish on stays on row +5.
                If intRryCnt < 6 Then '料理数が6品未満のとき
                    pro_intRowCnt += 1
                End If

                ' Remembered so the next row can tell whether it starts a new date.
                strDate_zen = strDate

                ' When the progress update returns False, the remaining rows are not printed.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region

    ' *******************************************************************************
    ' *　機能       :指定された日付の列番号を返す
    ' *
    ' *　返り値     :Integer
    ' *
    ' *　機能説明   :指定された日付の列番号を返す
    ' *
    ' *　備考       :なし
    ' *
    ' *******************************************************************************
    Private Function fncGetColPos(ByVal prm_YMD As String, ByRef prm_Week As Integer, Optional ByVal prm_blnSunday As Boolean = True) As Integer
        Try

            ' A yyyyMMdd text is turned into an integer, formatted as "0000/00/00" and parsed as a
            ' date. The week line is returned through prm_Week.
            prm_Week = fncgetWeekLine(DateTime.Parse(Format(Integer.Parse(prm_YMD), "0000/00/00")), prm_blnSunday)

            ' The column index returned here is what subOvrDataSet multiplies by col_span.
            Return fncgetWeekday(DateTime.Parse(Format(Integer.Parse(prm_YMD), "0000/00/00")), prm_blnSunday)

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ' *******************************************************************************
    ' *　機能       :渡された日付が何週目かを返す
    ' *
    ' *　返り値     :Integer
    ' *
    ' *　機能説明   :渡された日付が、その月の何周目かを返す
    ' *
    ' *　備考       :なし
    ' *
    ' *******************************************************************************
    Private Function fncgetWeekLine(ByVal dtHiduke As DateTime, ByVal prm_blnSunday As Boolean) As Integer
        Try

            Dim intCnt As Integer = 0

            Dim strToday As String

            strToday = dtHiduke.ToString("yyyyMMdd")

            ' The weekend flag passed in from this class is always pri_blnPrintDonichi. When the
            ' flag is True, intCnt stays 0 and the day number is used as is.
            If prm_blnSunday = False Then

                Dim dtTemp As DateTime

                ' Finds the first day of the month that is not a Saturday (Weekday 7 with Sunday
                ' as first day). The loop exits at day 1, or at day 2 when the 1st is a Saturday.
                For intM As Integer = 1 To Integer.Parse(pro_clsDate.fncGetMonthLastDay(strToday, clsEnum.e_date_type.text, "dd"))

                    dtTemp = CDate(Format(Integer.Parse(strToday.Substring(0, 6) & intM.ToString("00")), "0000/00/00"))

                    If Weekday(dtTemp) <> 7 Then
                        intCnt = intM
                        Exit For
                    End If
                Next
            End If

            Dim intTemp As Integer

            ' One more than the weekday column index, used against the day offset below to decide
            ' whether the date has moved into the next week line.
            intTemp = fncgetWeekday(dtHiduke, prm_blnSunday) + 1

            Dim intDitCnt As Integer

            ' The day of the month minus the offset found above.
            intDitCnt = DatePart(DateInterval.Day, dtHiduke) - intCnt

            ' A Saturday counts one day less, which keeps it on the same line as the days before
            ' it.
            If Weekday(dtHiduke) = 7 Then
                intDitCnt -= 1
            End If

            ' For example, with intCnt 0: day 14 gives 14, Int(14/7) is 2 and 14 Mod 7 is 0, so
            ' the result is 2 whenever intTemp is at least 0. A Saturday on day 20 gives 19, which
            ' results in 2 if intTemp is at least 5, and 3 otherwise.
            If intTemp >= intDitCnt Mod 7 Then
                fncgetWeekLine = Integer.Parse(CStr(Int(intDitCnt / 7)))
            Else
                fncgetWeekLine = Integer.Parse(CStr(Int(intDitCnt / 7))) + 1
            End If

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

End Class
