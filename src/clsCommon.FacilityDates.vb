' Helpers on the shared clsCommon partial class for menu data. They total nutrient values of a
' draft menu, count servings by resident category, work back delivery and cooking days from a menu
' day, look up a menu name, and compute unit-conversion amounts and BMI. Every database read goes
' through clsDbMain. Derived numbers are passed through fncHasuShori before they are returned. The
' cooking-day routines share DataViews with their callers and overwrite each view's RowFilter,
' leaving it set after they return.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Math

Partial Public Class clsCommon

    ''' <summary>
    ''' 施設の栄養価を求める
    ''' </summary>
    ''' <param name="prm_eiyoka_inf">[I ] 栄養価情報 srtEiyoka</param>
    ''' <param name="prm_genNo">[I ] 献立原案番号</param>
    ''' <param name="prm_timeKbn">[I ] 時間区分(1:朝食 2:昼食 3:夕食 4:補食１ 5:補食２)</param>
    ''' <param name="prm_shokushuKbn">[I ] 食種区分( Ｍ食種マスタ参照 )</param>
    ''' <param name="prm_edaNo">[I ] 献立枝番</param>
    ''' <param name="prm_konNo">[I ] 献立番号</param>
    ''' <param name="prm_ryoriNo">[I ] 料理番号</param>
    ''' <param name="prm_sys_netu_umu">[I ] システム設定 熱量算出有無区分</param>
    ''' <param name="prm_hitoriBunG"></param>
    ''' <param name="prm_strTblNm_Pre"></param>
    ''' <param name="prm_Tanka"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetGenEiyokaSisetu(prm_eiyoka_inf() As srtEiyoka _
                                          , prm_genNo As Integer, prm_timeKbn As Integer, prm_shokushuKbn As Integer _
                                          , prm_edaNo As Integer, prm_konNo As Integer, prm_ryoriNo As Integer _
                                          , prm_sys_netu_umu As Boolean, Optional ByRef prm_hitoriBunG As Double = 0, Optional prm_strTblNm_Pre As String = "" _
                                          , Optional ByRef prm_Tanka As Double = 0) As Double()

        ' Totals nutrient values over every food row matched in the draft-menu tables and returns
        ' one total per entry of prm_eiyoka_inf, in the same order. Gram and price totals come
        ' back through the ByRef arguments. Each row's value goes through fncHasuShori with that
        ' nutrient's deci_keta before it is added, so the result is a sum of per-row processed
        ' values rather than a processed sum.
        Dim jcom As New clsDbMain
        Dim intEiyoCnt As Integer = 0
        Dim i_genEiyoka() As Double
        Dim strSQL As String = ""        'ＳＱＬ
        Dim strWSql As String = ""

        Dim dt_gen_eiyo_inf As DataTable
        Dim decVal As Decimal
        Dim iDecKeta As Integer
        Dim i4byo As Integer
        Dim i As Integer

        If IsNothing(prm_eiyoka_inf) = False Then
            intEiyoCnt = prm_eiyoka_inf.Length
            strSQL = jcom.fncGetEiyokaSelectSql(prm_eiyoka_inf, "一人分量g1", "熱損耗フラグ", prm_sys_netu_umu, True)
        End If

        ' The row loop reads this summed column back by the alias 一人分量g, so the alias and that
        ' read must match.
        strSQL &= ",SUM(一人分量g1) [一人分量g] "

        ' With no nutrient list, intEiyoCnt stays 0 and this makes an empty array. The inner loop
        ' then never runs, and only grams and price are gathered.
        ReDim i_genEiyoka(intEiyoCnt - 1)

        ' A Double is never Nothing, so both outputs are always reset to 0 here, discarding
        ' whatever the caller passed in.
        If IsNothing(prm_hitoriBunG) = False Then prm_hitoriBunG = 0
        If IsNothing(prm_Tanka) = False Then prm_Tanka = 0

        ' For the time, diet type and menu number, a value of 0 acts as a wildcard; for the branch
        ' number, -1 does. A wildcard becomes ">0" or ">-1", so its placeholder is absent and
        ' String.Format ignores that argument. For example, prm_timeKbn = 0 and prm_shokushuKbn =
        ' 2 give "時間区分 >0" and "食種区分 =2". The draft number has no wildcard, and 献立年月 = '' limits
        ' the match to rows with an empty year-month.
        strWSql = "T_献立基本料理.献立原案番号 =  {0} " & Environment.NewLine
        strWSql &= "AND T_献立基本料理.献立年月 = '' " & Environment.NewLine
        strWSql &= "AND T_献立基本料理.時間区分 " & If(prm_timeKbn = 0, ">0", "={1}") & Environment.NewLine
        strWSql &= "AND T_献立基本料理.食種区分 " & If(prm_shokushuKbn = 0, ">0", "={2}") & Environment.NewLine
        strWSql &= "AND T_献立基本料理.献立枝番 " & If(prm_edaNo = -1, ">-1", "={3}") & Environment.NewLine
        strWSql &= "AND T_献立基本料理.献立番号 " & If(prm_konNo = 0, ">0", "={4}") & Environment.NewLine
        strWSql = String.Format(strWSql, prm_genNo, prm_timeKbn, prm_shokushuKbn, prm_edaNo, prm_konNo)

        ' The dish condition is added only for a positive number. The already formatted text is
        ' formatted again, so {0} now stands for prm_ryoriNo.
        If prm_ryoriNo > 0 Then
            strWSql &= "AND T_献立基本料理.料理番号 = {0} " & Environment.NewLine
            strWSql = String.Format(strWSql, prm_ryoriNo)
        End If


        ' Both table names get the same prefix and are joined by a tab, so a caller can aim the
        ' query at another pair of tables with matching columns.
        dt_gen_eiyo_inf = jcom.fncGetTblData(clsEnum.e_data_kind.k_data_ren, strSQL, strWSql, "[" & prm_strTblNm_Pre & "T_献立基本料理]" & vbTab & "[" & prm_strTblNm_Pre & "T_献立基本食品]")

        Try

            For i4byo = 0 To dt_gen_eiyo_inf.Rows.Count - 1

                If IsNothing(prm_hitoriBunG) = False Then prm_hitoriBunG += dt_gen_eiyo_inf.Rows(i4byo)("一人分量g")
                If IsNothing(prm_Tanka) = False Then prm_Tanka += dt_gen_eiyo_inf.Rows(i4byo)("単価")

                For i = 0 To intEiyoCnt - 1

                    iDecKeta = prm_eiyoka_inf(i).deci_keta
                    ' The column name is built from the nutrient's no, so an entry with no = 3
                    ' reads column 栄養価3. A DBNull in that column makes the Decimal assignment
                    ' throw.
                    decVal = dt_gen_eiyo_inf.Rows(i4byo)("栄養価" & prm_eiyoka_inf(i).no.ToString)

                    i_genEiyoka(i) += Double.Parse(CStr(fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal, iDecKeta)))

                Next

            Next

            ' The price total goes through fncHasuShori at 2 digits once, after all rows are
            ' summed, unlike nutrients, which are processed row by row.
            If IsNothing(prm_Tanka) = False Then prm_Tanka = Double.Parse(CStr(fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CDec(prm_Tanka), 2)))

        Finally
            ' The table is disposed even when a read or parse throws. With no Catch here, that
            ' exception reaches the caller unwrapped.
            If IsNothing(dt_gen_eiyo_inf) = False Then dt_gen_eiyo_inf.Dispose()
        End Try

        Return i_genEiyoka

    End Function


    ''' <summary>
    ''' 給食数を求める
    ''' </summary>
    ''' <param name="prm_sisetu_no">[I ] 施設番号( Ｔ献立保存 ）</param>
    ''' <param name="prm_time_kbn">[I ] 時間区分 ( Ｔ献立保存 ）</param>
    ''' <param name="prm_ssyu_kbn">[I ] 食種区分 ( Ｔ献立保存 ）</param>
    ''' <param name="prm_eda_no">[I ] 献立枝番 ( Ｔ献立保存 ）</param>
    ''' <param name="prm_date">[I ] 献立日</param>
    ''' <param name="prm_kon_kind">[I ] 献立の種類(0:予定 1:実施｜最終予定) defaultは、0:予定</param>
    ''' <param name="prm_blnGetNyusyoKbnOffShs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetShsKbn(prm_sisetu_no As Integer, prm_time_kbn As Integer, prm_ssyu_kbn As Integer _
                                 , prm_eda_no As Integer, prm_date As String _
                                 , Optional ByVal prm_kon_kind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                                 , Optional ByVal prm_blnGetNyusyoKbnOffShs As Boolean = False) As srtShs()

        ' Returns an array indexed from 1 for the rows matched by facility, time, diet type,
        ' branch and date. Element 0 carries the totals of actual and converted head counts. With
        ' no rows the array has only element 0, with zero totals; on failure an exception is
        ' thrown instead.
        Dim rtShs() As srtShs = Nothing

        Try

            Dim jcom As clsDbMain
            Dim jdt As DataTable
            Dim i As Integer

            Dim jnin As Integer = 0      '人数
            ' Nothing for a Decimal is 0, so the converted total starts at zero.
            Dim dblKan_nin As Decimal = Nothing   '換算人

            Dim decTMP As Decimal

            jcom = New clsDbMain

            ' The planned-or-actual choice selects one of two data kinds. The keys are packed
            ' tab-separated in the order facility, time, diet, branch, date, and "1" goes in the
            ' last slot only when prm_blnGetNyusyoKbnOffShs is set.
            jdt = jcom.fncGetTblData(If(prm_kon_kind = clsEnum.e_kon_kind.yotei, clsEnum.e_data_kind.y_sisetu_shs_syo _
                                        , clsEnum.e_data_kind.j_sisetu_shs_syo), _
                                        CStr(prm_sisetu_no) & vbTab & CStr(prm_time_kbn) & vbTab & CStr(prm_ssyu_kbn) & vbTab & CStr(prm_eda_no) & vbTab & prm_date _
                                        , "" _
                                        , "" _
                                        , IIf(prm_blnGetNyusyoKbnOffShs, "1", "") _
                                        )

            Try

                decTMP = 0

                If jdt.Rows.Count > 0 Then

                    ' ReDim with the row count gives n + 1 slots, so rows map to indexes 1 to n
                    ' and index 0 stays free for the totals.
                    ReDim rtShs(jdt.Rows.Count)

                    For i = 1 To jdt.Rows.Count

                        With jdt.Rows(i - 1)

                            rtShs(i).gakunen_no = .Item("入所者区分")
                            rtShs(i).gakunen_name = .Item("入所者区分名")
                            rtShs(i).shokuin_flg = .Item("職員フラグ")
                            rtShs(i).kan_ritu = .Item("換算率")
                            rtShs(i).base_nin = .Item("基本人数")

                            ' Only rows with 実施フラグ = 1 add to the totals. Other rows keep their
                            ' category data but get zero counts.
                            If .Item("実施フラグ") = 1 Then
                                ' Planned menus read the planned head count; every other kind
                                ' reads the actual one.
                                rtShs(i).jitu_nin = If(prm_kon_kind = clsEnum.e_kon_kind.yotei, .Item("予定実人数"), .Item("実績実人数"))       '予定実人数
                                ' The converted count is head count times rate, passed through
                                ' fncHasuShori at 2 digits. For example, 30 people at rate 0.85
                                ' give 25.5 before that call.
                                decTMP = rtShs(i).jitu_nin * rtShs(i).kan_ritu
                                rtShs(i).kan_nin = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTMP, 2)
                                jnin += rtShs(i).jitu_nin
                                dblKan_nin += rtShs(i).kan_nin
                            Else
                                rtShs(i).jitu_nin = 0
                                rtShs(i).kan_nin = 0
                            End If

                        End With

                    Next

                Else

                    ReDim rtShs(0)

                End If

                ' Only the number and the two totals are set on element 0; its name, flag, rate
                ' and base count keep default values.
                rtShs(0).gakunen_no = 0
                rtShs(0).jitu_nin = jnin
                rtShs(0).kan_nin = dblKan_nin

            Finally
                If IsNothing(jdt) = False Then jdt.Dispose()
            End Try

        Catch ex As ThrowException
            ' A ThrowException gets this method added to its path and is rethrown. Any other
            ' exception is wrapped once into a ThrowException. Every method below with the same
            ' handlers behaves the same way.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        Return rtShs

    End Function


    ''' <summary>
    ''' 納品日の取得（納品業者が曜日設定されている場合、曜日計算をする）
    ''' </summary>
    ''' <param name="prm_strKonDate">[I ] 献立日</param>
    ''' <param name="prm_intNouhinKbn">[I ] -1:納品なし 0:納品当日 1:納品前日</param>
    ''' <param name="prm_intGyoCode">[I ] 業者コード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetNouhinbiSisetu(prm_strKonDate As String, prm_intNouhinKbn As Integer, prm_intGyoCode As Integer) As String

        ' Works back from a yyyyMMdd menu day to the delivery day. It steps back prm_intNouhinKbn
        ' days. Then, if the supplier has a master row, it keeps stepping back one day at a time
        ' past weekdays flagged in that row and, when that row's 休 flag is set, past days inside
        ' any holiday range.
        Dim strNouhinbi As String = ""

        Try

            Dim booIsNotNouhinDay() As Boolean
            Dim booWhileLoop As Boolean
            Dim cdt As DataTable
            Dim jcom As clsDbMain
            Dim dtDate As Date
            Dim intKonDate As Integer
            Dim intAdd As Integer
            Dim strSql As String = ""
            Dim intRow As Integer

            jcom = New clsDbMain

            ' Slots 0 to 6 hold weekday flags in DayOfWeek order (Sunday = 0), so a DayOfWeek
            ' value indexes them directly. Slot 7 holds the 休 flag.
            ReDim booIsNotNouhinDay(7)

            ' -1 (no delivery) yields an empty string.
            If prm_intNouhinKbn = -1 Then
                Return strNouhinbi
            End If

            ' Same-day delivery with no supplier returns the input as it is, without parsing it.
            If prm_intNouhinKbn = 0 AndAlso prm_intGyoCode = 0 Then
                Return prm_strKonDate
            End If

            For intRow = 0 To UBound(booIsNotNouhinDay)
                booIsNotNouhinDay(intRow) = False
            Next


            ' Appending "0000" lets the eight-digit day parse with the hour-minute format. Input
            ' that is not exactly yyyyMMdd makes ParseExact throw, which the outer Catch wraps.
            prm_strKonDate = prm_strKonDate & "0000"

            dtDate = Date.ParseExact(prm_strKonDate, "yyyyMMddHHmm", Nothing)

            ' The day count is negated, so 1 moves one day earlier and 0 leaves the day unchanged.
            intAdd = (-1) * prm_intNouhinKbn

            dtDate = dtDate.AddDays(intAdd)


            If prm_intGyoCode = 0 Then
                Return dtDate.ToString("yyyyMMdd")
            End If

            ' Only the first matching supplier row is read.
            cdt = jcom.fncGetTblData(clsEnum.e_data_kind.m_gyousha, "", String.Format("業者コード={0} ", prm_intGyoCode), "", "", "")

            Try

                ' An unknown supplier code returns the shifted day without weekday or holiday
                ' checks.
                If cdt.Rows.Count = 0 Then
                    Return dtDate.ToString("yyyyMMdd")
                Else
                    booIsNotNouhinDay(0) = cdt.Rows(0).Item("日")
                    booIsNotNouhinDay(1) = cdt.Rows(0).Item("月")
                    booIsNotNouhinDay(2) = cdt.Rows(0).Item("火")
                    booIsNotNouhinDay(3) = cdt.Rows(0).Item("水")
                    booIsNotNouhinDay(4) = cdt.Rows(0).Item("木")
                    booIsNotNouhinDay(5) = cdt.Rows(0).Item("金")
                    booIsNotNouhinDay(6) = cdt.Rows(0).Item("土")
                    booIsNotNouhinDay(7) = cdt.Rows(0).Item("休")

                    Dim booAry As Boolean = False

                    ' If all seven weekday flags are set there is no day to move to, and the shifted
                    ' date is returned as it is.
                    For intRow = 0 To 6
                        If Not booIsNotNouhinDay(intRow) Then
                            booAry = True
                            Exit For
                        End If
                    Next

                    If Not booAry Then
                        Return dtDate.ToString("yyyyMMdd")
                    End If

                End If

            Finally
                If IsNothing(cdt) = False Then cdt.Dispose()
            End Try


            intKonDate = dtDate.DayOfWeek

            booWhileLoop = False

            ' The loop ends only on a day that is neither a flagged weekday nor, when 休 is set,
            ' inside a holiday range. After a holiday step, booWhileLoop skips the weekday test,
            ' so the new day is checked for holidays first. Because at least one weekday is
            ' unflagged, weekday steps alone stop within six days. Example: a Monday menu day with
            ' kbn 1 gives Sunday; if 日 is flagged and 休 is clear, the day moves to Saturday, which
            ' is returned if 土 is clear.
            While True


                If booIsNotNouhinDay(7) = True Then

                    strSql = String.Format("休日開始年月日<='{0}' and 休日終了年月日>='{0}' ", dtDate.ToString("yyyyMMdd"))

                    ' One holiday query runs on each pass while 休 is set, and its table is
                    ' disposed before the next pass.
                    cdt = jcom.fncGetTblData(clsEnum.e_data_kind.m_holiday, "", strSql, "", "", "")

                    Try

                        If cdt.Rows.Count <> 0 Then
                            dtDate = dtDate.AddDays(-1)
                            intKonDate = CInt(dtDate.DayOfWeek)
                            booWhileLoop = True
                        Else
                            booWhileLoop = False

                        End If

                    Finally
                        If IsNothing(cdt) = False Then cdt.Dispose()
                    End Try

                End If

                If Not booWhileLoop Then

                    If booIsNotNouhinDay(intKonDate) = True Then
                        dtDate = dtDate.AddDays(-1)
                        intKonDate = CInt(dtDate.DayOfWeek)
                    Else
                        Exit While
                    End If

                End If

            End While


            strNouhinbi = dtDate.ToString("yyyyMMdd")

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

        Return strNouhinbi

    End Function

    ''' <summary>
    ''' 日付が休日かどうか確認し、調理日を求める
    ''' </summary>
    ''' <param name="prm_kon_day"></param>
    ''' <param name="prm_tyoribi_set"></param>
    ''' <param name="prm_sisetu"></param>
    ''' <param name="prm_color"></param>
    ''' <param name="prm_dv_holiday"></param>
    ''' <param name="prm_dv_thoribi"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetThoribi(ByVal prm_kon_day As String _
                                  , ByVal prm_tyoribi_set As Integer _
                                  , Optional ByRef prm_sisetu As Integer = 0 _
                                  , Optional ByRef prm_color As Color = Nothing _
                                  , Optional ByVal prm_dv_holiday As DataView = Nothing _
                                  , Optional ByVal prm_dv_thoribi As DataView = Nothing _
                                   ) As String

        ' The cooking day is the menu day minus prm_tyoribi_set days, with no shift below 1; a
        ' setting of 2 moves a Wednesday menu day to Monday. When prm_sisetu > 0, a display color
        ' for that cooking day is also written to prm_color; otherwise prm_color is left
        ' untouched. The result is yyyyMMdd.
        Dim strThoribi As String = ""
        Dim jcls As New clsDate
        Dim dateThoribi As DateTime
        Dim dateKon As DateTime = jcls.fncCnvDateTime(prm_kon_day)

        '休日ONの場合、献立基本表示外で休日をスキップすることがあるためここに初期値設定
        dateThoribi = dateKon

        Try

            If prm_tyoribi_set < 1 Then

            Else

                dateThoribi = dateThoribi.AddDays(prm_tyoribi_set * -1)

            End If

            ' When prm_sisetu > 0, both DataViews must be supplied, because their RowFilter is set
            ' directly. Both filters stay set on the caller's views after return.
            If prm_sisetu > 0 Then
                Dim dt_thoribi As DataTable
                Dim bln_thoribi() As Boolean
                Dim i As Integer

                ' Slots 0 to 6 stand for 曜日区分 1 to 7 and are indexed by DayOfWeek below, so 曜日区分 1
                ' is Sunday. Rows with other 曜日区分 values, such as 99, are skipped.
                ReDim bln_thoribi(6)

                ' The applicability range is checked against the menu day with time 0. The weekday
                ' tested afterwards is the cooking day's, which can differ from the menu day's.
                prm_dv_thoribi.RowFilter = String.Format("施設番号={0} and 時間区分=0 and 適用開始日<='{1}' and 適用終了日>='{1}'", _
                                                         prm_sisetu _
                                                         , prm_kon_day _
                                                         )
                dt_thoribi = prm_dv_thoribi.ToTable


                Try

                    For i = 0 To dt_thoribi.Rows.Count - 1

                        With dt_thoribi.Rows(i)

                            If .Item("曜日区分") > 0 AndAlso .Item("曜日区分") < 8 Then
                                ' When several rows share a weekday, the last one read decides
                                ' that slot.
                                bln_thoribi(.Item("曜日区分") - 1) = If(.Item("調理日設定") = 1, True, False)
                            End If


                        End With


                    Next

                Finally
                    If IsNothing(dt_thoribi) = False Then dt_thoribi.Dispose()
                End Try

                ' A flagged weekday gets BlueViolet without any holiday check. Otherwise, a
                ' holiday range covering the cooking day gives the holiday color. Failing that,
                ' Saturday gets its own color, Sunday shares the holiday color, and other days get
                ' the weekday color.
                If bln_thoribi(dateThoribi.DayOfWeek) = True Then
                    prm_color = Color.BlueViolet
                Else

                    prm_dv_holiday.RowFilter = String.Format("休日開始年月日<='{0}' and 休日終了年月日>='{0}' ", dateThoribi.ToString("yyyyMMdd"))

                    Dim dt_holi As DataTable = prm_dv_holiday.ToTable

                    Try

                        If dt_holi.Rows.Count <> 0 Then
                            prm_color = jcls.fncGetWeekColor(clsEnum.e_week_kind.holiday)
                        Else

                            Select Case dateThoribi.DayOfWeek()

                                Case DayOfWeek.Saturday
                                    prm_color = jcls.fncGetWeekColor(clsEnum.e_week_kind.saturday)

                                Case DayOfWeek.Sunday
                                    prm_color = jcls.fncGetWeekColor(clsEnum.e_week_kind.holiday)

                                Case Else
                                    prm_color = jcls.fncGetWeekColor(clsEnum.e_week_kind.weekday)

                            End Select
                        End If

                    Finally
                        If IsNothing(dt_holi) = False Then dt_holi.Dispose()
                    End Try

                End If


            End If

            strThoribi = dateThoribi.ToString("yyyyMMdd")

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

        Return strThoribi

    End Function

    ''' <summary>
    ''' 調理日設定（施設別に幅がある場合は見つかり次第、値を返してループ抜ける
    ''' </summary>
    ''' <param name="prm_sisetu">[I ] 施設番号</param>
    ''' <param name="prm_kon_day">[I ] 献立年月日</param>
    ''' <param name="prm_time_kbn">[I ] 時間区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncChkThoribiSet(ByVal prm_sisetu As Integer, ByVal prm_kon_day As String, prm_time_kbn As Integer) As Boolean

        ' Reads the whole settings table on each call and delegates to subGetSisetuThoribiSet. It
        ' returns True only when the weekday-specific 調理日設定 is positive, so no match or several
        ' matches give False. The facility-wide value returned in intTime_kbn is not used.
        Dim blnChk As Boolean = False
        Dim jcom As clsDbMain
        Dim dv_tyoribi As DataView
        Dim intThouribi1 As Integer = 0
        Dim intTime_kbn As Integer = 0

        jcom = New clsDbMain

        dv_tyoribi = jcom.fncGetQueryDataView("select * from M_施設調理日設定 ")
        dv_tyoribi.Sort = "施設番号"

        Call subGetSisetuThoribiSet(prm_sisetu, prm_kon_day, prm_time_kbn, dv_tyoribi, intThouribi1, intTime_kbn)

        If intThouribi1 > 0 Then
            blnChk = True
        End If

        Return blnChk


    End Function


    ''' <summary>
    ''' 施設ごとの調理日設定チェック
    ''' </summary>
    ''' <param name="prm_sisetu">[I ] 施設番号</param>
    ''' <param name="prm_konday">[I ] 献立年月日</param>
    ''' <param name="prm_timekbn">[I ] 時間区分</param>
    ''' <param name="prm_dv_thoribi">[I ] M_施設調理日設定 dataviewオブジェクト（sort:施設番号）</param>
    ''' <param name="prm_tyoribi_set">[ O] 調理日設定</param>
    ''' <param name="prm_tyori_time_kbn">[ O] 時間区分(M_施設調理日設定)</param>
    ''' <remarks></remarks>
    Public Sub subGetSisetuThoribiSet(ByVal prm_sisetu As Integer _
                                      , ByVal prm_konday As String _
                                      , ByVal prm_timekbn As Integer _
                                      , ByVal prm_dv_thoribi As DataView _
                                      , ByRef prm_tyoribi_set As Integer _
                                      , ByRef prm_tyori_time_kbn As Integer _
                                      )

        ' Runs two lookups on the same view. The first matches facility, time, the menu day's
        ' weekday as 1 to 7 (DayOfWeek + 1, so Sunday = 1) and the applicability range. A
        ' Wednesday has DayOfWeek 3 and so matches 曜日区分 4. Exactly one row is required; none or
        ' several give 0.
        Try

            Dim jcls As New clsDate
            Dim datteSyoribi As DateTime = jcls.fncCnvDateTime(prm_konday)
            Dim intWeekDay As Integer = CInt(datteSyoribi.DayOfWeek) + 1
            Dim strWhere As String


            strWhere = "施設番号={0} and 時間区分={1} and 曜日区分={2} and 適用開始日<='{3}' and 適用終了日>='{3}'"
            ' The range test compares the text of prm_konday with the stored start and end
            ' columns, so it must be written in the same form they hold.
            prm_dv_thoribi.RowFilter = String.Format(strWhere, prm_sisetu, prm_timekbn, intWeekDay, prm_konday)

            Dim dtMst As DataTable = prm_dv_thoribi.ToTable

            Try
                If dtMst.Rows.Count = 1 Then
                    prm_tyoribi_set = dtMst.Rows(0)("調理日設定")
                Else
                    prm_tyoribi_set = 0
                End If

            Finally

                If IsNothing(dtMst) = False Then dtMst.Dispose()

            End Try

            ' The second lookup reuses the pattern with time 0 and 曜日区分 99, finding one
            ' facility-wide row independent of weekday and time. Its 調理日設定 goes to
            ' prm_tyori_time_kbn, and this filter stays on the caller's view.
            prm_dv_thoribi.RowFilter = String.Format(strWhere, prm_sisetu, 0, 99, prm_konday)

            Dim dtMst2 As DataTable = prm_dv_thoribi.ToTable

            Try
                If dtMst2.Rows.Count = 1 Then
                    prm_tyori_time_kbn = dtMst2.Rows(0)("調理日設定")
                Else
                    prm_tyori_time_kbn = 0
                End If

            Finally

                If IsNothing(dtMst2) = False Then dtMst2.Dispose()

            End Try

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' 献立名取得
    ''' </summary>
    ''' <param name="prm_intKonGenNo"></param>
    ''' <param name="prm_intShokusyu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetKonGenKonName(ByVal prm_intKonGenNo As Integer, ByVal prm_intShokusyu As Integer) As String

        ' Returns 献立名 from the first row matching the draft number and diet type, with branch 0
        ' and an empty year-month. Time and menu number are unrestricted (> -1). An empty string
        ' is returned when no row matches.
        Dim strKonName As String = ""

        Try

            Dim dt As DataTable
            Dim jcom As clsDbMain

            Dim strSql As String = ""

            jcom = New clsDbMain

            strSql = "献立原案番号={0} AND 献立年月='' AND 時間区分>-1 AND 食種区分={1} AND 献立枝番=0 AND 献立番号>-1"

            strSql = String.Format(strSql, prm_intKonGenNo, prm_intShokusyu)

            dt = jcom.fncGetTblData(clsEnum.e_data_kind.k_gen1, "", strSql, "", "", "")

            Try

                If dt.Rows.Count > 0 Then

                    strKonName = dt.Rows(0).Item("献立名")

                End If

            Finally
                If IsNothing(dt) = False Then dt.Dispose()
            End Try

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

        Return strKonName

    End Function

    ''' <summary>
    ''' 糖尿病治療食、欠食のうち対象である場合の単位変換量nあたりの値を求める
    ''' </summary>
    ''' <param name="prm_tounyou_kbn">[I ] 糖尿病治療タイプ</param>
    ''' <param name="prm_hitori_g">[I ] 1人分量</param>
    ''' <param name="prm_Energy_Kcal">[I ] [エネルギー]</param>
    ''' <param name="prm_koukan_val">[ O] 単位変換量(n)Decimal</param>
    ''' <param name="prm_koukan_text">[ O] 単位変換量(n)Display用文字列</param>
    ''' <remarks></remarks>
    Public Sub subGetTounyouKoukanCalc(ByVal prm_tounyou_kbn As Integer, ByVal prm_hitori_g As Decimal, ByVal prm_Energy_Kcal As Decimal, _
                                       ByRef prm_koukan_val As Decimal, ByRef prm_koukan_text As String)

        ' Both outputs are cleared first, so zero grams or a type below 1 leaves 0 and "". Type 6
        ' divides grams by 300 and shows "＊" instead of a number. Every other positive type
        ' divides energy by 80; for example, 480 kcal gives 6 before fncHasuShori at 1 digit, and
        ' that value is also the text.
        Try

            Dim dblKoukanVal As Double
            Dim dblKeisuVal As Decimal = 80
            Dim dblRokusai As Decimal = 300

            prm_koukan_text = ""
            prm_koukan_val = 0

            If prm_hitori_g = 0 OrElse prm_tounyou_kbn < 1 Then
                '何もしない
            Else


                dblKoukanVal = 0

                Select Case prm_tounyou_kbn

                    Case 6

                        prm_koukan_text = "＊"
                        dblKoukanVal = prm_hitori_g / dblRokusai
                        prm_koukan_val = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblKoukanVal, 1)

                    Case Else

                        dblKoukanVal = prm_Energy_Kcal / dblKeisuVal
                        prm_koukan_val = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblKoukanVal, 1)
                        prm_koukan_text = prm_koukan_val.ToString

                End Select

            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' 腎臓病(人工透析や保存期)対象である場合の単位変換量nあたりの値を求める
    ''' </summary>
    ''' <param name="prm_jinzou_kbn">[I ] 腎臓病食区分</param>
    ''' <param name="prm_hitori_g">[I ] 1人分量</param>
    ''' <param name="prm_Energy_Kcal">[I ] [エネルギー]</param>
    ''' <param name="prm_tanpaku">[I ] [たんぱく質]</param>
    ''' <param name="prm_koukan_val">[ O] 単位変換量(n)Decimal</param>
    ''' <param name="prm_koukan_text">[ O] 単位変換量(n)Display用文字列</param>
    ''' <remarks></remarks>
    Public Sub subGetJinzouKoukanCalc(ByVal prm_jinzou_kbn As Integer, ByVal prm_hitori_g As Decimal, ByVal prm_Energy_Kcal As Decimal, ByVal prm_tanpaku As Decimal, _
                                      ByRef prm_koukan_val As Decimal, ByRef prm_koukan_text As String)

        ' Outputs are cleared first, as in the diabetes version. Type 3 divides grams by 200 and
        ' shows "＊". Types 5 to 11 copy the energy unchanged, with no division and no
        ' fncHasuShori. Other positive types divide protein by 3; for example, 24 g gives 8 before
        ' fncHasuShori at 1 digit.
        Try

            Dim dblKoukanVal As Double
            Dim dblKeisuVal As Decimal = 3
            Dim dblRokusai As Decimal = 200

            prm_koukan_text = ""
            prm_koukan_val = 0

            If prm_hitori_g = 0 OrElse prm_jinzou_kbn < 1 Then
                '何もしない
            Else

                dblKoukanVal = 0

                Select Case prm_jinzou_kbn

                    Case 3

                        prm_koukan_text = "＊"
                        dblKoukanVal = prm_hitori_g / dblRokusai
                        prm_koukan_val = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblKoukanVal, 1)

                    Case 5 To 11

                        prm_koukan_val = prm_Energy_Kcal
                        prm_koukan_text = prm_koukan_val.ToString

                    Case Else

                        dblKoukanVal = prm_tanpaku / dblKeisuVal
                        prm_koukan_val = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblKoukanVal, 1)
                        prm_koukan_text = prm_koukan_val.ToString

                End Select

            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' BMI算出
    ''' </summary>
    ''' <param name="prm_Heights"></param>
    ''' <param name="prm_Weights"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetBMI(ByVal prm_Heights As Decimal, ByRef prm_Weights As Decimal) As Decimal
        ' Takes height in centimetres and weight in kilograms and divides weight by the square of
        ' height in metres. Adding 0.5 to ten times the value and truncating keeps one decimal.
        ' For 170 and 65: 65 / 2.89 = 22.49…, ×10 + 0.5 = 225.41…, truncated to 225, giving 22.5.
        ' Either value not positive returns 0, and prm_Weights is not changed despite ByRef.
        Dim dblBMI As Decimal = 0

        '身長、体重が入力済みならＢＭＩの計算をする
        If prm_Heights > 0 And prm_Weights > 0 Then
            dblBMI = Fix(prm_Weights / System.Math.Pow(prm_Heights / 100, 2) * 10 + 0.5) * 0.1
        End If

        Return dblBMI

    End Function

End Class
