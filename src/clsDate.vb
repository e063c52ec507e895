' Provides date helpers that turn yyyyMMdd digit strings into slash dates, Japanese-style date
' text and era (和暦) text, and that compute month ends, fiscal-year conversions, date differences
' and date additions. It also builds calendar DataTables that give each day a week kind: Sundays
' are holidays, and Saturdays and weekdays become holidays when a holiday range fetched through
' clsDbMain covers them. Most string inputs pass through fncSetYmdSlash before CDate or Date.Parse
' reads them, so they must start with four year digits. The 曜日種別 column of those tables is read
' back by fncGetWeekKind and mapped to a display color by fncGetWeekColor. The nested structure
' stores one date's grid row, weekday number and weekday name in its own fields.
Option Explicit On
Imports System.Globalization
Imports System.Drawing
Imports System.Windows.Forms

Public Class clsDate
    ''' <summary>
    ''' Week and Youbi stay 0 and Youbi_nm stays Nothing until getCalendarPosition is called on this
    ''' instance.
    ''' </summary>
    Public srtCalenPos As srtCalendarPosition

    ''' <summary>特定の日付が属する年、月、週、曜日を取り出す時に使う</summary>
    Structure srtCalendarPosition
        ''' <summary>週</summary>
    Public Week As Integer
        ''' <summary>曜日</summary>
        Public Youbi As Integer
        ''' <summary>曜日名称</summary>
        Public Youbi_nm As String
        ''' <summary>指定の日付での週、曜日、曜日種別の情報を得る</summary>
        Sub getCalendarPosition(ByVal strYyyyMmDd As String)
            Try


                ' CInt plus the "0000/00/00" format turns 20240315 into "2024/03/15", which
                ' Date.Parse reads in the current culture. Non-digit input throws, shows the
                ' message box and leaves the fields as they were.
                Week = getWeekLine(Date.Parse(Format(CInt(strYyyyMmDd), "0000/00/00")))
                Youbi = getWeekday(Date.Parse(Format(CInt(strYyyyMmDd), "0000/00/00")))
                ' Must follow the Youbi assignment, because the name is looked up from the number
                ' just stored.
                Youbi_nm = getYoubiMei(Youbi)

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "【例外Error発生】")
            End Try
        End Sub
        ''' <summary>指定された日付の週(行)を返す</summary>
        Private Function getWeekLine(ByVal dtHiduke As Date) As Integer
            Try
                Dim iWeekday As Integer
                Dim iHizuki, iWeekLine As Integer

                iWeekday = getWeekday(dtHiduke)
                ' The day of the month minus one gives a range of 0 to 30, so day 1 becomes 0.
                iHizuki = DatePart(DateInterval.Day, dtHiduke, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1
                ' Row of the month grid from the 0-based day number and the 0-based weekday (0 = Sunday).
                ' For a Sunday on day 12: 11 \ 7 = 1, and 0 < 11 Mod 7 = 4, so the row is 2.
                If iWeekday >= iHizuki Mod 7 Then
                    ' Day 1 gives iHizuki 0, and every weekday is at least 0, so the first day
                    ' always lands in row 0.
                    iWeekLine = CInt(Int(iHizuki / 7))
                Else
                    iWeekLine = CInt(Int(iHizuki / 7)) + 1
                End If

                getWeekLine = iWeekLine

            Catch ex As Exception
                ' After the message box the function returns its default 0, the same value as the
                ' first row.
                MessageBox.Show(ex.ToString, "【例外Error発生】")
            End Try
        End Function
        ''' <summary>指定された日付の曜日番号(0:日/1:月/2:火/3:水/4:木/5:金/6:土)を返す</summary>
        Public Function getWeekday(ByVal dtHiduke As Date) As Integer
            Try
                Dim iWeekdayNo As Integer

                ' Weekday with a Sunday start returns 1 to 7, and the branches below shift this to
                ' 0 to 6.
                iWeekdayNo = Weekday(dtHiduke, FirstDayOfWeek.Sunday)
                If iWeekdayNo = 1 Then
                    getWeekday = 0
                    Return getWeekday
                Else
                    getWeekday = iWeekdayNo - 1
                    Return getWeekday
                End If

            Catch ex As Exception
                ' On an exception the result is 0, the same as Sunday.
                MessageBox.Show(ex.ToString, "【例外Error発生】")
            End Try
        End Function
        ''' <summary>曜日番号を曜日に変換する</summary>
        Private Function getYoubiMei(ByVal iWeekdayNo As Integer) As String
            Select Case iWeekdayNo
                Case 0 : getYoubiMei = "日曜"
                Case 1 : getYoubiMei = "月曜"
                Case 2 : getYoubiMei = "火曜"
                Case 3 : getYoubiMei = "水曜"
                Case 4 : getYoubiMei = "木曜"
                Case 5 : getYoubiMei = "金曜"
                Case 6 : getYoubiMei = "土曜"
                ' Any number outside 0 to 6 yields an empty name.
                Case Else : getYoubiMei = ""
            End Select
        End Function
    End Structure
    ''' <summary>指定された日付の週(行)を返す</summary>
    Private Function fncGetWeekLine(ByVal dtHiduke As Date) As Integer
        ' Unlike getWeekLine, this version uses a 1-based weekday (Sunday = 1) and a 1-based day.
        ' For a Friday on day 15: iWeekday 6, iHizuki 15, and 15 Mod 7 = 1, so 6 >= 1 gives row
        ' Int(15 / 7) = 2.
        Dim iWeekday As Integer
        Dim iHizuki, iWeekLine As Integer

        iWeekday = Weekday(dtHiduke, FirstDayOfWeek.Sunday)
        iHizuki = DatePart(DateInterval.Day, dtHiduke, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        If iWeekday >= iHizuki Mod 7 Then
            iWeekLine = CInt(Int(iHizuki / 7))
        Else
            iWeekLine = CInt(Int(iHizuki / 7)) + 1
        End If

        Return iWeekLine
    End Function
    ''' <summary>カレンダーテーブル(特定の年月に含まれる日付情報を取得)</summary>
    ''' <param name="prm_strDate">基準年月</param>
    ''' <param name="prm_bln1MonthOnly">true:基準年月のみ false:前後一週間の情報を返す</param>
    ''' <param name="prm_holiday_only">true:休日のみを返す</param>
    Function fncGetCalenDt(ByVal prm_strDate As String _
                           , Optional ByVal prm_bln1MonthOnly As Boolean = False _
                           , Optional ByVal prm_holiday_only As Boolean = False) As DataTable
        ' prm_strDate must be yyyyMM because "01" is appended to it. The method finds the date
        ' range, fetches every holiday range that overlaps it, and then adds one row per day in
        ' order.
        Dim cDB As New clsDbMain
        Dim dtFrom As Date, dtTo As Date, dtWrk As Date, dtRet As DataTable
        Dim iEndDay As Integer
        Dim iKind As clsEnum.e_week_kind
        Dim dtHoliday As DataTable
        Dim strWhere As String
        Dim iX As Integer
        Dim strHiduke As String = ""
        dtHoliday = New DataTable
        dtRet = New DataTable

        '月末日を取得
        iEndDay = CInt(fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "dd"))
        ' The column order must match the argument order of Rows.Add in the loop below.
        dtRet.Columns.Add("年月日", GetType(String))
        dtRet.Columns.Add("日", GetType(String))
        dtRet.Columns.Add("曜日名", GetType(String))
        dtRet.Columns.Add("曜日種別", GetType(clsEnum.e_week_kind))

        If prm_bln1MonthOnly Then
            '基準年月のみ
            dtFrom = CDate(fncSetYmdSlash(prm_strDate & "01"))
            ' With date_time, fncGetMonthLastDay returns a Date for the last day of the month.
            dtTo = CDate(fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.date_time))
        Else
            '前後一週間も含める
            strHiduke = prm_strDate & "01"
            'From(日曜になるまで前へ)
            dtWrk = CDate(fncSetYmdSlash(prm_strDate & "01"))
            ' Steps back from the 1st to the nearest Sunday. Seven tries are enough because a
            ' Sunday is at most six days earlier. If the 1st is a Wednesday the loop takes three
            ' steps, and if it is a Sunday the 1st itself is used.
            For iX = 1 To 7
                If dtWrk.DayOfWeek = DayOfWeek.Sunday Then
                    dtFrom = dtWrk
                    Exit For
                End If
                dtWrk = DateAdd(DateInterval.Day, -1, dtWrk)
            Next
            'to(土曜になるまで後へ)
            dtWrk = CDate(fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.date_time))
            ' Mirrors the loop above and moves forward from the last day to the first Saturday on
            ' or after it.
            For iX = 1 To 7
                If dtWrk.DayOfWeek = DayOfWeek.Saturday Then
                    dtTo = dtWrk
                    Exit For
                End If
                dtWrk = DateAdd(DateInterval.Day, 1, dtWrk)
            Next
        End If

        '休日の対象期間のデータを取得
        strWhere = "休日開始年月日 <= '{0}' AND 休日終了年月日 >= '{1}' "
        ' A holiday range overlaps the period when it starts on or before dtTo and ends on or
        ' after dtFrom. This is why {0} takes dtTo and {1} takes dtFrom. Fixed-width yyyyMMdd text
        ' sorts in the same order as the dates.
        strWhere = String.Format(strWhere, dtTo.ToString("yyyyMMdd"), dtFrom.ToString("yyyyMMdd"))
        dtHoliday = cDB.fncGetTblData(clsEnum.e_data_kind.m_holiday _
                                      , "" _
                                      , strWhere)
        'テーブルの作成
        dtWrk = dtFrom
        Do While dtWrk <= dtTo
            strHiduke = dtWrk.ToString("yyyyMMdd")
            '曜日種別をセット
            Select Case dtWrk.DayOfWeek
                Case DayOfWeek.Saturday : iKind = clsEnum.e_week_kind.saturday
                ' Sundays are holidays without any table lookup, so the scan below runs only for
                ' Saturdays and weekdays.
                Case DayOfWeek.Sunday : iKind = clsEnum.e_week_kind.holiday
                Case Else : iKind = clsEnum.e_week_kind.weekday
            End Select
            If iKind <> clsEnum.e_week_kind.holiday Then
                '曜日区分が休日でない場合（土曜または平日）
                '休日テーブルに日付が含まれていれば休日をセットする
                For iX = 0 To dtHoliday.Rows.Count - 1
                    ' Both ends of the range are inclusive. A range from 20240429 to 20240506
                    ' marks 20240503 and both end dates as holidays, and the first matching range
                    ' is enough.
                    If dtHoliday.Rows(iX)("休日開始年月日") <= strHiduke And dtHoliday.Rows(iX)("休日終了年月日") >= strHiduke Then
                        iKind = clsEnum.e_week_kind.holiday
                        Exit For
                    End If
                Next
            End If
            ' When only holidays are requested, plain weekdays are dropped and both Saturdays and
            ' holidays are kept.
            If prm_holiday_only = False OrElse (prm_holiday_only AndAlso iKind <> clsEnum.e_week_kind.weekday) Then
                With dtRet
                    ' CInt removes the leading zero from the day, so "05" becomes "5". The weekday
                    ' name is the one-character form.
                    .Rows.Add(strHiduke _
                              , CInt(dtWrk.ToString("dd")).ToString _
                              , fncGetYoubiName(dtWrk, clsEnum.e_week_fmt.str1) _
                              , iKind)
                End With
            End If
            dtWrk = DateAdd(DateInterval.Day, 1, dtWrk)
        Loop
        Return dtRet
    End Function
    ''' <summary>カレンダーテーブル(一年間を指定)</summary>
    ''' <param name="prm_strDateFrom">基準年月From</param>
    ''' <param name="prm_strDateTo">基準年月To</param>
    Function fncGetCalenDtEx(ByVal prm_strDateFrom As String _
                           , ByVal prm_strDateTo As String _
                           , Optional ByVal prm_SundayNo_0 As Boolean = True) As DataTable
        ' Builds rows for every day from prm_strDateFrom to prm_strDateTo inclusive, with no
        ' rounding out to whole weeks. It uses the same holiday rules as fncGetCalenDt and adds
        ' month and weekday-number columns.
        Dim cDB As New clsDbMain
        Dim dtFrom As Date, dtTo As Date, dtWrk As Date
        Dim iEndDay As Integer
        Dim iKind As clsEnum.e_week_kind
        Dim dtHoliday As DataTable
        Dim strWhere As String
        Dim iX As Integer
        Dim strHiduke As String = ""
        dtHoliday = New DataTable
        Dim dtRet = New DataTable

        iEndDay = CInt(prm_strDateTo)
        dtRet.Columns.Add("年月日", GetType(String))
        dtRet.Columns.Add("月", GetType(String))
        dtRet.Columns.Add("日", GetType(String))
        dtRet.Columns.Add("曜日名", GetType(String))
        dtRet.Columns.Add("曜日種別", GetType(clsEnum.e_week_kind))
        dtRet.Columns.Add("曜日区分", GetType(Integer))

        ' A yyyyMMdd string gets slashes and becomes a Date. A string that IsDate already accepts
        ' comes back unchanged and is converted when assigned to the Date variable.
        dtFrom = fncConvDateTimeFmt(clsEnum.e_date_type.date_time, prm_strDateFrom)
        dtTo = fncConvDateTimeFmt(clsEnum.e_date_type.date_time, prm_strDateTo)

        '休日の対象期間のデータを取得
        strWhere = "休日開始年月日 <= '{0}' AND 休日終了年月日 >= '{1}' "
        strWhere = String.Format(strWhere, dtTo.ToString("yyyyMMdd"), dtFrom.ToString("yyyyMMdd"))
        dtHoliday = cDB.fncGetTblData(clsEnum.e_data_kind.m_holiday _
                                      , "" _
                                      , strWhere)
        'テーブルの作成
        dtWrk = dtFrom
        Do While dtWrk <= dtTo
            strHiduke = dtWrk.ToString("yyyyMMdd")
            '曜日種別をセット
            Select Case dtWrk.DayOfWeek
                Case DayOfWeek.Saturday : iKind = clsEnum.e_week_kind.saturday
                Case DayOfWeek.Sunday : iKind = clsEnum.e_week_kind.holiday
                Case Else : iKind = clsEnum.e_week_kind.weekday
            End Select
            If iKind <> clsEnum.e_week_kind.holiday Then
                '曜日区分が休日でない場合（土曜または平日）
                '休日テーブルに日付が含まれていれば休日をセットする
                For iX = 0 To dtHoliday.Rows.Count - 1
                    If dtHoliday.Rows(iX)("休日開始年月日") <= strHiduke And dtHoliday.Rows(iX)("休日終了年月日") >= strHiduke Then
                        iKind = clsEnum.e_week_kind.holiday
                        Exit For
                    End If
                Next
            End If

            With dtRet
                .Rows.Add(strHiduke _
                          , CInt(dtWrk.ToString("MM")).ToString _
                          , CInt(dtWrk.ToString("dd")).ToString _
                          , fncGetYoubiName(dtWrk, clsEnum.e_week_fmt.str1) _
                          , iKind _
                          , CInt(dtWrk.DayOfWeek) + (If(prm_SundayNo_0, 0, 1)))
            End With
            dtWrk = DateAdd(DateInterval.Day, 1, dtWrk)
        Loop

        Return dtRet
    End Function
    ''' <summary>休日テーブルの取得</summary>
    Function fncGetHolidayDt(ByVal prm_strDateFrom As String, ByVal prm_strDateTo As String) As DataTable
        Dim cDB As New clsDbMain
        Dim strWhere As String
        Dim dtHoliday As DataTable

        strWhere = "休日開始年月日 <= '{0}' AND 休日終了年月日 >= '{1}' "
        ' Both arguments should be yyyyMMdd to match the stored text. Doubling single quotes stops
        ' a quote in the input from ending the SQL literal. It uses the same overlap test as the
        ' calendar builders.
        strWhere = String.Format(strWhere, Replace(prm_strDateTo, "'", "''"), Replace(prm_strDateFrom, "'", "''"))
        dtHoliday = cDB.fncGetTblData(clsEnum.e_data_kind.m_holiday _
                                      , "" _
                                      , strWhere)
        Return dtHoliday
    End Function
    ''' <summary>日付型の文字列を指定のフォーマットに変更</summary>
    Private Function fncConvDateTimeFmt(ByVal prm_ret_type As clsEnum.e_date_type _
                                        , ByVal prmDateTime As Object) As Object
        ' Performs only two conversions. Any other combination, such as text requested for a value
        ' that is not a date, returns the input unchanged.
        Dim ret_val As Object = prmDateTime

        If prm_ret_type = clsEnum.e_date_type.date_time And IsDate(prmDateTime) = False Then
            ' Reached only when IsDate rejects the value, for example plain digits like
            ' "20240315", which then get slashes inserted before CDate.
            ret_val = CDate(fncSetYmdSlash(CStr(prmDateTime)))
        ElseIf prm_ret_type = clsEnum.e_date_type.text And IsDate(prmDateTime) Then
            ret_val = prmDateTime.ToString
        End If

        Return ret_val
    End Function
    Function fncCnvDateTime(ByVal prm_ymd As String) As DateTime
        ' Expects yyyyMMdd, and the slashed text is read by CDate in the current culture.
        Return CDate(fncSetYmdSlash(prm_ymd))
    End Function
    ''' <summary>数値文字列をスラッシュ(/)で区切る</summary>
    ''' <param name="strDate">対象日付(yyyyMMdd,yyyyMM, MMdd)</param>
    ''' <param name="prm_blnYear">年あり</param>
    ''' <returns>スラッシュ有の日付</returns>
    Public Function fncSetYmdSlash(ByVal strDate As String, Optional ByVal prm_blnYear As Boolean = True) As String

        ' Empty input returns "". For example, "20240315" gives "2024/03/15" and "202403" gives
        ' "2024/03".
        Dim strRet As String = ""
        With strDate
            If strDate.Length > 0 Then
                If prm_blnYear Then
                    strRet = .Substring(0, 4) & "/"
                End If
                ' Characters 4 and 5 are always read as the month, so the year digits must be
                ' present even when prm_blnYear drops them, and "20240315" then gives "03/15". A
                ' day part is added only when the length is exactly 8.
                strRet = strRet & .Substring(4, 2) & If(strDate.Length = 8, "/" & .Substring(6, 2), "")
            End If
        End With

        Return strRet
    End Function
    '------------------------------------------------------------------------------
    '　概　要：数値文字列を年月日文字列へ変換(年付加)
    '　備　考： ○年○月○日形式
    '------------------------------------------------------------------------------
    Public Function fncGetYmdJp(ByVal prm_strDate As String _
                                , Optional ByVal prm_blnWeek As Boolean = True _
                                , Optional ByVal prm_blnYear As Boolean = True) As String
        Dim intYear, intMonth, intDay As Integer
        Dim strWk As String = ""
        Dim youbi_dt As Date

        '年月日を数値に置き換え
        With prm_strDate
            ' The input is read by position: four digits of year, then two of month, then two of
            ' day when present.
            intYear = CInt(.Substring(0, 4))
            intMonth = CInt(.Substring(4, 2))
            intDay = 0
            If .Length = 8 Then intDay = CInt(.Substring(6, 2))
        End With

        If prm_blnYear Then
            strWk = strWk & CStr(intYear) & "年"
        End If
        ' PadLeft pads with a space, so month 3 becomes " 3月", which keeps the columns aligned.
        strWk = strWk & intMonth.ToString.PadLeft(2) & "月"

        ' A yyyyMM input leaves intDay at 0, so neither the day nor the weekday is added.
        If intDay <> 0 Then
            strWk = strWk & intDay.ToString.PadLeft(2) & "日"
            If prm_blnWeek Then
                ' This runs only for 8-character input, which is the length the yyyyMMdd pattern
                ' needs.
                youbi_dt = DateTime.ParseExact(prm_strDate, "yyyyMMdd", Nothing)
                strWk = strWk & " " & fncGetYoubiName(youbi_dt, clsEnum.e_week_fmt.str3)
            End If
        End If

        fncGetYmdJp = strWk
        Exit Function
    End Function
    ''' <summary>月末を求める</summary>
    ''' <param name="prm_date">対象年月(yyyyMMdd ,yyyyMM ,yyyy/MM/dd)</param>
    Function fncGetMonthLastDay(ByVal prm_date As Object _
                                , ByVal prm_ret_type As clsEnum.e_date_type _
                                , Optional ByVal prm_ret_fmt As String = "yyyyMMdd") As Object
        Dim date_wk As String = ""
        Dim ret_val As Object
        Dim date_dt As Date
        ' Date values and strings such as "2024/02/10" take this branch, and the day is dropped by
        ' the yyyyMM format.
        If IsDate(prm_date) Then
            date_dt = CDate(prm_date)
            date_wk = date_dt.ToString("yyyyMM")
        Else
            ' For digit strings the slashes are removed and the first six characters are kept as
            ' yyyyMM. This late-bound call expects prm_date to hold a String.
            date_wk = prm_date.Replace("/", "").Substring(0, 6)
        End If
        date_wk &= "01"

        ' Moves to the 1st of the next month and then back one day. "202402" gives 2024/02/01,
        ' then 2024/03/01, then 2024/02/29, so month length and leap years need no table.
        ret_val = DateAdd(DateInterval.Month, 1, CDate(fncConvDateTimeFmt(clsEnum.e_date_type.date_time, date_wk)))
        ret_val = DateAdd(DateInterval.Day, -1, CDate(ret_val))
        ' date_time returns the Date as an Object. text formats it with prm_ret_fmt, and "dd"
        ' gives "29", the form fncGetCalenDt reads.
        If prm_ret_type = clsEnum.e_date_type.text Then
            date_dt = CDate(ret_val)
            ret_val = date_dt.ToString(prm_ret_fmt)
        End If
        Return ret_val
    End Function
    ''' <summary>和暦で表示</summary>
    ''' <param name="strPrmDate">年月日</param>
    ''' <param name="prmFmt">変換出力形式</param>
    ''' <returns>和歴</returns>
    Function fncGetWareki(ByVal strPrmDate As String _
                          , Optional ByVal prmFmt As clsEnum.e_ymd_kind = clsEnum.e_ymd_kind.gmd _
                          , Optional ByVal prm_gannen_disp As Boolean = True) As String

        Dim strDate As String = ""
        Dim strMonth As String = ""
        Dim strDay As String = ""
        Dim bln_srch_db As Boolean = False
        Dim strCnvDate As String = ""
        ' Normalizes the input to yyyy/MM/dd: four digits become January 1 and six digits become
        ' day 1. Any other length is assumed to be in slash form already.
        Select Case strPrmDate.Length
            Case Is = 4 : strCnvDate = strPrmDate & "/01/01"
            Case Is = 6 : strCnvDate = fncSetYmdSlash(strPrmDate) & "/01"
            Case Is = 8 : strCnvDate = fncSetYmdSlash(strPrmDate)
            Case Else : strCnvDate = strPrmDate
        End Select

        ' The month and day are taken from positions 5 and 8, so slash input must be zero-padded,
        ' as in "2019/05/01". PadLeft pads with a space, like fncGetYmdJp.
        strMonth = Integer.Parse(strCnvDate.Substring(5, 2)).ToString.PadLeft(2)
        strDay = Integer.Parse(strCnvDate.Substring(8, 2)).ToString.PadLeft(2)

        If Not IsNothing(clsShard.pub_gengo_db_dt) Then
            Dim flt_dt As DataTable
            Dim strWhere As String
            Dim dtr_wrk As DataRow
            flt_dt = clsShard.pub_gengo_db_dt.Clone
            ' Keeps the era rows whose inclusive 開始年月日 to 終了年月日 range contains the date as
            ' yyyyMMdd.
            strWhere = String.Format("開始年月日<='{0}' and 終了年月日>='{0}' ", strCnvDate.Replace("/", ""))
            For Each dtr_wrk In clsShard.pub_gengo_db_dt.Select(strWhere)
                flt_dt.ImportRow(dtr_wrk)
            Next

            ' The era table is used only when exactly one row matches. No match or several matches
            ' fall through to JapaneseCalendar.
            If flt_dt.Rows.Count = 1 Then
                Dim ret_year As String
                Dim int_ret_year, year_now As Integer
                year_now = Integer.Parse(strPrmDate.Substring(0, 4))
                ' The era year is the year minus the era's start year plus one. A start in 2019
                ' and a year of 2021 give 3.
                int_ret_year = year_now - Integer.Parse(flt_dt.Rows(0)("開始年月日").ToString.Substring(0, 4)) + 1
                ' 1年表示の場合
                ret_year = flt_dt.Rows(0)("元号") & If(int_ret_year <> 1 OrElse prm_gannen_disp = False, int_ret_year.ToString & "年", flt_dt.Rows(0)("年表示"))

                Select Case prmFmt
                    Case clsEnum.e_ymd_kind.y : strDate = ret_year
                    Case clsEnum.e_ymd_kind.ym : strDate = ret_year & String.Format("{0}月", strMonth)
                    Case Else : strDate = ret_year & String.Format("{0}月{1}日", strMonth, strDay)
                End Select
                bln_srch_db = True
            End If

        End If

        ' "g" gives the era name and "y" gives the year of the era. Month and day are placed as
        ' literal text, so their space padding matches the branch above.
        If Not bln_srch_db Then
            '.NETの時代変換機能を使用していたが、名称が旧字体になってしまう為、元号変換DBを使用する方式に変更
            'CalenderをJapaneseCalendarに設定
            Dim ci = New CultureInfo("ja-JP")
            ci.DateTimeFormat.Calendar = New JapaneseCalendar()
            Dim ret_date = CDate(strCnvDate)
            Select Case prmFmt
                Case clsEnum.e_ymd_kind.y : strDate = ret_date.ToString("gy年", ci) '「平成27年」
                Case clsEnum.e_ymd_kind.ym : strDate = ret_date.ToString(String.Format("gy年{0}月", strMonth), ci) '「平成9年12月」
                Case Else : strDate = ret_date.ToString(String.Format("gy年{0}月{1}日", strMonth, strDay), ci) '「平成3年8月17日」
            End Select
        End If

        Return strDate
    End Function
    ''' <summary>曜日の取得</summary>
    ''' <param name="objDate">年月日</param>
    ''' <param name="prm_ret_week_fmt">曜日の出力フォーマット</param>
    ''' <returns>曜日</returns>
    Function fncGetYoubiName(ByVal objDate As Object,
                                  Optional ByVal prm_ret_week_fmt As clsEnum.e_week_fmt = clsEnum.e_week_fmt.kakko) As String
        Dim fncbefore As String = ""
        Dim dateval As Date
        ' Goes through fncConvDateTimeFmt, so yyyyMMdd strings, slash strings and Date values are
        ' all accepted.
        dateval = CDate(fncConvDateTimeFmt(clsEnum.e_date_type.date_time, objDate))
        Select Case prm_ret_week_fmt
            ' WeekdayName returns the full name in the current culture. The formats keep its first
            ' one, two or three characters, and kakko wraps the first character in parentheses. A
            ' format not listed here returns "".
            Case clsEnum.e_week_fmt.kakko : fncbefore = "(" & WeekdayName(Weekday(dateval, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).Substring(0, 1) & ")"
            Case clsEnum.e_week_fmt.str1 : fncbefore = WeekdayName(Weekday(dateval, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).Substring(0, 1)
            Case clsEnum.e_week_fmt.str2 : fncbefore = WeekdayName(Weekday(dateval, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).Substring(0, 2)
            Case clsEnum.e_week_fmt.str3 : fncbefore = WeekdayName(Weekday(dateval, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).Substring(0, 3)
        End Select

        Return fncBefore
    End Function
    ''' <summary>曜日により色を変更する</summary>
    Function fncGetWeekColor(ByVal prm_week_kind As clsEnum.e_week_kind _
                             , Optional ByVal prm_this_month As Boolean = True) As Color
        ' prm_this_month False gives lighter shades for days outside the base month, such as the
        ' padding weeks from fncGetCalenDt. Unknown kinds are colored like weekdays.
        Dim ret_color As Color
        Select Case prm_week_kind
            Case clsEnum.e_week_kind.holiday
                ret_color = If(prm_this_month, System.Drawing.Color.Red, System.Drawing.Color.Pink)
            Case clsEnum.e_week_kind.saturday
                ret_color = If(prm_this_month, System.Drawing.Color.Blue, System.Drawing.Color.RoyalBlue)
            Case clsEnum.e_week_kind.weekday
                ret_color = If(prm_this_month, System.Drawing.Color.Black, System.Drawing.Color.Gray)
            Case Else
                ret_color = If(prm_this_month, System.Drawing.Color.Black, System.Drawing.Color.Gray)
        End Select
        Return ret_color
    End Function
    ''' <summary>テーブルから曜日区分を取得する</summary>
    ''' <param name="prm_dt">曜日区分テーブル</param>
    ''' <param name="prm_date">年月日</param>
    Function fncGetWeekKind(ByVal prm_dt As DataTable _
                            , ByVal prm_date As String) As clsEnum.e_week_kind
        ' A linear scan where the first matching 年月日 wins. A date not in the table counts as a
        ' weekday, so prm_dt should come from fncGetCalenDt or fncGetCalenDtEx.
        Dim ret_val As clsEnum.e_week_kind = clsEnum.e_week_kind.weekday
        Dim ix As Integer
        For ix = 0 To prm_dt.Rows.Count - 1
            If prm_dt.Rows(ix)("年月日") = prm_date Then
                ret_val = CType(prm_dt.Rows(ix)("曜日種別"), clsEnum.e_week_kind)
                Exit For
            End If
        Next

        Return ret_val
    End Function
    ''' <summary>年度を年に変換</summary>
    ''' <remarks>1～3月は+1,4～12月は+0</remarks>
    Function fncNendoToNen(ByVal strNendo As String, ByVal intTuki As Integer) As String

        Dim intNen As Integer

        ' The fiscal year starts in April. Fiscal year 2023 with month 2 gives 2024, and months
        ' from 4 to 12 keep the year. Val turns non-numeric text into 0.
        If intTuki >= 1 And intTuki < 4 Then
            intNen = CInt(Val(strNendo)) + 1
        Else
            intNen = CInt(Val(strNendo))
        End If

        fncNendoToNen = CStr(intNen)

    End Function
    ''' <summary>
    '''  年を年度に変換
    ''' </summary>
    ''' <param name="strNen">年</param>
    ''' <param name="intTuki">月</param>
    ''' <remarks>1～3月は-1,4～12月は+0</remarks>
    Function fncNenToNendo(ByVal strNen As String, ByVal intTuki As Integer) As String

        Dim intNendo As Integer

        ' The inverse of fncNendoToNen: year 2024 with month 2 gives fiscal year 2023.
        If intTuki >= 1 And intTuki < 4 Then
            intNendo = CInt(Val(strNen)) - 1
        Else
            intNendo = CInt(Val(strNen))
        End If

        fncNenToNendo = CStr(intNendo)

    End Function
    ''' <summary>日付の差を求める</summary>
    ''' <param name="prm_date_from">開始日</param>
    ''' <param name="prm_date_to">終了日</param>
    Function fncGetDateDiff(ByVal prm_date_from As String _
                            , ByVal prm_date_to As String _
                            , ByVal prm_date_term As clsEnum.e_date_term) As Integer
        ' Both dates are yyyyMMdd. The result is negative when prm_date_from is later, and 0 for a
        ' term not listed here.
        Dim ret_val As Integer = 0
        Dim date_fr As String = fncSetYmdSlash(prm_date_from)
        Dim date_to As String = fncSetYmdSlash(prm_date_to)
        Select Case prm_date_term
            ' DateDiff by year counts calendar-year boundaries crossed, so 20231231 to 20240101
            ' gives 1.
            Case clsEnum.e_date_term.y : ret_val = CInt(DateDiff(DateInterval.Year, Date.Parse(date_fr), Date.Parse(date_to), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            Case clsEnum.e_date_term.ym
                ' Moving both dates to the 1st means only month boundaries count, so 20240131 to
                ' 20240201 gives 1.
                date_fr = date_fr.Substring(0, 7) & "/01"
                date_to = date_to.Substring(0, 7) & "/01"
                ret_val = CInt(DateDiff(DateInterval.Month, Date.Parse(date_fr), Date.Parse(date_to), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            Case clsEnum.e_date_term.ymd : ret_val = CInt(DateDiff(DateInterval.Day, Date.Parse(date_fr), Date.Parse(date_to), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
        End Select
        Return ret_val
    End Function
    ''' <summary>日付に月を加算する</summary>
    Function fncGetAddDateYYYYMMDD(ByVal prm_date As String _
                                , ByVal prm_number As Integer _
                                , ByVal prm_date_interval As Microsoft.VisualBasic.DateInterval) As String
        Dim year_month As String = CStr(0)
        ' The slashed yyyyMMdd string is converted to DateTime implicitly on assignment.
        Dim date_dt As DateTime = fncSetYmdSlash(prm_date)
        ' Adding months clamps to the end of the month, so 20240131 plus 1 month gives 20240229.
        date_dt = DateAdd(prm_date_interval, prm_number, date_dt)
        year_month = date_dt.ToString("yyyyMMdd")
        Return year_month
    End Function
End Class
