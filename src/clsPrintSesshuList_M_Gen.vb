' Builds a nutrient-intake list for draft menus, either per menu number for a facility category or
' per day of the month for one school. subSetCondition must be called first, because it stores the
' output mode and conversion rate that every override reads. The base class then drives the
' overrides: fncOvrInitBefore resolves the facility category and stores the rate,
' fncOvrGetShnKsiInfo sets the base individual-portion number, and fncOvrGetDataTable fetches
' rows. subOvrDataSet groups those rows by menu number into columns, and subOvrPageFormat and
' subOvrSetListHeader lay out the header to match the mode.
Imports AdvanceSoftware.VBReport7
Imports ComCalLib.clsShard

Public Class clsPrintSesshuList_M_Gen
    Inherits clsPrintSesshuList_M
    Public Enum c_output_type
        no = 1
        day = 2
    End Enum
    ''' <summary>
    ''' Print conditions kept by this class beyond what the base stores: the mode, the facility
    ''' category and its name (only used in no mode), and the rate applied to gram amounts.
    ''' </summary>
    Private Structure srtCdtn
        Dim intOutputType As clsPrintSesshuList_M_Gen.c_output_type
        Dim intSisetuKbn As clsEnum.e_sisetu_kbn
        Dim strSisetuKbnNm As String
        Dim dblKanzan As Double
    End Structure

    Private Const pri_conKonKind As String = "原案献立"

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        MyBase.pro_blnKanzanNinSum = False

    End Sub


    ''' <summary>
    ''' Facility category used for the rate and ingredient lookups, resolved by subSetSisetuKbn from
    ''' either the school or the stored condition.
    ''' </summary>
    Private pri_intSisetuKbn As Integer
    ''' <summary>
    ''' Individual-portion number that rows flagged as individual portions must match to be counted
    ''' in subOvrDataSet.
    ''' </summary>
    Private pri_intBaseKozukeNo As Integer
    Private pri_srtCdtn As srtCdtn

    Public Overloads Sub subSetCondition(ByVal prm_intOutputType As c_output_type, ByVal prm_intSchoolNo As Integer, _
                               ByVal prm_strSchoolNm As String, ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String, ByVal prm_intSisetuKbn As Integer, _
                               ByVal prm_strSisetuKbnNm As String, ByVal prm_dblKanzan As Double, _
                               ByVal prm_intShnKsiCdS As Integer, ByVal prm_intShnKsiCdE As Integer, _
                               Optional ByVal prm_intShnKsiGrpCd As Integer = 0 _
                               )
        Dim intSchoolNo As Integer
        Dim strSchoolNm As String
        ' In day mode the report is for one school; in no mode the school number is 0 and the
        ' facility category name takes the school name's place in the base conditions.
        If prm_intOutputType = c_output_type.day Then
            intSchoolNo = prm_intSchoolNo
            strSchoolNm = prm_strSchoolNm
        Else
            intSchoolNo = 0
            strSchoolNm = prm_strSisetuKbnNm
        End If

        ' The menu kind is always the draft kind and leftover data is always excluded, whatever
        ' the caller passes.
        Me.subSetCondition(intSchoolNo, strSchoolNm, prm_intEdaNo, prm_strEdaNm, _
                           prm_strDate, clsEnum.e_kon_kind.genan, pri_conKonKind, _
                           clsEnum.e_zanshoku.no, prm_intShnKsiCdS, prm_intShnKsiCdE, prm_intShnKsiGrpCd)
        pri_srtCdtn.intOutputType = prm_intOutputType
        pri_srtCdtn.dblKanzan = prm_dblKanzan
        ' Day mode leaves the category at 0 here, because subSetSisetuKbn later looks it up from
        ' the school instead.
        If pri_srtCdtn.intOutputType = c_output_type.day Then
            pri_srtCdtn.intSisetuKbn = CType(0, clsEnum.e_sisetu_kbn)
            pri_srtCdtn.strSisetuKbnNm = ""
        Else
            pri_srtCdtn.intSisetuKbn = CType(prm_intSisetuKbn, clsEnum.e_sisetu_kbn)
            pri_srtCdtn.strSisetuKbnNm = prm_strSisetuKbnNm
        End If

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' The category must be resolved before the rate is stored, since the rate is saved per
            ' category.
            Call Me.subSetSisetuKbn()
            Call Me.pro_clsPrintFunc.fncUpdGmnData_Kanzan(Me.pri_intSisetuKbn, pri_srtCdtn.dblKanzan)

            '基底メソッド呼び出し
            Return MyBase.fncOvrInitBefore()

        Catch ex As ThrowException
            ' Every method here adds its class and name to the route of an incoming ThrowException
            ' and rethrows it; any other exception is wrapped in a new ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    Private Sub subSetSisetuKbn()
        Try
            ' In day mode the category comes from the school stored by subSetCondition; otherwise
            ' it is the value the caller passed in no mode.
            If (pri_srtCdtn.intOutputType = c_output_type.day) Then
                Me.pri_intSisetuKbn = pro_clsCom.fncGetSstKbn(Me.fncGetCdtnSchool.intNo, "")
            Else
                Me.pri_intSisetuKbn = CType(pri_srtCdtn.intSisetuKbn, Integer)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    Protected Overrides Function fncOvrGetKonCnt() As Integer
        Try
            Return MyBase.pro_clsPrintFunc.fncGetGenKonCnt(Me.fncGetCdtnSchool.intNo, _
                                                           Me.fncGetCdtnDate, _
                                                           Me.fncGetCdtnEda.intNo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    '施設区分、食材群コード対応
    Protected Overrides Function fncOvrGetShnKsiInfo() As Integer
        Dim intRet As Integer
        Try
            ' Receives pri_intBaseKozukeNo as it stands before this call; the day-mode assignment
            ' below comes afterwards.
            intRet = MyBase.pro_clsPrintFunc.fncGetShnKsiInfoFromKbn(MyBase.fncGetCdtnShnKsiGrpCd, _
                                                                  pri_intSisetuKbn, _
                                                                  MyBase.pro_ListShnKsi, _
                                                                  MyBase.pro_intShnKsiCdList, _
                                                                  pri_intBaseKozukeNo)

            ' Only day mode takes the base individual-portion number from the school here; in no
            ' mode this method does not assign it.
            If (Me.pri_srtCdtn.intOutputType = c_output_type.day) Then
                pri_intBaseKozukeNo = pro_clsCom.fncGetKijunKodukeNo(fncGetCdtnSchool.intNo)
            End If

            Return intRet

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Dim strWhere As String
        Dim strSchoolNo As String
        Try
            strWhere = pro_clsPrintFunc.fncGetGenSqlWhere(Me.fncGetCdtnDate, _
                                                          Me.fncGetCdtnEda.intNo)
            '個付番号に0が入っているレコードは取得しない
            strWhere = strWhere & "AND (T_献立基本食品.個付フラグ = 0 OR (T_献立基本食品.個付フラグ = 1 AND T_献立基本食品.個付番号 <> 0))" + _
                       System.Environment.NewLine

            ' The school number goes to the data layer with a leading tab character, as the last
            ' argument.
            strSchoolNo = vbTab + CStr(Me.fncGetCdtnSchool.intNo)
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_gen, "", strWhere, "", strSchoolNo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    Protected Overrides Sub subOvrPageFormat()
        Dim intCol As Integer
        Dim intRow As Integer
        Dim intIdx As Integer
        Try
            '訂正回数をセル結合
            If Me.pri_srtCdtn.intOutputType = c_output_type.no Then
                intCol = pro_intCol_day_start
                intRow = pro_intRowStartHeaderM
                For intIdx = 0 To pro_intDayMax - 1
                    Call Me.subMergeCells(intCol, intRow, intCol, intRow + 1)
                    intCol = intCol + 1
                Next
            End If

            MyBase.subOvrPageFormat()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim intIdx As Integer
        Dim intKonNoPre As Integer
        Dim strKonDayPre As String
        Dim drData As DataRow
        Dim intKonNo As Integer
        Dim strKonDay As String
        Dim strShnKey As clsBasePrint.srtShnKey
        Dim decSryForKsn As Decimal
        Dim intKosei As Integer
        Dim decModeSr As Decimal
        Dim intFukuhin As Integer
        Try
            ' -1 marks that no menu group has started yet, so the first row does not save an empty
            ' group.
            intKonNoPre = -1
            strKonDayPre = ""

            ' Rows are expected to arrive with equal menu numbers next to each other; a number
            ' that came back later would be saved as a separate group.
            For intIdx = 0 To prm_dt.Rows.Count - 1
                drData = prm_dt.Rows(intIdx)
                intKonNo = Integer.Parse(CStr(drData.Item("献立番号")))
                strKonDay = drData.Item("献立日").ToString

                '献立番号が変わった時(献立日が変わった時)
                If intKonNo <> intKonNoPre Then
                    ' A new menu number closes the previous group: its totals are saved under the
                    ' old number and date, and the accumulators are cleared for the new one.
                    If intKonNoPre <> -1 Then
                        Call Me.subSaveSesshuData(intKonNoPre, strKonDayPre)
                    End If

                    Call Me.pro_clsPrintFunc.subClearShnKsiValue(Me.pro_ListShnKsi)
                    strKonDayPre = strKonDay
                    intKonNoPre = intKonNo
                End If

                '基準献立と個付が一致している時のみ集計
                If drData.Item("個付フラグ") = False Or (drData.Item("個付フラグ") = True And Integer.Parse(CStr(drData.Item("個付番号"))) = pri_intBaseKozukeNo) Then
                    strShnKey = Me.fncCreateShnKey(drData)
                    decModeSr = Decimal.Parse(CStr(drData.Item("一人分量g")))
                    ' Only a unit code of 0 is scaled by the rate and rounded half up to 2
                    ' decimals, e.g. 12.345 × 1.2 = 14.814 gives 14.81. Other units are used as
                    ' read.
                    If Integer.Parse(CStr(drData.Item("一人分量単位"))) = 0 Then
                        decModeSr = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Convert.ToDouble(decModeSr) * pri_srtCdtn.dblKanzan, 2)
                    End If
                    intKosei = Integer.Parse(CStr(drData.Item("食品構成コード")))
                    decSryForKsn = Decimal.Parse(CStr(drData.Item("戻し率")))
                    intFukuhin = Integer.Parse(CStr(drData.Item("複合食品存在フラグ")))
                    Call Me.pro_clsPrintFunc.subCalcSesshuRyou(Me.pro_ListShnKsi, strShnKey, decModeSr, intKosei, decSryForKsn, intFukuhin)
                End If
                ' When the progress bar reports a stop, the method returns at once, so the last
                ' group is not saved and nothing is output.
                If Not (Me.fncPrgrsBarCountUp) Then                 '処理状況バーを更新する
                    Exit Sub
                End If
            Next

            '帳票出力用ArrayListに追加（２回目以降の出力はここで出る）
            If intKonNoPre <> -1 Then
                Call Me.subSaveSesshuData(intKonNoPre, strKonDayPre)
            End If

            '帳票出力
            Call Me.subOutputData()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Maps a menu group to its column key and hands it to the base overload that takes only that
    ''' key.
    ''' </summary>
    Protected Overloads Sub subSaveSesshuData(ByVal prm_intKonNo As Integer, ByVal prm_strKonDay As String)
        Try
            Dim i As Integer
            '日数
            If Me.pri_srtCdtn.intOutputType = c_output_type.day Then
                ' Day mode keys by day of month, taken from characters 7–8 of the menu date, e.g.
                ' a date ending in "15" gives 15; no mode keys by the menu number itself.
                i = Integer.Parse(prm_strKonDay.Substring(6, 2))
            Else
                i = prm_intKonNo
            End If
            Call subSaveSesshuData(i)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    Protected Overrides Sub subOvrSetListHeader()
        Dim arl As ArrayList
        Dim intIdx As Integer
        Dim col As Integer
        Dim row As Integer
        Dim datYMDString As String
        Dim datYMDHiduke As DateTime
        Dim strYoubi As String
        Try
            '献立一覧をセット
            arl = Me.fncGetListKonDate()
            col = Me.pro_intCol_day_start

            For Each intIdx In arl
                '日数
                If pri_srtCdtn.intOutputType = c_output_type.day Then
                    row = Me.pro_intRowStartHeaderM
                    Call Me.subDataItemSet(col, row, intIdx, xlColor.clrBkGray00)
                    row = Me.pro_intRowStartHeaderM + 1
                    ' The condition date is a year and month; adding the two-digit day gives a
                    ' yyyyMMdd string, e.g. day 5 adds "05", which is parsed to get the weekday
                    ' name.
                    datYMDString = Me.fncGetCdtnDate & intIdx.ToString("00")
                    datYMDHiduke = DateTime.ParseExact(datYMDString, "yyyyMMdd", Nothing)
                    strYoubi = "(" + Me.pro_clsDate.fncGetYoubiName(datYMDHiduke, clsEnum.e_week_fmt.str1) + ")"
                    Call Me.subDataItemSet(col, row, strYoubi, False, xlColor.clrBkGray00, xlColor.clrBkGray00)
                Else
                    ' No mode writes only the top row, which subOvrPageFormat has already merged
                    ' with the row below.
                    row = Me.pro_intRowStartHeaderM
                    Call Me.subDataItemSet(col, row, intIdx, xlColor.clrBkGray00)
                End If
                col = col + 1
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try


    End Sub

#Region "public関数"
    ''' <summary>
    ''' 換算率の取得
    ''' </summary>
    ''' <returns>換算率</returns>
    Public Function fncGetKanzan() As Double

        Try
            ' Resolves the category first, so this can be called before printing starts and still
            ' reads the rate stored for the right category.
            Call Me.subSetSisetuKbn()

            Return Me.pro_clsPrintFunc.fncGetGmnData_Kanzan(Me.pri_intSisetuKbn)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function
#End Region

End Class
