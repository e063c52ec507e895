' Fills a month-at-a-glance menu sheet laid out as a calendar: each day gets a block with its
' dishes and a small grid of nutrient values. subSetCondition must be called first, because it
' stores the school, branch, month and weekend flag that every overridden step reads.
' fncOvrInitBefore picks the sheet with or without Saturday and Sunday columns, and
' fncOvrGetDataTable builds the filter for the month's rows. subOvrHeadItemSet writes the header,
' and subOvrDataSet places each row. A day's position comes from fncGetColPos, which combines
' fncgetWeekday for the column with fncgetWeekLine for the week band. Subclasses reuse all this
' through the protected condition accessors and the overridable fncGetEiyo.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 印刷基本個別クラスー当月献立
''' </summary>
''' <remarks></remarks>
Public Class clsPrintGekkanKon
    Inherits clsBasePrint

    ''' <summary>
    ''' Sheet names in the print template. The weekend flag selects which one is filled, and each
    ''' sheet has its own column layout: c_list1_col for the sheet with weekends, c_list2_col for
    ''' the one without.
    ''' </summary>
    Private Const pri_conSheet1 As String = "土日あり"
    Private Const pri_conSheet2 As String = "土日なし"
    ''' <summary>
    ''' Default kind label for the header. A subclass replaces it by overwriting pro_strKonKindNm
    ''' after MyBase.New.
    ''' </summary>
    Private Const pri_conKonKind As String = "予定献立"

    ''' <summary>
    ''' Print conditions captured by subSetCondition. srtDate spans the first to the last day of the
    ''' month as yyyyMMdd text, while strDate keeps the month exactly as it was passed in.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim strDate As String
        Dim srtDate As CdtnSub_RangeDt
        Dim blnPrintDonichi As Boolean
    End Structure

    ''' <summary>
    ''' 項目名開始行番号
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list
        ''' <summary>
        ''' Row geometry of the calendar. A day block starts at the start row plus week × row_span
        ''' and holds row_max dish rows, then two nutrient rows, with the day label in the row
        ''' above. Example with a start row of 7: week 2 starts at 7 + 2 × 9 = 25, its label is on
        ''' row 24, dishes are on rows 25 to 30 and nutrients on rows 31 and 32.
        ''' </summary>
        row_start_header = 1
        row_start_item = 7
        row_max = 6
        row_span = 9
    End Enum

    ''' <summary>
    ''' 当月献立のカラム定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list1_col
        ''' <summary>
        ''' Header columns and day spacing for the sheet with weekends. Day index × col_span + 1
        ''' gives a day's first column, so Sunday (index 0) lands on column 1 and Saturday (index 6)
        ''' on column 37. Nutrient pairs sit eiyo_span columns apart.
        ''' </summary>
        title = 13
        konYM = 1
        eda = 5
        kon_kind = 10
        school = 37
        printymd = 42
        ouin = 32
        konday = 1
        col_span = 6
        eiyo_span = 3
    End Enum

    ''' <summary>
    ''' Header columns for the weekday-only sheet. The Monday-first index runs 0 to 4 here, which
    ''' places Monday on column 1 and Friday on column 25.
    ''' </summary>
    Private Enum c_list2_col
        title = 8
        konYM = 1
        eda = 4
        kon_kind = 8
        school = 27
        printymd = 30
        ouin = 23
        konday = 1
        col_span = 6
        eiyo_span = 3
    End Enum

    ''' <summary>
    ''' Only subSetCondition and subSetCdtnPrintDonichi write this. Because it is private,
    ''' subclasses read it through the fncGetCdtn functions.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' pro_strKonKindNm is the header label for the menu kind. pro_strEiyoKey names the column
    ''' whose value is passed to fncGetEiyo for each day.
    ''' </summary>
    Protected pro_strKonKindNm As String = ""
    Protected pro_strEiyoKey As String = ""

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_strKonKindNm = pri_conKonKind
        ' Nutrients are looked up per menu date here, so the date column itself serves as the key.
        pro_strEiyoKey = "献立日"
    End Sub

    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String, _
                               ByVal prm_blnDonichi As Boolean)
        ' Must be called before printing. prm_strDate is a year-month such as 202403, which gives
        ' the range 20240301 to the month end from fncGetMonthLastDay; that range bounds the query
        ' in fncOvrGetDataTable.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDate & "01" '開始日は月初
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd") '終了日は月末
        pri_srtCdtn.strDate = prm_strDate
        pri_srtCdtn.blnPrintDonichi = prm_blnDonichi
    End Sub

    ''' <summary>
    ''' [オーバーライド関数]初期処理 sheet1の指定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' The function returns True unless an exception escapes, and any failure reaches the
        ' caller as a rethrown ThrowException.
        fncOvrInitBefore = True
        Try

            'Sheet選択 日曜日
            Select Case pri_srtCdtn.blnPrintDonichi
                ' When weekends are excluded, the weekday-only sheet is used. The query and the
                ' column layout read the same flag, so they match the chosen sheet.
                Case False
                    pro_strSheetNm = pri_conSheet2
                Case True
                    pro_strSheetNm = pri_conSheet1
            End Select

            '開始行番号指定
            subSetRowStart(c_list.row_start_item)

        Catch ex As ThrowException
            ' A known error gets this method added to its call route and is rethrown. Any other
            ' exception is wrapped, so callers always see a ThrowException; every method below
            ' follows the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' [オーバーライド関数]データテーブルの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim strSQL As String

        Try

            strSQL = ""
            ' Builds only a WHERE fragment, and fncGetTblData supplies the rest of the query.
            ' Numbers are inserted bare while the yyyyMMdd dates are quoted, so BETWEEN includes
            ' both the first and the last day of the month.
            strSQL = "T_献立予定料理.施設番号 = {0} " & System.Environment.NewLine
            strSQL &= "AND T_献立予定料理.時間区分 = {1} " & System.Environment.NewLine
            strSQL &= "AND T_献立予定料理.食種区分 = {2} " & System.Environment.NewLine
            strSQL &= "AND T_献立予定料理.献立枝番 = {3} " & System.Environment.NewLine
            strSQL &= "AND T_献立予定料理.献立日 BETWEEN '{4}' AND '{5}' " & System.Environment.NewLine

            strSQL = String.Format(strSQL, _
                                         pri_srtCdtn.srtSchool.intNo, _
                                         pro_timeKbn, _
                                         pro_shokushuKbn, _
                                         pri_srtCdtn.srtEda.intNo, _
                                         pri_srtCdtn.srtDate.strS, _
                                         pri_srtCdtn.srtDate.strE)

            'Sheet1と2の振り分け
            If pri_srtCdtn.blnPrintDonichi = False Then
                ' Under SQL Server's default DATEFIRST of 7, DATEPART(weekday) is 1 for Sunday and
                ' 7 for Saturday. These two lines therefore keep Monday to Friday only, matching
                ' the weekday-only sheet.
                strSQL &= "AND DATEPART(weekday, T_献立予定料理.献立日) > " & 1 & System.Environment.NewLine
                strSQL &= "AND DATEPART(weekday, T_献立予定料理.献立日) < " & 7 & System.Environment.NewLine
            End If

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, , strSQL)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' [オーバーライド関数]印刷情報設定 ヘッダー項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Dim iRow As Integer
        Dim iCol_eda As Integer
        Dim iCol_Kon_kind As Integer
        Dim iCol_konYM As Integer
        Dim iCol_sch As Integer
        Dim iCol_printYM As Integer
        Dim iCol_ouin As Integer
        Dim iCol_title As Integer

        Try

            ' Each header column comes from the layout that matches the sheet chosen in
            ' fncOvrInitBefore.
            iCol_title = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.title, c_list2_col.title)
            iCol_ouin = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.ouin, c_list2_col.ouin)
            iCol_printYM = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.printymd, c_list2_col.printymd)
            iCol_konYM = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.konYM, c_list2_col.konYM)
            iCol_eda = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.eda, c_list2_col.eda)
            iCol_Kon_kind = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.kon_kind, c_list2_col.title)
            iCol_sch = IIf(pri_srtCdtn.blnPrintDonichi, c_list1_col.school, c_list2_col.school)

            iRow = 1

            ' Row 1 holds the title and the ouin item. Row 3 holds the print date, the month in
            ' Japanese form, the branch name, the menu kind and the school name.
            subHeadItemSetTitle(iCol_title, iRow, "")
            subHeadItemSetOuin(iCol_ouin, iRow, 5, 0)

            iRow = 3
            subHeadItemSetPrintDate(iCol_printYM, iRow)
            subHeadItemSetItem(iCol_konYM, iRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)

            subHeadItemSetItem(iCol_eda, iRow, pri_srtCdtn.srtEda.strNm, False)

            subHeadItemSetItem(iCol_Kon_kind, iRow, pro_strKonKindNm, False)
            subHeadItemSetItem(iCol_sch, iRow, pri_srtCdtn.srtSchool.strNm, False)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' [オーバーライド関数]印刷情報設定 データ項目セット
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Dim w_row As DataRow
        Dim iRow_pos As Integer
        Dim iCol_pos As Integer
        Dim iCol_eiyo As Integer
        Dim strSaveKonHyoNo As String

        Dim strYmd As String
        Dim strSaveYmd As String
        Dim strName_Retu As String
        Dim iPos_Retu As Integer
        Dim iPos_week As Integer
        Dim intCntHyoNo As Integer '表示件数のカウント
        Dim dblEiyoka() As Double
        Dim dateHyoji As String

        Try

            strYmd = ""
            strSaveYmd = ""

            iCol_pos = 0

            strName_Retu = ""

            ' Rows must arrive grouped by 献立日 as 8-digit yyyyMMdd text, in dish order within each
            ' day. A new day is detected only by a change from the previous row, so a date that
            ' reappears later restarts its block at the top dish row.
            For iRow As Integer = 0 To prm_dt.Rows.Count - 1

                w_row = prm_dt.Rows(iRow)

                strYmd = w_row("献立日").ToString
                ' Value of the key column: 献立日 here, 献立番号 in the draft subclass. It is used only
                ' on the row that starts a new day.
                strSaveKonHyoNo = w_row(pro_strEiyoKey).ToString

                '前の行と式年月日が違う場合
                If strYmd <> strSaveYmd Then

                    intCntHyoNo = 0 '毎回件数を0にする

                    strName_Retu = ""

                    ' Column is day index × 6 + 1; row is the start row + week × 9. Example on the
                    ' weekend sheet: a Tuesday in the second week has index 2 and week 1, giving
                    ' column 13 and, with a start row of 7, row 16.
                    iCol_pos = fncGetColPos(strYmd, iPos_week, pri_srtCdtn.blnPrintDonichi) * c_list1_col.col_span + 1

                    pro_intRowCnt = fncGetRowStart() + (iPos_week * c_list.row_span)

                    ' Integer.Parse drops the leading zero, so 20240305 is shown as 5日. The label
                    ' goes one row above the first dish row.
                    dateHyoji = Integer.Parse(strYmd.Substring(6, 2)) & "日"

                    subDataItemSet(iCol_pos, pro_intRowCnt - 1, dateHyoji)

                    '栄養素の表示
                    dblEiyoka = fncGetEiyo(pro_srtEiyoInfo, strSaveKonHyoNo)
                    For i1 As Integer = 0 To pro_intEiyoMax - 1

                        iCol_eiyo = iCol_pos
                        iRow_pos = pro_intRowCnt + 6
                        Select Case i1

                            Case 0

                            Case 1
                                iCol_eiyo += c_list1_col.eiyo_span
                            Case 2
                                iRow_pos += 1
                            Case 3
                                iCol_eiyo += c_list1_col.eiyo_span
                                iRow_pos += 1
                        End Select

                        subDataItemSet(iCol_eiyo, iRow_pos, pro_srtEiyoInfo(i1).name)
                        subCellFormat(iCol_eiyo + 1, iRow_pos, iCol_eiyo + 2, iRow_pos, pro_srtEiyoInfo(i1).deci_keta)
                        subDataItemSet(iCol_eiyo + 1, iRow_pos, dblEiyoka(i1))
                        subDataItemSet(iCol_eiyo + 2, iRow_pos, pro_srtEiyoInfo(i1).tani)

                    Next

                End If

                ' Counts this day's dishes, including the current row.
                intCntHyoNo += 1

                '当該料理数が最大表示数を超えている場合の対応（料理名をカンマ区切で表示）
                If intCntHyoNo >= c_list.row_max And w_row("料理数") > c_list.row_max Then
                    strName_Retu += IIf(strName_Retu = "", w_row("料理名").ToString, "," & w_row("料理名").ToString)

                    '当該料理数にきたら出力
                    If intCntHyoNo = w_row("料理数") Then
                        subDataItemSet(iCol_pos, pro_intRowCnt, strName_Retu)
                    End If


                Else
                    subDataItemSet(iCol_pos, pro_intRowCnt, w_row("料理名").ToString)
                End If

                '行の表示数が規定数であれば、行上げる
                If intCntHyoNo < c_list.row_max Then pro_intRowCnt += 1

                strSaveYmd = strYmd

                ' Filling stops early when fncPrgrsBarCountUp returns False, and the cells already
                ' written stay as they are.
                If fncPrgrsBarCountUp() = False Then Return

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' [共通関数]日付のＸ位置を取得する
    ''' </summary>
    ''' <param name="prm_YMD">チェック年月日　yyyyMMdd</param>
    ''' <param name="prm_Week">戻り値１ 行位置</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetColPos(ByVal prm_YMD As String, ByRef prm_Week As Integer, Optional ByVal prm_blnSunday As Boolean = True) As Integer

        Try

            ' prm_YMD must be 8-digit yyyyMMdd: it is read as an integer and formatted as
            ' 0000/00/00, e.g. 20240305 becomes 2024/03/05, before Date.Parse. The week band is
            ' returned through prm_Week and the weekday index as the result.
            prm_Week = fncgetWeekLine(Date.Parse(Format(Integer.Parse(prm_YMD), "0000/00/00")), prm_blnSunday)
            Return fncgetWeekday(Date.Parse(Format(Integer.Parse(prm_YMD), "0000/00/00")), prm_blnSunday)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Function

    ''' <summary>
    ''' [共通関数]日付の週を取得
    ''' </summary>
    ''' <param name="dtHiduke">日付</param>
    ''' <returns>週(0開始)</returns>
    ''' <remarks></remarks>
    Private Function fncgetWeekLine(ByVal dtHiduke As Date, ByVal prm_blnSunday As Boolean) As Integer

        ' Returns the zero-based week band of a date within its month, in the Sunday-first or the
        ' Monday-first layout.
        Dim iDate As Integer
        Dim iOffet As Integer = 0
        Dim iWeek As Integer
        Dim iSpaceYoubi As Integer
        Dim dateHiduke As Date
        Dim strHiduke As String
        Dim intMonthLast As Integer

        Try

            strHiduke = dtHiduke.ToString("yyyyMMdd")

            '月曜日始まりの場合
            If prm_blnSunday = False Then
                '当該月の末日を取得
                intMonthLast = Integer.Parse(pro_clsDate.fncGetMonthLastDay(strHiduke, clsEnum.e_date_type.text, "dd"))
                '月初から土曜日以外の最初の日を取得
                For i1 As Integer = 1 To intMonthLast
                    ' For the Monday-first layout, iOffet becomes 2 when the 1st is a Saturday and
                    ' 1 otherwise, so the month's first weekday counts as day 0. The Sunday-first
                    ' layout keeps iOffet at 0.
                    dateHiduke = CDate(Format(Integer.Parse(strHiduke.Substring(0, 6) & i1.ToString("00")), "0000/00/00"))
                    If Weekday(dateHiduke) <> FirstDayOfWeek.Saturday Then
                        iOffet = i1
                        Exit For
                    End If
                Next
            End If

            ' iWeek is the 1-based position within the week. A date falls in band iDate \ 7, plus
            ' one when its position is below iDate Mod 7, meaning the week rolled over earlier.
            ' Example, Sunday-first with the month starting on a Wednesday: Sunday the 12th has
            ' iWeek 1 and iDate 12, and 12 Mod 7 = 5 exceeds 1, so the band is 1 + 1 = 2.
            iWeek = fncgetWeekday(dtHiduke, prm_blnSunday) + 1
            iDate = DatePart(DateInterval.Day, dtHiduke) - iOffet

            ' Without this step, a Saturday on a multiple of 7 would land one band too far.
            ' Example: Saturday the 14th in a month starting on a Sunday becomes 13, and 13 Mod 7
            ' = 6 ≤ 7, giving band 1 instead of 2.
            If Weekday(dtHiduke) = FirstDayOfWeek.Saturday Then
                iDate -= 1
            End If

            If iWeek >= (iDate Mod 7) Then
                Return Integer.Parse(Int(iDate / 7))
            Else
                Return Integer.Parse(Int(iDate / 7) + 1)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' [共通関数]曜日番号を取得する 日曜日始まり 0スタート
    ''' </summary>
    ''' <param name="dtHiduke">日付</param>
    ''' <param name="blnSunday"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncgetWeekday(ByVal dtHiduke As Date, ByVal blnSunday As Boolean) As Integer

        Dim iWeekday As Integer


        Try

            ' Weekday returns 1 for Sunday through 7 for Saturday. Sunday-first yields 0 for
            ' Sunday to 6 for Saturday. Monday-first yields 0 for Monday to 5 for Saturday, and 6
            ' for Sunday.
            iWeekday = Weekday(dtHiduke)

            If blnSunday Then
                If iWeekday = FirstDayOfWeek.Sunday Then
                    fncgetWeekday = 0
                Else
                    fncgetWeekday = iWeekday - 1
                End If
            Else
                If iWeekday = FirstDayOfWeek.Sunday Then
                    fncgetWeekday = 6
                Else
                    fncgetWeekday = iWeekday - 2
                End If
            End If


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Returns the day's nutrient values in pro_srtEiyoInfo order, passed through
    ''' fncEiyoDecKetaFormat. This version looks them up by the key value together with the school,
    ''' the kbn values, the branch and netu. The draft subclass replaces it.
    ''' </summary>
    Protected Overridable Function fncGetEiyo(ByVal prm_strEiyoInfo() As srtEiyoka, ByVal prm_strEiyoKey As String) As Double()

        Try

            Dim dblEiyoka As Double() = pro_clsCom.fncGetKonEiyoka(prm_strEiyoInfo, _
                                                                       pri_srtCdtn.srtSchool.intNo, _
                                                                       pro_timeKbn, _
                                                                       pro_shokushuKbn, _
                                                                       pri_srtCdtn.srtEda.intNo, _
                                                                       prm_strEiyoKey, _
                                                                       , _
                                                                       pro_sys_inf.netu)

            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyoka, pro_srtEiyoInfo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' [関数]印刷条件の取得。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetCdtnSchool() As CdtnSub_No

        ' These accessors exist because pri_srtCdtn is private. The draft subclass declares its
        ' own pri_srtCdtn and reaches these values only through them.
        Return pri_srtCdtn.srtSchool

    End Function

    ''' <summary>
    ''' [関数]印刷条件の取得。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetCdtnEda() As CdtnSub_No

        Return pri_srtCdtn.srtEda

    End Function

    ''' <summary>
    ''' [関数]印刷条件の取得。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetCdtnDate() As String

        Return pri_srtCdtn.strDate

    End Function

    ''' <summary>
    ''' [関数]印刷条件の取得。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetCdtnPrintDonichi() As Boolean

        Return pri_srtCdtn.blnPrintDonichi

    End Function

    ''' <summary>
    ''' [関数]印刷条件の設定。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subSetCdtnPrintDonichi(ByVal prm_blnPrintDonishi As Boolean)

        ' Must be called before the sheet choice, the query and the layout code read the flag;
        ' otherwise the three may disagree.
        pri_srtCdtn.blnPrintDonichi = prm_blnPrintDonishi

    End Sub

End Class
