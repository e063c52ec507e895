' Prints a list of menu items with one mark column per allergen, as a subclass of clsBasePrint.
' subSetCondition stores the school, branch, date range, component-food flag and grade in
' pro_srtCdtn, and the query and header methods read that state. fncOvrInitBefore sets the first
' item row and loads the displayed allergen codes and names. The header writes one allergen name
' per column, and subSetMeisaiDataAlr writes each row's marks in the same code order, so the two
' stay aligned. For each row, fncCreatePrintInfo makes a record with every allergen set to none,
' and subSetAlrInfo and subSetAlrList then fill in the allergens found.
Imports ComCalLib.clsEnum

Public Class clsPrintAlrKonList
    Inherits clsBasePrint

    ''' <summary>
    ''' Highest allergen code handled. The name array and each row's kind list are sized 0 to this
    ''' value so that a code can be used directly as an index.
    ''' </summary>
    Protected Const pro_conAlrCdMax As Integer = 50
    ''' <summary>
    ''' Sheet column numbers for the header items and for the first allergen column. Nothing in this
    ''' class assigns them, so they stay 0 unless they are set before the header is written.
    ''' </summary>
    Protected pro_intCol_title As Integer
    Protected pro_intCol_date As Integer
    Protected pro_intCol_eda As Integer
    Protected pro_intCol_school As Integer
    Protected pro_intCol_print_date As Integer
    Protected pro_intCol_ouin As Integer
    Protected pro_intCol_alr_start As Integer

    ''' <summary>
    ''' Number of detail rows to output. subPageFormat and subWriteLine compare it with
    ''' pro_intRowMax, and this class never assigns either value.
    ''' </summary>
    Protected pro_intOutputCnt As Integer
    Protected pro_intRowMax As Integer
    ''' <summary>
    ''' Column range that subWriteLine draws borders across. A caller can override the start column
    ''' per call.
    ''' </summary>
    Protected pro_intColStart As Integer
    Protected pro_intColEnd As Integer

    ''' <summary>
    ''' Allergen names indexed by allergen code. Index 0 is never filled, because the load query
    ''' only reads codes 1 through pro_conAlrCdMax.
    ''' </summary>
    Private pri_strAlrNmList(pro_conAlrCdMax) As String
    ''' <summary>
    ''' Displayed allergen codes, in the order the load query returned them. This order fixes the
    ''' column order of both the header and the detail marks.
    ''' </summary>
    Private pri_intAlrCdList As New ArrayList


    ''' <summary>
    ''' Print conditions stored by subSetCondition and read by the SQL filter, the daily count and
    ''' the header.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Buffer of srtPrintInfo records, emptied by subClearBuf.
    ''' </summary>
    Protected pro_ListPrintInfo As New ArrayList

    Protected Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public blnKsiShnPrint As Boolean
        Public srtGakunen As CdtnSub_No
    End Structure

    ''' <summary>
    ''' Sheet rows: the header starts at row 1, the allergen names sit on row 5 (row_start_header_m)
    ''' and item rows start at row 7.
    ''' </summary>
    Protected Enum c_list_com As Integer
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        row_cnt_footer = 1
    End Enum

    ''' <summary>
    ''' One output line. intAlrKbnList is indexed by allergen code, and intKbn tells which data kind
    ''' the line came from.
    ''' </summary>
    Protected Structure srtPrintInfo
        Public intKbn As c_data_kbn
        Public strKonNm As String
        Public intAlrKbnList() As e_alr_kbn
        Public dblHitoriBun As Double
        Public strHitoriBunTani As String
        Public dblHitoriBunG As Double
        Public srtShnKey As srtShnKey
        Public intTimeKbn As Integer
        Public strTimeKbnNm As String
    End Structure

    Protected Enum c_data_kbn As Integer
        ryo = 1
        shn = 2
        shn_ksi = 3
    End Enum

    Protected Enum e_border_style As Integer
        thin = &H1000000    '細線
    End Enum

    ''' <summary>
    ''' Hands the calling form to the base print class.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

    End Sub


    ''' <summary>
    ''' Copies the conditions into pro_srtCdtn unchanged. Call it before printing, because
    ''' fncGetSqlWhere, fncGetRyoCnt and the header all read these values.
    ''' </summary>
    Public Overridable Sub subSetCondition(ByVal prm_intSchoolNo As Integer _
                                , ByVal prm_strSchoolNm As String _
                                , ByVal prm_intEdaNo As Integer _
                                , ByVal prm_strEdaNm As String _
                                , ByVal prm_strDateS As String _
                                , ByVal prm_strDateE As String _
                                , ByVal prm_blnKsiShnPrint As Boolean _
                                , ByVal prm_intGakunen As Integer _
                                , ByVal prm_strGakunenNm As String _
                                )

        pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pro_srtCdtn.srtEda.intNo = prm_intEdaNo
        pro_srtCdtn.srtEda.strNm = prm_strEdaNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.blnKsiShnPrint = prm_blnKsiShnPrint
        pro_srtCdtn.srtGakunen.intNo = prm_intGakunen
        pro_srtCdtn.srtGakunen.strNm = prm_strGakunenNm

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' Detail rows begin at row 7, which is below the allergen-name header row 5.
            subSetRowStart(c_list_com.row_start_item)

            Dim strWhere As String
            ' Keeps the codes within the bounds of pri_strAlrNmList, so the indexing at the next
            ' step cannot overflow.
            strWhere = "アレルギー項目コード BETWEEN 1 AND " & pro_conAlrCdMax
            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_arlkmk, "", strWhere)
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Only rows whose display flag parses as True get a column. A value that is
                    ' not "True" or "False" makes Boolean.Parse throw, and the Catch below wraps
                    ' that error.
                    If Boolean.Parse(dt.Rows(i)("表示フラグ").ToString) Then
                        Dim intCd As Integer = Integer.Parse(dt.Rows(i)("アレルギー項目コード").ToString)
                        pri_strAlrNmList(intCd) = dt.Rows(i)("アレルギー項目名").ToString
                        ' The list is appended to, not rebuilt, so each call of this method adds
                        ' the codes again.
                        pri_intAlrCdList.Add(intCd)
                    End If
                Next
            End Using

            Return True

        Catch cta As clsShard.ThrowException
            ' ThrowException from deeper calls gets this class and method added to its path and is
            ' rethrown. Any other exception is wrapped in a new ThrowException. The same pattern
            ' is used in every method below.
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    Protected Sub subPageFormat()

        Try

            ' Inserts one copied template row for each output row beyond the template's capacity.
            ' For example, with a start row of 7, pro_intRowMax 20 and pro_intOutputCnt 23, it
            ' calls subRowInsertCopied(8, 9) three times. When the count is at or below the
            ' maximum, nothing is inserted.
            If pro_intOutputCnt > pro_intRowMax Then
                For i As Integer = pro_intRowMax + 1 To pro_intOutputCnt
                    subRowInsertCopied(1 + fncGetRowStart, _
                                       2 + fncGetRowStart)
                Next
            End If

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try


    End Sub

    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            ' Filters the menu-plan food table by the stored school, branch and date range.
            Dim strWhere As String = fncGetSqlWhere("T_献立予定食品")

            Return pro_clsDb.fncGetTblData(e_data_kind.p_Print2_yti, "", strWhere)

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Builds the WHERE clause through pro_clsPrintFunc. If the optional dates are left empty, it
    ''' falls back to the stored condition range, so callers can narrow the period for a single
    ''' query.
    ''' </summary>
    Protected Overridable Function fncGetSqlWhere(ByVal prm_strTblNm As String _
                                          , Optional ByVal prm_strKonDateS As String = "" _
                                          , Optional ByVal prm_strKonDateE As String = "") As String

        Try

            Return pro_clsPrintFunc.fncGetSqlWhere(prm_strTblNm _
                                        , pro_srtCdtn.srtSchool.intNo _
                                        , pro_srtCdtn.srtEda.intNo _
                                        , IIf(prm_strKonDateS = "", pro_srtCdtn.srtDate.strS, prm_strKonDateS) _
                                        , IIf(prm_strKonDateE = "", pro_srtCdtn.srtDate.strE, prm_strKonDateE))

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Counts for one menu date, using the stored school and branch and the planned (yotei) menu
    ''' kind.
    ''' </summary>
    Protected Function fncGetRyoCnt(ByVal prm_strKonDate As String) As Integer

        Try

            Return pro_clsPrintFunc.fncGetRyoCnt(pro_srtCdtn.srtSchool.intNo _
                                               , pro_srtCdtn.srtEda.intNo _
                                               , prm_strKonDate _
                                               , e_kon_kind.yotei)

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Fills the header. Row 1 gets the title and the ouin item, and row 3 gets the branch name,
    ''' school name and print date. The allergen names on row 5 are written last.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intRow As Integer

            intRow = 1
            subHeadItemSetTitle(pro_intCol_title, intRow)
            subHeadItemSetOuin(pro_intCol_ouin, intRow, 5, 0)

            Dim strEdaNm As String = pro_srtCdtn.srtEda.strNm
            Dim strSchoolNm As String = pro_srtCdtn.srtSchool.strNm

            intRow = 3
            subHeadItemSetItem(pro_intCol_eda, intRow, strEdaNm)
            subHeadItemSetItem(pro_intCol_school, intRow, strSchoolNm)
            subHeadItemSetPrintDate(pro_intCol_print_date, intRow)

            subSetHeadItemSetAlr()
        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Sub subSetHeadItemSetAlr()

        Try

            Dim intCol As Integer
            Dim intRow As Integer
            Dim intAlrCd As Integer

            intRow = 5
            intCol = pro_intCol_alr_start

            ' Writes one allergen name per column, starting at pro_intCol_alr_start. For example,
            ' with codes [1, 3, 7] and a start column of 10, columns 10, 11 and 12 get the names
            ' for codes 1, 3 and 7.
            For i As Integer = 1 To pri_intAlrCdList.Count
                intAlrCd = Integer.Parse(pri_intAlrCdList.Item(i - 1))
                subHeadItemSetItem(intCol, intRow, pri_strAlrNmList(intAlrCd))
                intCol += 1
            Next

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Sub subClearBuf()

        Try

            ' Empties the record buffer. It does not touch the allergen code list, which stays
            ' loaded.
            Me.pro_ListPrintInfo.Clear()

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Empty per-day hook that a derived class can override.
    ''' </summary>
    Protected Overridable Sub subClearBufDay()

    End Sub

    Protected Function fncCreatePrintInfo(ByVal prm_strKonNm As String _
                                        , ByVal prm_intKbn As c_data_kbn) As srtPrintInfo


        Try

            Dim recNew As New srtPrintInfo
            ' ReDim with pro_conAlrCdMax gives indexes 0 through 50, so every loadable code has a
            ' slot. The loop below starts each slot as none, so a slot only shows a mark once
            ' subSetAlrList sets it.
            ReDim recNew.intAlrKbnList(pro_conAlrCdMax)
            recNew.intKbn = prm_intKbn
            recNew.strKonNm = prm_strKonNm

            For i As Integer = 0 To UBound(recNew.intAlrKbnList)

                recNew.intAlrKbnList(i) = e_alr_kbn.none

            Next

            Return recNew

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    Protected Sub subSetAlrInfo(ByVal prm_intAlrFlg As Integer _
                              , ByVal prm_intFsAlrFlg As Integer _
                              , ByVal prm_intShnGun As Integer _
                              , ByVal prm_intShnCode As Integer _
                              , ByVal prm_strShnEdaNo As String _
                              , ByRef prm_intAlrKbnList() As e_alr_kbn _
                              , ByVal prm_srtShnKey As srtShnKey)

        Try

            Dim strWhere As String
            ' When both flags are 0, the item has no allergy to record and the list is left
            ' exactly as passed in.
            If (prm_intAlrFlg = 0 And prm_intFsAlrFlg = 0) Then Exit Sub
            ' Merges the item's own allergens into the list first.
            subSetAlrList(prm_intShnGun, prm_intShnCode, prm_strShnEdaNo, prm_intAlrKbnList)

            ' When component foods are not printed as separate lines and the food-side flag is 1,
            ' the allergens of every component food are also merged into this line. The component
            ' lookup is keyed by prm_srtShnKey, not by the group and code parameters.
            If (pro_srtCdtn.blnKsiShnPrint = False And prm_intFsAlrFlg = 1) Then

                strWhere = ""
                ' The group and code values are inserted as numbers, while the branch string goes
                ' through fncStzSql inside quotes.
                strWhere = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}' "
                strWhere = String.Format(strWhere, prm_srtShnKey.intGun _
                , prm_srtShnKey.intCode _
                , pro_clsDb.fncStzSql(prm_srtShnKey.strEda))

                Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.p_Print11, "", strWhere)

                    For i As Integer = 0 To dt.Rows.Count - 1

                        Dim row As DataRow = dt.Rows(i)
                        Dim intShnGun As Integer = Integer.Parse(row("構成食品群").ToString)
                        Dim intShnCode As Integer = Integer.Parse(row("構成食品コード").ToString)
                        Dim strShnEda As String = row("構成食品枝番").ToString

                        ' Each component merges into the same array, so marks accumulate across
                        ' all components.
                        subSetAlrList(intShnGun, intShnCode, strShnEda, prm_intAlrKbnList)

                    Next
                End Using
            End If

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Sub subSetAlrList(ByVal prm_intShnGun As Integer _
                              , ByVal prm_intShnCode As Integer _
                              , ByVal prm_strShnEdaNo As String _
                              , ByRef prm_intAlrKbnList() As e_alr_kbn)

        Try

            Dim strWhere As String
            strWhere = ""
            ' Selects the allergen rows of one food in M_食品 by its group, code and branch number.
            strWhere = "M_食品.食品群 = {0} " & Environment.NewLine
            strWhere = strWhere & "AND M_食品.食品コード = {1} " & Environment.NewLine
            strWhere = strWhere & "AND M_食品.食品枝番 = '{2}' " & Environment.NewLine

            strWhere = String.Format(strWhere, prm_intShnGun _
                                              , prm_intShnCode _
                                              , pro_clsDb.fncStzSql(prm_strShnEdaNo))

            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_shnMst6, "", strWhere)
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Rows without an allergen code carry nothing to mark and are skipped.
                    If IsDBNull(dt.Rows(i)("アレルギー項目コード")) Then Continue For
                    Dim intAlrCd As Integer = Integer.Parse(dt.Rows(i)("アレルギー項目コード").ToString)
                    Dim intAlrKbn As Integer = Integer.Parse(dt.Rows(i)("アレルギー区分").ToString)
                    ' A repA value never overrides an alr value already in the slot. For example,
                    ' alr followed by repA stays alr, while repA followed by alr becomes alr.
                    If intAlrKbn = e_alr_kbn.repA Then
                        If prm_intAlrKbnList(intAlrCd) = e_alr_kbn.alr Then intAlrKbn = e_alr_kbn.none
                    End If
                    ' A value of none never clears an existing mark. A code outside 0 to 50 would
                    ' raise an index error here, and the Catch wraps it.
                    If intAlrKbn <> e_alr_kbn.none Then
                        prm_intAlrKbnList(intAlrCd) = CType(intAlrKbn, e_alr_kbn)
                    End If
                Next
            End Using

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes ○ for alr, △ for repA and an empty string for anything else, into the detail row. It
    ''' walks pri_intAlrCdList from pro_intCol_alr_start, so each mark lands under the header name
    ''' for the same code.
    ''' </summary>
    Protected Sub subSetMeisaiDataAlr(ByVal prm_intRow As Integer, ByVal prm_intAlrKbnList() As e_alr_kbn)

        Try

            Dim intCol As Integer
            Dim strMsg As String
            Dim intAlrCd As Integer
            Dim intAlrKbn As e_alr_kbn

            intCol = pro_intCol_alr_start

            For i As Integer = 1 To pri_intAlrCdList.Count
                intAlrCd = Integer.Parse(pri_intAlrCdList.Item(i - 1))
                intAlrKbn = prm_intAlrKbnList(intAlrCd)
                strMsg = ""

                Select Case intAlrKbn
                    Case e_alr_kbn.alr
                        strMsg = "○"
                    Case e_alr_kbn.repA
                        strMsg = "△"
                End Select

                subDataItemSet(intCol, prm_intRow, strMsg)
                intCol += 1
            Next

        Catch cta As clsShard.ThrowException
            cta.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the thin black borders between row groups. The start column defaults to
    ''' pro_intColStart when prm_intColS is -1.
    ''' </summary>
    Protected Sub subWriteLine(ByVal prm_intRowS As Integer _
                             , ByVal prm_intRowE As Integer _
                                 , ByVal prm_intRowMax As Integer _
                             , Optional ByVal prm_intColS As Integer = -1)

        Dim intColS As Integer
        Dim intRowE As Integer


        intColS = pro_intColStart
        If prm_intColS <> -1 Then
            intColS = prm_intColS
        End If

        ' No top border is drawn on the first item row.
        If prm_intRowS <> fncGetRowStart() Then
            subSetLineTop(intColS, pro_intColEnd, prm_intRowS, e_border_style.thin, e_color.black, False)
        End If

        ' The last used row is the larger of the template capacity and the output count, shifted
        ' onto the sheet. For example, with a start row of 7, a maximum of 20 and 15 rows output,
        ' it is 20 + 7 - 1 = 26.
        intRowE = IIf(prm_intRowMax > pro_intOutputCnt, prm_intRowMax, pro_intOutputCnt)
        intRowE += fncGetRowStart() - 1

        ' The bottom border is skipped when the group ends on or after that last row. In the
        ' example above, prm_intRowE 12 gets a border and 26 does not.
        If prm_intRowE < intRowE Then
            subSetLineBottom(intColS, pro_intColEnd, prm_intRowE, e_border_style.thin, e_color.black, False)
        End If

    End Sub

End Class
