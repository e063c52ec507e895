''' <summary>
''' Builds a monthly list of planned menus for one school and branch, specialising the generic menu
''' list print class. subSetCondition stores the school, branch and target month in pro_srtCdtn, and
''' fncGetSqlWhere turns those fields into a filter over T_献立予定料理 running from the first to the last
''' day of that month. fncGetOutputInfo uses the filter either to find the highest dish number or to
''' collect the distinct menu dates into pro_strKonDtAry. subSetRyoriInfo then places each dish name
''' into a grid indexed by date and dish number. The remaining overrides write the school name into
''' the header, a weekday name per date row, and the nutrient values for each date; every one of
''' them reads the condition fields, so subSetCondition has to run before them.
''' </summary>
Public Class clsPrintKonPlanList
    Inherits clsPrintKonGenList

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Assigned after the base constructor, so it replaces any data kind the base set;
        ' fncGetOutputInfo reads menu rows with this same kind when it collects dates.
        pro_data_kind = clsEnum.e_data_kind.p_Print3_yti

    End Sub

    ''' <summary>
    ''' 献立予定一覧表用条件文セット関数
    ''' </summary>
    ''' <param name="prm_intSchoolNo">学校_番号</param>
    ''' <param name="prm_strSchoolNm">学校_名</param>
    ''' <param name="prm_intEdaNo">枝番_番号</param>
    ''' <param name="prm_strEdaNm">枝番_名</param>
    ''' <param name="prm_strDate">作成対象年月</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String)

        '学校情報セット
        pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm

        '枝番情報セット
        pro_srtCdtn.srtEda.intNo = prm_intEdaNo
        pro_srtCdtn.srtEda.strNm = prm_strEdaNm

        '献立予定期間セット
        pro_srtCdtn.strDate = prm_strDate
        ' The month is expected as yyyyMM, and appending "01" gives the first day in yyyyMMdd form
        ' ("yyyyMM" becomes "yyyyMM01").
        pro_srtCdtn.srtDate.strS = prm_strDate & "01"
        ' The end date is requested in the same yyyyMMdd text format as the start, so the pair
        ' covers every day of the month.
        pro_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd")

    End Sub

    ''' <summary>
    ''' 出力データ件数取得関数(オーバーライド)
    ''' </summary>
    ''' <param name="prm_strInfo">キー情報(htItemで指定するキー"Key1"または"Key2")</param>
    ''' <returns>出力データ件数</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetOutputInfo(ByVal prm_strInfo As String) As Integer
        Try

            'データ件数
            Dim intCnt As Integer

            Dim strField As String = ""
            ' The filter is built once and shared by both query branches, so both see the same
            ' school, branch and date range.
            Dim strWhere As String = fncGetSqlWhere()
            Select Case prm_strInfo
                ' The highest dish number in the range tells how many dish slots each date needs;
                ' subSetRyoriInfo relies on this width.
                Case "最大料理番号" '出力データ件数を取得する場合

                    'フィールド項目セット
                    strField = "MAX(T_献立予定料理.料理番号) AS 取得数"

                    Using dtMax As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print8_yti, strField, strWhere, "", "", "", Nothing)
                        ' MAX over zero matching rows still returns one row, holding a null, so a
                        ' null is treated as a count of 0.
                        If IsDBNull(dtMax.Rows(0).Item("取得数")) Then
                            intCnt = 0
                        Else
                            intCnt = Integer.Parse(dtMax.Rows(0).Item("取得数"))
                        End If
                    End Using

                ' Counts distinct menu dates and records them in order in pro_strKonDtAry, which
                ' later maps a date to its row index.
                Case "出力件数"

                    Dim strDtOld As String = ""
                    Using dtKon As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", strWhere, "", "", "", Nothing)
                        intCnt = 0
                        For i As Integer = 0 To dtKon.Rows.Count - 1
                            Dim strDt As String = dtKon.Rows(i).Item("献立日").ToString
                            ' A date counts as new only when it differs from the row just before
                            ' it, and the query passes no sort expression here, so equal dates are
                            ' merged only when they arrive in adjacent rows.
                            If strDt <> strDtOld Then
                                ' The array grows by one slot per new date, and the slot index
                                ' equals the count before the increment; for rows with dates A, A,
                                ' B the array becomes {A, B} and intCnt becomes 2.
                                ReDim Preserve pro_strKonDtAry(intCnt)
                                pro_strKonDtAry(intCnt) = strDt
                                intCnt += 1
                                strDtOld = strDt
                            End If
                        Next
                    End Using

            End Select

            ' A key matching neither case leaves intCnt at 0, so it also shows the no-data
            ' message. The button pressed is not examined, and the count is returned either way.
            If intCnt = 0 Then

                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)

            End If

            '件数を返す
            Return intCnt

        Catch ex As clsShard.ThrowException
            ' An exception already in the shared type gets this class and method appended to its
            ' call route and is rethrown; any other exception is wrapped in that type below,
            ' keeping the original as the inner exception.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 出力用LINQ用SQL文GET関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetSqlWhere() As String
        Try

            '条件文を返す
            Return pro_clsPrintFunc.fncGetSqlWhere("T_献立予定料理", _
                                                   pro_srtCdtn.srtSchool.intNo, _
                                                   pro_srtCdtn.srtEda.intNo, _
                                                   pro_srtCdtn.srtDate.strS, _
                                                   pro_srtCdtn.srtDate.strE)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 料理名をセット(オーバーライド)
    ''' </summary>
    ''' <param name="prm_dt">料理情報を格納したデータテーブル</param>
    ''' <param name="prm_intKonCnt">献立数</param>
    ''' <param name="prm_strKonDtAry">献立日付格納配列</param>
    ''' <param name="prm_strKonRyouriAry">献立料理格納配列</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetRyoriInfo(ByVal prm_dt As DataTable, _
                                            ByVal prm_intKonCnt As Integer, _
                                            ByRef prm_strKonDtAry() As String, _
                                            ByRef prm_strKonRyouriAry(,) As String)
        Try

            Dim intIdx As Integer = 0

            ' Each dish row is placed by first finding which collected date it belongs to.
            For i As Integer = 0 To prm_dt.Rows.Count - 1

                For j As Integer = 0 To prm_intKonCnt - 1

                    If prm_strKonDtAry(j) = prm_dt.Rows(i).Item("献立日") Then
                        ' intIdx is not reset between rows, so a row whose date is absent from the
                        ' date array reuses the previous row's index (0 for the first row).
                        intIdx = j
                        Exit For
                    End If

                Next

                ' Dish numbers are 1-based, so 1 is subtracted for the column; dish 3 on the
                ' second date lands in (1, 2). The second dimension must therefore be at least the
                ' highest dish number.
                prm_strKonRyouriAry(intIdx, Integer.Parse(prm_dt.Rows(i).Item("料理番号")) - 1) = prm_dt.Rows(i).Item("料理名")

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' キー情報を切り出した値を返す関数(オーバーライド)
    ''' </summary>
    ''' <param name="prm_strKon">献立日付(キーにセットする日付)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetKeyData(ByVal prm_strKon As String) As Integer
        Try

            ' Characters 6 and 7 of a yyyyMMdd string are the day, so a date ending in "07" gives
            ' 7; a string shorter than eight characters throws and is wrapped below.
            Return Integer.Parse(prm_strKon.ToString.Substring(6, 2))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目セット関数(オーバーライド)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try

            ' The base header is written first, so the school name is added on top of the common
            ' header items.
            MyBase.subOvrHeadItemSet()

            Dim intRow As Integer = 3

            ' The school name is written at column 44 of header row 3, with False passed as the
            ' last argument.
            subHeadItemSetItem(44, intRow, pro_srtCdtn.srtSchool.strNm, False)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 献立日項目セット関数
    ''' </summary>
    ''' <param name="prm_strKon">献立日付(キーにセットする日付)</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subDateItemSet_Key2(ByVal prm_strKon As String)
        Try

            'パラメータの値をDateTimeに変換
            Dim dtKonDate As DateTime = Date.ParseExact(prm_strKon, "yyyyMMdd", Nothing)

            Dim intCol As Integer = 2
            ' The weekday name for the menu date goes into column 2 of the current output row
            ' pro_intRowCnt; the same colour value is passed for both colour arguments.
            Dim strVal As String = pro_clsDate.fncGetYoubiName(dtKonDate, clsEnum.e_week_fmt.str1)

            '献立日データセット
            subDataItemSet(intCol, pro_intRowCnt, strVal, False, _
                           CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), _
                           CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))



        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 栄養価を取得する関数(オーバーライド)
    ''' </summary>
    ''' <param name="prm_strKon">献立日付を取得する年月(YYYYMM)</param>
    ''' <returns>栄養価情報を格納した配列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetEiyoData(ByVal prm_strKon As String) As Double()

        Dim strKonDt As String

        Try

            strKonDt = prm_strKon.ToString

            '出力対象学校の献立予定の栄養価を返す
            '食事区分別の栄養価を取得する
            Return pro_clsCom.fncGetKonEiyoka(pro_srtEiyoInfo, _
                                              pro_srtCdtn.srtSchool.intNo, _
                                              pro_timeKbn, _
                                              pro_shokushuKbn, _
                                              pro_srtCdtn.srtEda.intNo, _
                                              strKonDt, -1, pro_sys_inf.netu, _
                                              0, clsEnum.e_kon_kind.yotei, _
                                              clsEnum.e_zanshoku.no, "")


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

End Class
