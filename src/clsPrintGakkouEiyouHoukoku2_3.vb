''' <summary>
''' Builds a per-day report sheet of amounts for food rows of one school, branch and date range,
''' with item lines, group subtotal lines and one grand total line. fncOvrGetDataTable supplies the
''' rows. subOvrDataSet walks them in order and compares each row with the previous one to find item
''' and group changes. On a change it writes the finished lines through subSetItemData, restarts
''' them through subSetStructure, then adds the row's amount through subCalcSesshuRyo. All of these
''' share the three srtOutput fields and the inherited row counter pro_intRowCnt, and rows of one
''' item or group must be adjacent to print as one line.
''' </summary>
Public Class clsPrintGakkouEiyouHoukoku2_3
    Inherits clsPrintGakkouEiyouHoukoku2
    ''' <summary>
    ''' One printed line: a code or label, a name, one amount per menu day (indexed like the day
    ''' array) and the sum of those amounts. The dblSesshu array must be ReDim'd before any amount
    ''' is added.
    ''' </summary>
    Private Structure srtOutput
        Dim strShnNo As String              'e}ԍ
        Dim strShnNm As String              'e}ږ
        Dim dblSesshu() As Double           '΂H
        Dim dblTotal As Double              'v
    End Structure

    ''' <summary>
    ''' Selects which structure subSetStructure restarts, and whether subSetItemData prints the name
    ''' column and dotted border.
    ''' </summary>
    Private Enum c_output_kbn
        meisai = 1
        shokei
        total
    End Enum

    ''' <summary>
    ''' Header cell columns, handed to the base class in New.
    ''' </summary>
    Private Enum c_header_col
        title = 3
        eda = 1
        todofuken = 9
        school = 6
    End Enum

    ''' <summary>
    ''' Row 64 is where subSetFooter puts the grand total when all lines fit above it. Row 309 is
    ''' the last template row it deletes.
    ''' </summary>
    Private Enum c_list
        row_max_1p = 64         '1y[WԂōsƂsmax
        row_max = 309           'y[WԂōsƂsmax
    End Enum

    ''' <summary>
    ''' Day amounts start at column 3, so five day columns fit before the total in column 8.
    ''' </summary>
    Private Enum c_list_col
        shn_no = 1
        shn_nm = 2
        sesshu_start = 3
        kei = 8
        heikin = 9
    End Enum


    ''' <summary>
    ''' Current item line; amounts build up until an item or group change writes it out.
    ''' </summary>
    Private pri_srtMeisai As srtOutput
    ''' <summary>
    ''' Current group subtotal line, written and restarted on each group change.
    ''' </summary>
    Private pri_srtShokei As srtOutput         '
    ''' <summary>
    ''' Grand total. It is sized once at the start of subOvrDataSet and never restarted, so it sums
    ''' every matched row.
    ''' </summary>
    Private pri_srtTotal As srtOutput          'v

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_intCol_title = c_header_col.title
        pro_intCol_todofuken = c_header_col.todofuken
        pro_intCol_eda = c_header_col.eda
        pro_intCol_school = c_header_col.school
    End Sub

    ''' <summary>
    ''' f[^擾(Override)
    ''' </summary>
    ''' <returns>R[hhcla</returns>
    ''' <remarks>ʌoibŸɏ㏑KXg</remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim strSQL As String = ""

            ' The where clause is limited to the chosen school, branch and date range.
            strSQL = pro_clsPrintFunc.fncGetSqlWhere( _
                    "T_献立実績食品", _
                    pro_srtCdtn.srtSchool.intNo, _
                    pro_srtCdtn.srtEda.intNo, _
                    pro_srtCdtn.srtDate.strS, _
                    pro_srtCdtn.srtDate.strE)

            ' This text starts with AND and no leading space, so it joins directly onto whatever
            ' fncGetSqlWhere returned.
            strSQL = strSQL & "AND (T_献立実績食品.個付番号 = 0)" & System.Environment.NewLine

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print19, "", strSQL, "", "", "", 0)

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this method added to its call route and is rethrown. Any other
            ' exception is wrapped in a new ThrowException, so callers only ever see that type.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function
    ''' <summary>
    ''' @bHedAȰĐݒ(Override)
    ''' </summary>
    ''' <remarks>@bJɔsƂ悤ɏ㏑</remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        'parent
        Try
            ' The base class sets all header items, using the column positions assigned in New.
            MyBase.subOvrHeadItemSet()


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' f[^ݒ(Override)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim intCol_max As Integer = 0               '
            Dim blnPageBreak As Boolean = False         'y[WuCN
            Dim blnShnNoBreak As Boolean = False        'iuCN(ׂleꊇo͗p)
            Dim strOldShn As String = ""                'Oi(ׂleꊇo͗p)
            Dim strShn As String = ""                   'iԍ
            ' Holds 出力分類 of the current row. It decides which field defines a group.
            Dim intChousaHanK As Integer = 0            'vȏk
            ' Both previous-row values start at 0, so the first matched row starts a group
            ' whenever its own value is nonzero.
            Dim intOldSyukaHanK As Integer = 0          '󔭐kO
            Dim intShuhoK As Integer = 0                'j`mF
            Dim intOldShuhoK As Integer = 0             'jO

            Dim lngJituin As Long = 0       'lp (1`O)
            Dim srtKonDay() As srtKonDay    'pӗp(1`O)

            ' Starts as a one-element array; after fncGetKonday the number of day columns is taken
            ' from its length.
            srtKonDay = New srtKonDay(0) {}

            Call fncGetKonday(srtKonDay, pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, _
                              pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

            intCol_max = srtKonDay.Length


            'vN\̏FOɎZo
            ReDim pri_srtTotal.dblSesshu(pro_intSesshuArray)
            ' This label is printed in the name column of the grand total row by subSetFooter.
            pri_srtTotal.strShnNm = "　　　計"

            For intCnt As Integer = 0 To prm_dt.Rows.Count - 1
                'vN\̏OCԂɏZ
                With prm_dt.Rows(intCnt)
                    Dim blnJituin As Boolean = False
                    '1`Őׂ̐]𒴂鐔̎HiꍇjɏZo

                    For i As Integer = 0 To intCol_max - 1
                        ' A row whose 献立日 matches no day is skipped entirely: no break check, no
                        ' amount and no update of the previous-row values.
                        If srtKonDay(i).strKonDay = .Item("献立日") Then
                            lngJituin = srtKonDay(i).lngJituin
                            blnJituin = True
                            Exit For
                        End If
                    Next

                    If blnJituin Then
                        '̎HiƂɏꍇj
                        Dim strSet As String
                        Dim intChk As Integer
                        Dim temp As Integer
                        ' The item code is a two-digit group, a three-digit code and the branch. A
                        ' branch of "_" counts as empty. Example: group 1, code 23, branch "a"
                        ' gives "01023a"; with branch "_" it gives "01023".
                        strSet = CType(IIf(.Item("食品枝番").ToString = "_", "", .Item("食品枝番").ToString), String)
                        intChk = Integer.Parse(.Item("食品群"))
                        strShn = intChk.ToString("00")
                        temp = Integer.Parse(.Item("食品コード"))
                        strShn = strShn & temp.ToString("000") + strSet

                        intChousaHanK = Integer.Parse(.Item("出力分類"))
                        ' A 出力分類 below 4 groups rows by 出力分類; higher values group them by 週報分類コード.
                        ' Example: 5 followed by 6 with the same 週報分類コード is no group change.
                        intShuhoK = Integer.Parse(.Item("週報分類コード"))

                        '̎HꊇoׂޗReset 02/11/14
                        '    strOldShn<>strShn ̏ꍇ,v. ׂޗReset
                        '    strOldShn=strShn ̏ꍇ, ޗZo
                        If strOldShn <> strShn Then
                            ' The item changed since the previous matched row.
                            blnShnNoBreak = True        'vVOň󎚏Ron/off
                        Else
                            blnShnNoBreak = False
                        End If

                        '2003/10/28
                        If intChousaHanK < 4 Then
                            '1p
                            If intOldSyukaHanK <> intChousaHanK Then
                                'voif
                                blnPageBreak = True

                            Else
                                blnPageBreak = False


                            End If
                        Else
                            '`mFf
                            If intOldShuhoK <> intShuhoK Then
                                'voif
                                blnPageBreak = True

                            Else
                                blnPageBreak = False


                            End If
                        End If

                        ' On an item change, the old item line is written, then the old subtotal
                        ' if the group changed too. On a group change alone, the item line is
                        ' split so each subtotal holds only its own group's amounts.
                        If blnShnNoBreak Or blnPageBreak Then
                            If blnShnNoBreak Then
                                '㍇vݒ30,31,32
                                'voif
                                If strOldShn <> "" Then
                                    'Oɗ^ familyNO̒l݂̂ȊO΂Zbg
                                    Call subSetItemData(pri_srtMeisai, intCol_max, c_output_kbn.meisai)
                                    ' pro_intRowCnt always points at the next free row, so it
                                    ' moves on after each written line.
                                    pro_intRowCnt = pro_intRowCnt + 1
                                End If

                                'i錋݂̂ޗ݂ZbgȂ
                                Call subSetStructure(prm_dt.Rows(intCnt), c_output_kbn.meisai, strShn)

                                ''voif
                                If blnPageBreak Then
                                    ' When the previous 出力分類 is still 0 (only on the first matched
                                    ' row, unless the data holds 0), no subtotal exists yet to
                                    ' write.
                                    If intOldSyukaHanK <> 0 Then
                                        Call subSetItemData(pri_srtShokei, intCol_max, c_output_kbn.shokei)
                                        pro_intRowCnt = pro_intRowCnt + 1
                                    End If

                                    'v\ familyNO НŒɍƂɂ߂ƂɏZo
                                    Call subSetStructure(prm_dt.Rows(intCnt), c_output_kbn.shokei, "")
                                End If
                            Else
                                ''vݒ31,32 
                                'voif
                                If blnPageBreak Then
                                    'Oɗp ŏoׂ̐ݒ
                                    Call subSetItemData(pri_srtMeisai, intCol_max, c_output_kbn.meisai)
                                    ' The same item continues into a new group: its line so far is
                                    ' written, then reopened under the same code for the new
                                    ' group.
                                    pro_intRowCnt = pro_intRowCnt + 1

                                    'i\ familyNO̒l݂̂Zbg
                                    Call subSetStructure(prm_dt.Rows(intCnt), c_output_kbn.meisai, strShn)

                                    'Oɗ^
                                    Call subSetItemData(pri_srtShokei, intCol_max, c_output_kbn.shokei)
                                    pro_intRowCnt = pro_intRowCnt + 1

                                    'v\ familyNO 
                                    Call subSetStructure(prm_dt.Rows(intCnt), c_output_kbn.shokei, "")
                                End If
                            End If
                        End If

                        '̎HꂩZ
                        If lngJituin > 0 Then
                            ' Rows of a day whose lngJituin is 0 can still cause breaks but add no
                            ' amount.
                            Call subCalcSesshuRyo(prm_dt.Rows(intCnt), srtKonDay)
                        End If

                        ' The previous-row values change only for matched rows, so skipped rows
                        ' never cause a break.
                        strOldShn = strShn

                        intOldSyukaHanK = intChousaHanK
                        intOldShuhoK = intShuhoK

                    End If
                End With
                'ʏo
                If fncPrgrsBarCountUp() = False Then
                    ' Stopping here skips writing the last item line, the last subtotal and the
                    ' footer.
                    Exit Sub
                End If
            Next

            'vN\ set
            Call subSetItemData(pri_srtMeisai, intCol_max, c_output_kbn.meisai)
            pro_intRowCnt = pro_intRowCnt + 1
            Call subSetItemData(pri_srtShokei, intCol_max, c_output_kbn.shokei)
            pro_intRowCnt = pro_intRowCnt + 1


            'WFooter ~ Zbg
            Call subSetFooter(intCol_max)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ޗZbg
    ''' </summary>
    ''' <param name="prm_kbn">c_output_kbnFɂݒ</param>
    ''' <remarks></remarks>
    Private Sub subSetStructure(ByVal prm_dtRow As DataRow, ByVal prm_kbn As c_output_kbn, ByVal prm_Shn As String)
        Try
            Select Case prm_kbn
                Case c_output_kbn.meisai
                    '\(i錋
                    pri_srtMeisai.strShnNo = ""
                    pri_srtMeisai.strShnNm = ""
                    pri_srtMeisai.dblTotal = 0
                    pri_srtMeisai.dblSesshu = Nothing
                    ' ReDim without Preserve gives a fresh zeroed array of pro_intSesshuArray + 1
                    ' elements, so no amounts carry over from the previous item.
                    ReDim pri_srtMeisai.dblSesshu(pro_intSesshuArray)

                    pri_srtMeisai.strShnNo = prm_Shn        'iԍݒ
                    ' The name comes from the first row of the item; later rows of the same code
                    ' do not change it.
                    pri_srtMeisai.strShnNm = prm_dtRow.Item("週報用食品名")         'iNω

                Case c_output_kbn.shokei
                    'v\(׈Ï؎ނȊO)
                    pri_srtShokei.strShnNo = ""
                    pri_srtShokei.strShnNm = ""
                    pri_srtShokei.dblTotal = 0
                    pri_srtShokei.dblSesshu = Nothing
                    ReDim pri_srtShokei.dblSesshu(pro_intSesshuArray)
                    ' The label follows 出力分類 of the group's first row, even when the break came
                    ' from 週報分類コード.
                    Select Case prm_dtRow.Item("出力分類")
                        Case c_shuho_bunrui.pan
                            pri_srtShokei.strShnNo = "小麦粉製品類主食（小麦粉重量）パン 計"
                        Case c_shuho_bunrui.men
                            pri_srtShokei.strShnNo = "小麦粉製品類主食（小麦粉重量）麺 計"
                        Case c_shuho_bunrui.komugi
                            pri_srtShokei.strShnNo = "小麦粉製品類主食以外（製品重量） 計"
                        ' Any other class is labelled with 週報分類名, two spaces and 計.
                        Case Else
                            'iԍ͗׈Ï؎ނ̖̉p
                            pri_srtShokei.strShnNo = prm_dtRow.Item("週報分類名") & Space(2) & "計"
                    End Select

            End Select


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ̎HꗦZo
    ''' </summary>
    ''' <param name="prm_dtRow">ZpꗱR[h</param>
    ''' <param name="prm_srtKonDay">̉paZbg</param>
    ''' <remarks></remarks>
    Private Sub subCalcSesshuRyo(ByVal prm_dtRow As DataRow, ByVal prm_srtKonDay() As srtKonDay)

        Dim reg As Integer
        Dim dblRyo As Double
        Dim dblHanK As Double
        Dim dblKesson As Double

        ' Example: an amount of 50 with 識別区分 2 and 構成比率 60 gives 30, and a 残食率 of 10 then gives 30
        ' - 3 = 27. Each result passes through fncHasuShori before the next step.
        Try
            '/l'
            If prm_dtRow.Item("個付フラグ") = True Then
                'H
                dblRyo = prm_dtRow.Item("個付一人分量g")
            Else
                'ʏ
                dblRyo = prm_dtRow.Item("一人分量g1")
            End If

            ' Only 識別区分 2 is scaled by 構成比率. Other values use the per-person amount unchanged.
            If prm_dtRow.Item("識別区分") = 2 Then
                'rڂ炩ߎZo(iS)
                '63ƂɌx܂ݍl
                'Zo3
                dblHanK = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblRyo * prm_dtRow.Item("構成比率") / 100, 2)
            Else
                dblHanK = dblRyo
            End If

            '܂vZAȊSi|܂܁AZo4
            dblKesson = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow.Item("残食率"), 0)

            '}Zo5
            dblKesson = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblHanK - ((dblHanK * dblKesson) / 100), 2)

            'v\Zo
            For reg = 0 To prm_srtKonDay.Length - 1
                ' The amount goes to the day slot whose date matches, so day count must not exceed
                ' pro_intSesshuArray + 1.
                If (prm_dtRow.Item("献立日") = prm_srtKonDay(reg).strKonDay) Then
                    ' Adding to all three structures at once keeps item, subtotal and grand total
                    ' consistent with each other.
                    pri_srtMeisai.dblSesshu(reg) += dblKesson
                    pri_srtShokei.dblSesshu(reg) += dblKesson
                    pri_srtTotal.dblSesshu(reg) += dblKesson

                    ' Each sum grows with its day slots, so the total always equals the sum of the
                    ' printed day amounts.
                    pri_srtMeisai.dblTotal += dblKesson
                    pri_srtShokei.dblTotal += dblKesson
                    pri_srtTotal.dblTotal += dblKesson
                End If

            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' f[^Zbg
    ''' </summary>
    ''' <param name="prm_Output">Zbg pZbg</param>
    ''' <param name="prm_Koncnt">̐p</param>
    ''' <param name="prm_kbn">Zbggp</param>
    ''' <remarks></remarks>
    Private Sub subSetItemData(ByVal prm_Output As srtOutput, ByVal prm_Koncnt As Integer, ByVal prm_kbn As c_output_kbn)

        Dim reg As Integer
        Dim dblHeikin As Double

        Try
            '\̏o
            Call subDataItemSet(c_list_col.shn_no, pro_intRowCnt, prm_Output.strShnNo, False, AdvanceSoftware.VBReport7.xlColor.Transparent, AdvanceSoftware.VBReport7.xlColor.Transparent)

            ' Subtotal lines leave the name column empty; their label sits in the code column.
            If prm_kbn = c_output_kbn.meisai Then
                '̕i\̂݉
                Call subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, prm_Output.strShnNm, False, AdvanceSoftware.VBReport7.xlColor.Transparent, AdvanceSoftware.VBReport7.xlColor.Transparent)
            End If

            ' Day amounts fill columns from 3 onward. Example: five days fill columns 3 to 7.
            For reg = 0 To prm_Koncnt - 1
                Call subDataItemSet(c_list_col.sesshu_start + reg, pro_intRowCnt, prm_Output.dblSesshu(reg), AdvanceSoftware.VBReport7.xlColor.Transparent)

            Next

            'v
            Call subDataItemSet(c_list_col.kei, pro_intRowCnt, prm_Output.dblTotal, AdvanceSoftware.VBReport7.xlColor.Transparent)

            '
            dblHeikin = 0
            ' The average divides by the number of day columns, including days with nothing added.
            ' Example: a total of 135 over 5 days gives 27.
            dblHeikin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_Output.dblTotal / prm_Koncnt, 2)
            Call subDataItemSet(c_list_col.heikin, pro_intRowCnt, dblHeikin, AdvanceSoftware.VBReport7.xlColor.Transparent)

            If prm_kbn = c_output_kbn.meisai Then
                ' Only item lines get the dotted gray right border.
                Call subSetLineRight(c_list_col.shn_no, pro_intRowCnt, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Dot, AdvanceSoftware.VBReport7.xlColor.Gray15)
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' WFooterZbg
    ''' </summary>
    ''' <param name="prm_Koncnt">Zbg謈p</param>
    ''' <remarks></remarks>
    Private Sub subSetFooter(ByVal prm_Koncnt As Integer)

        Dim reg As Integer
        Dim dblHeikin As Double
        Dim inti As Integer

        Try
            inti = 0

            ' With 20 rows used, the total goes on row 64. With 80 rows used, it goes on row 80.
            If pro_intRowCnt > c_list.row_max_1p Then
                inti = pro_intRowCnt
            Else
                inti = c_list.row_max_1p
            End If

            ' The grand total row prints its label in the name column, unlike subtotals, which
            ' print theirs in the code column.
            Call subDataItemSet(c_list_col.shn_nm, inti, pri_srtTotal.strShnNm, False, AdvanceSoftware.VBReport7.xlColor.Transparent, AdvanceSoftware.VBReport7.xlColor.Transparent)


            For reg = 0 To prm_Koncnt - 1
                Call subDataItemSet(c_list_col.sesshu_start + reg, inti, pri_srtTotal.dblSesshu(reg), AdvanceSoftware.VBReport7.xlColor.Transparent)

            Next

            'v
            Call subDataItemSet(c_list_col.kei, inti, pri_srtTotal.dblTotal, AdvanceSoftware.VBReport7.xlColor.Transparent)

            '
            dblHeikin = 0
            dblHeikin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_srtTotal.dblTotal / prm_Koncnt, 2)
            Call subDataItemSet(c_list_col.heikin, inti, dblHeikin, AdvanceSoftware.VBReport7.xlColor.Transparent)

            ' Clears every template row below the total up to row 309. For example, with the total
            ' on row 64, rows 65 to 309 are deleted. The second argument is the last row, not a count.
            Call subRowDelete(inti + 1, c_list.row_max)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
End Class
