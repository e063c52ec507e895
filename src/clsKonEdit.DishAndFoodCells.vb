' Fills the menu editing grid `spdList` from a DataTable of dish and food rows, and handles clicks
' on a row's unit cell and food icon. `subSetRyoriMei` maps each data row to a grid row from its
' display number and writes ordinary food rows through `subSetShn`. It collects rows that have a
' `個付番号` into tab-joined buffers and hands each collected group to `subSetKodukeBreak` when the
' target row changes, and once more at the end. `subSetShn` stores tab-joined unit, conversion and
' price lists in per-row cells. `subCellClickTani` reads those lists back to fill and place the
' `spdTani` popup, and `subCellClickShnIco` replaces a row's food with one picked in a selection
' form and reloaded from the database. Each method adds its name to a `clsShard.ThrowException`
' passing through it, or wraps any other exception in a new one.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class clsKonEdit

#Region "変数定義領域"

    '---------------------------------------------------------------------
    '     各列のカラム位置
    '---------------------------------------------------------------------

#End Region

#Region "処理関数"

    ''' <summary>
    ''' Writes every row of dt into spdList starting at grid row prm_start_row. The read mode
    ''' selects which columns are read (display number, supplier, actual or planned usage unit). The
    ''' edit mode (`pro_kon_edit_mode`) selects which usage, price and supplier cells are written.
    ''' Rows for the same grid row that carry a `個付番号` are buffered, not written directly.
    ''' </summary>
    Public Overridable Sub subSetRyoriMei(ByVal dt As DataTable, ByVal prm_read_mode As clsEnum.e_konmei_read_mode, Optional ByVal prm_start_row As Integer = 1)
        Try

            Dim intBCnt As Integer = 0
            Dim strHitoriTani As String = ""
            Dim intBHitosuTani As Integer = 0
            Dim strUseTaniName As String = ""
            Dim strBSChk As String = ""
            Dim strBShnG As String = Nothing
            Dim strBHitori As String = Nothing
            Dim strBNaiyoRyo As String = Nothing
            Dim strBTanka As String = Nothing
            Dim strBUseRyoAndTani As String = Nothing
            Dim strBTankaTani As String = Nothing

            ' intNowRow is the grid row whose `個付番号` group is being collected. The buffers below
            ' belong to that row until the target row changes.
            Dim intNowRow As Integer = prm_start_row
            Dim intBCutCd As Integer = 0
            Dim intBEiyouka As Integer = 0
            Dim intBGyosya As Integer = 0

            Dim strTankaTani As String = ""
            Dim strTanka As String = ""

            ' In read_ryo mode the grid row comes from `明細番号` instead of `料理内表示番号`, and usage
            ' amounts are not buffered for groups.
            Dim blnKonTeikei As Boolean = (prm_read_mode = clsEnum.e_konmei_read_mode.read_ryo)

            For intRow As Integer = 0 To dt.Rows.Count - 1
                ' Display numbers are 1-based, so with prm_start_row = 1 a row numbered 3 lands on
                ' grid row 3, and with prm_start_row = 5 it lands on row 7. Option Strict Off lets
                ' the Object returned by Item take part in arithmetic and comparisons without
                ' casts.
                intBCnt = prm_start_row + dt.Rows(intRow).Item(If(blnKonTeikei, "明細番号", "料理内表示番号")) - 1
                With dt.Rows(intRow)
                    '一行空けて部門を設定
                    If intNowRow <> intBCnt Then
                        ' A collected group is flushed only when at least one of its rows had
                        ' `一人分量1` > 0, so groups with no quantity are dropped silently. On the
                        ' first row strBSChk is still empty, so nothing is flushed even if the
                        ' first target row differs from prm_start_row.
                        If strBSChk.Length > 0 Then
                            subSetKodukeBreak(prm_read_mode <> clsEnum.e_konmei_read_mode.read_kon, intNowRow, intBHitosuTani, strBShnG, strBHitori, strBNaiyoRyo, strBTanka, strBSChk, strBTankaTani, strBUseRyoAndTani, "", "")
                        End If
                        ' The buffers are reset to Nothing, not "", so the next appended value
                        ' gets no leading tab.
                        intNowRow = intBCnt
                        strBSChk = ""
                        strBShnG = Nothing
                        strBHitori = Nothing
                        strBNaiyoRyo = Nothing
                        strBTanka = Nothing
                        strBUseRyoAndTani = Nothing
                        strBTankaTani = Nothing

                    End If
                    ' strTanka starts as the row's plain `単価` and is only replaced below for
                    ' non-group rows in yotei or genan mode.
                    strTanka = .Item("単価")

                    '20141224 個付時は常に全て取得に変更
                    If .Item("個付番号") > 0 Then

                        ' The mark is set as soon as any row in the group has a quantity and is
                        ' never cleared until the next row change.
                        If .Item("一人分量1") > 0 Then
                            strBSChk = "●"
                        End If

                        ' Each buffer grows as tab-separated values in row order, so for two group
                        ' rows `個付番号` 1 and 2 it becomes "1<Tab>2". subSetKodukeBreak receives
                        ' parallel lists whose positions line up across the buffers.
                        strBShnG = strBShnG & If(IsNothing(strBShnG), "", vbTab) & .Item("個付番号")
                        strBHitori = strBHitori & If(IsNothing(strBHitori), "", vbTab) & .Item("一人分量1")
                        strBNaiyoRyo = strBNaiyoRyo & If(IsNothing(strBNaiyoRyo), "", vbTab) & .Item("個付内容量")

                        strBTanka = strBTanka & If(IsNothing(strBTanka), "", vbTab) & strTanka
                        ' A "1" is appended per group row, keeping strBTankaTani the same length
                        ' as the other buffers.
                        strBTankaTani = strBTankaTani & If(IsNothing(strBTankaTani), "", vbTab) & 1.ToString

                        '常に使用量はロードしておく
                        If Not blnKonTeikei And Me.pro_intUseColStart(0) > 0 And Me.pro_kon_edit_mode <> clsEnum.e_kon_edit_mode.genan Then
                            ' Usage is buffered only outside read_ryo mode, when a usage column
                            ' exists and the edit mode is not genan. In those other cases
                            ' strBUseRyoAndTani stays Nothing.
                            strBUseRyoAndTani = strBUseRyoAndTani & If(IsNothing(strBUseRyoAndTani), "", vbTab) & .Item("使用量1")
                        End If

                    Else
                        ' Only in read_kon mode is the row's `連番` written to the key column, and
                        ' in yotei mode its `ステータス` is stored as the tag of the number column.
                        If prm_read_mode = clsEnum.e_konmei_read_mode.read_kon Then
                            '個付でなければ連番を発生させる
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.key, .Item("連番"))
                            If Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.yotei Then
                                Call Me.spdList.subSetTag(intBCnt, Me.e_col_no.no, .Item("ステータス"))
                            End If
                        End If
                        ' The food key is group, code and branch joined by tabs. The name gets
                        ' `clsShard.pub_strAryMark` when either allergy flag equals 1, otherwise
                        ' two spaces, so names stay aligned.
                        subSetShn(intBCnt, .Item("食品群") & vbTab & _
                                           .Item("食品コード") & vbTab & _
                                           .Item("食品枝番"), _
                                              If(Not (.Item("アレルギーフラグ") <> 1 AndAlso .Item("複合食品アレルギーフラグ") <> 1), clsShard.pub_strAryMark, "  ") & _
                                                 .Item("呼び名"), _
                                                 .Item("熱損耗フラグ"), _
                                                 .Item("廃棄率"), _
                                                 .Item("単位1") & vbTab & _
                                                 .Item("単位2") & vbTab & _
                                                 .Item("単位3") & vbTab & _
                                                 .Item("単位4"), _
                                                 .Item("換算1") & vbTab & _
                                                 .Item("換算2") & vbTab & _
                                                 .Item("換算3") & vbTab & _
                                                 .Item("換算4"), _
                                                 .Item("単価1") & vbTab & _
                                                 .Item("単価2") & vbTab & _
                                                 .Item("単価3") & vbTab & _
                                                 .Item("単価4"), _
                                                 .Item("課税区分") & vbTab & _
                                                 .Item("消費税率区分"))
                        ' strUseTaniName is cleared per row, so a row whose `個付フラグ` is True later
                        ' writes just "/" as its price unit in yotei mode.
                        intBHitosuTani = .Item("一人分量単位")
                        Dim strHitoriCnt As String = ""
                        strUseTaniName = ""

                        ' The loop runs for column set 0 only, which makes strHitoriCnt "1" and
                        ' selects the `一人分量1`, `一人分量g1` and `使用量1` columns.
                        For intCol As Integer = 0 To 0
                            strHitoriCnt = (intCol + 1).ToString
                            If .Item("個付フラグ") = False Then
                                ' Offset +2 from the per-person start column holds the gram
                                ' amount, offset +1 holds the unit name with the unit code as tag,
                                ' and the start column holds the quantity. The quantity is written
                                ' only when it is greater than 0.
                                Call Me.spdList.subSetValue(intBCnt, Me.pro_intHitoriColStart(intCol) + 2, .Item("一人分量g" & strHitoriCnt))
                                If .Item("一人分量" & strHitoriCnt) > 0 Then
                                    Call Me.spdList.subSetValue(intBCnt, Me.pro_intHitoriColStart(intCol), .Item("一人分量" & strHitoriCnt))
                                End If
                                ' A unit code of 0 or less leaves the unit cell unchanged, and
                                ' strHitoriTani keeps its value from an earlier row.
                                If intBHitosuTani > 0 Then
                                    strHitoriTani = fncGetHitoriTaniName(intBCnt, intBHitosuTani)
                                    Call Me.spdList.subSetText(intBCnt, Me.pro_intHitoriColStart(intCol) + 1, strHitoriTani)
                                    Call Me.spdList.subSetTag(intBCnt, Me.pro_intHitoriColStart(intCol) + 1, intBHitosuTani)
                                End If
                                '単価等の取得
                                If (Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.yotei Or Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.genan) Then
                                    Select Case prm_read_mode
                                        Case clsEnum.e_konmei_read_mode.read_kon, clsEnum.e_konmei_read_mode.read_ryo
                                            ' The price column is chosen by the unit code: a
                                            ' `使用量単位` of 2 reads `単価2`. In read_rcl_jsk mode the
                                            ' actual usage unit `実績使用量単位` picks the column
                                            ' instead.
                                            strTanka = .Item("単価" & .Item("使用量単位").ToString)
                                        Case clsEnum.e_konmei_read_mode.read_rcl_jsk
                                            strTanka = .Item("単価" & .Item("実績使用量単位").ToString)
                                    End Select
                                End If
                                ' Runs for every non-group row whatever the edit mode, with the
                                ' unit and the price worked out above.
                                subHitoriTaniSelect(intBCnt, Me.pro_intHitoriColStart(intCol) + 1, intBHitosuTani, strHitoriTani, strTanka, False, False)


                                If Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.yotei Then
                                    Select Case prm_read_mode
                                        Case clsEnum.e_konmei_read_mode.read_rcl_jsk
                                            strUseTaniName = fncGetUseTaniName(intBCnt, .Item("実績使用量単位"))
                                            Call Me.spdList.subSetText(intBCnt, Me.pro_intUseColStart(intCol) + 1, strUseTaniName)
                                            Call Me.spdList.subSetTag(intBCnt, Me.pro_intUseColStart(intCol) + 1, .Item("実績使用量単位"))
                                        Case Else
                                            strUseTaniName = fncGetUseTaniName(intBCnt, .Item("使用量単位"))
                                            Call Me.spdList.subSetText(intBCnt, Me.pro_intUseColStart(intCol) + 1, strUseTaniName)
                                            Call Me.spdList.subSetTag(intBCnt, Me.pro_intUseColStart(intCol) + 1, .Item("使用量単位"))
                                    End Select
                                    If prm_read_mode = clsEnum.e_konmei_read_mode.read_kon Then
                                        ' In read_kon mode the stored usage is copied. In the
                                        ' other read modes the usage is recalculated from the
                                        ' row's cells by subCalcUseRyo, so the unit tag must
                                        ' already be set above.
                                        Call Me.spdList.subSetValue(intBCnt, Me.pro_intUseColStart(intCol), .Item("使用量" & strHitoriCnt))
                                    Else
                                        '本消、定計の場合
                                        Me.subCalcUseRyo(intBCnt)
                                    End If
                                End If

                                If Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.genan OrElse Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.ryo Then
                                    Select Case prm_read_mode
                                        Case clsEnum.e_konmei_read_mode.read_rcl_jsk
                                            strUseTaniName = fncGetUseTaniName(intBCnt, .Item("実績使用量単位"))
                                            Call Me.spdList.subSetText(intBCnt, Me.pro_intUseColStart(intCol) + 1, strUseTaniName)
                                            Call Me.spdList.subSetTag(intBCnt, Me.pro_intUseColStart(intCol) + 1, .Item("実績使用量単位"))
                                        Case Else
                                            strUseTaniName = fncGetUseTaniName(intBCnt, .Item("使用量単位"))
                                            Call Me.spdList.subSetText(intBCnt, Me.pro_intUseColStart(intCol) + 1, strUseTaniName)
                                            Call Me.spdList.subSetTag(intBCnt, Me.pro_intUseColStart(intCol) + 1, .Item("使用量単位"))
                                    End Select
                                    ' Only genan mode writes price and "/unit" here. yotei mode
                                    ' writes them further down, after the supplier.
                                    If Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.genan Then
                                        Call Me.spdList.subSetText(intBCnt, Me.e_col_no.tanka, strTanka)
                                        Call Me.spdList.subSetText(intBCnt, Me.e_col_no.tanka_tani, "/" & strUseTaniName)
                                    End If
                                End If
                            End If
                        Next


                        If Me.pro_kon_edit_mode = clsEnum.e_kon_edit_mode.yotei Then
                            Select Case prm_read_mode
                                Case clsEnum.e_konmei_read_mode.read_ryo, clsEnum.e_konmei_read_mode.read_rcl_jsk
                                    ' read_ryo and read_rcl_jsk take the supplier from the food
                                    ' ordering supplier columns. read_kon uses `業者コード`. A code of
                                    ' 0 is shown as an empty cell.
                                    intBGyosya = .Item("食品発注業者コード")
                                    Call Me.spdList.subSetText(intBCnt, Me.e_col_no.gyo_name, .Item("食品発注業者略称"))
                                Case Else
                                    intBGyosya = .Item("業者コード")
                                    Call Me.spdList.subSetText(intBCnt, Me.e_col_no.gyo_name, .Item("業者略称"))
                            End Select
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.gyo_cd, CStr(If(intBGyosya = 0, "", intBGyosya)))
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.tanka, strTanka)
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.tanka_tani, "/" & strUseTaniName)
                        End If


                        ' Cut code and name are written only when the layout has a cut column. A
                        ' code of 0 is shown blank.
                        If Me.e_col_no.cut_cd > 0 Then
                            intBCutCd = .Item("切り方コード")
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.cut_cd, CStr(If(intBCutCd = 0, "", intBCutCd)))
                            Call Me.spdList.subSetText(intBCnt, Me.e_col_no.cut_name, .Item("切り方名"))
                        End If


                        ' Nutrition values go into consecutive columns from eiyoka_start, one per
                        ' entry of pro_eiyoka. Each value is read from `栄養価` followed by that
                        ' entry's no.
                        If .Item("個付フラグ") = False Then
                            Call Me.spdList.subSetValue(intBCnt, Me.e_col_no.eiyoka_hitori, .Item("一人分量g1"))
                            For intEiyouka As Integer = 0 To Me.pro_EiyokaCnt - 1
                                Call Me.spdList.subSetValue(intBCnt, Me.e_col_no.eiyoka_start + intEiyouka, .Item("栄養価" & CStr(Me.pro_eiyoka(intEiyouka).no)))
                            Next
                        End If
                    End If
                End With
            Next


            '最後の小計を行う
            If strBSChk.Length > 0 Then
                ' Flushes the group still buffered after the last row, since no later row change
                ' triggers it.
                subSetKodukeBreak(prm_read_mode <> clsEnum.e_konmei_read_mode.read_kon, intNowRow, intBHitosuTani, strBShnG, strBHitori, strBNaiyoRyo, strBTanka, strBSChk, strBTankaTani, strBUseRyoAndTani, "", "")
            End If

        Catch exth As clsShard.ThrowException
            ' The method's class and name are added to the exception's route before it is rethrown
            ' unchanged.
            exth.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with this method's location, so callers only ever see
            ' clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Writes one food's master data into row prm_intRow. The unit, conversion and price lists are
    ''' stored as tab-joined strings that subCellClickTani later reads back. The row's per-person
    ''' cells are then reset through subSetHitoriInit.
    ''' </summary>
    Public Overridable Sub subSetShn(ByVal prm_intRow As Integer, _
                                        ByVal prm_shn_code As String, _
                                        ByVal prm_name As String, _
                                        ByVal prm_netu As Boolean, _
                                        ByVal prm_haiki As Integer, _
                                        ByVal prm_tani As String, _
                                        ByVal prm_kanzan As String, _
                                        ByVal prm_tanka As String, _
                                        ByVal prm_tax_info As String)
        Try

            Dim strNameMark As String = If(pro_kon_edit_mode = clsEnum.e_kon_edit_mode.ryo, "", "") & prm_name

            ' The tab-joined group, code and branch key stored here is what subCellClickShnIco
            ' splits back into three parts.
            Me.spdList.subSetText(prm_intRow, Me.e_col_no.ryo_shn_inf, prm_shn_code)
            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.name, strNameMark)

            Call Me.spdList.subSetValue(prm_intRow, Me.e_col_no.netusonn, prm_netu)
            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.haiki, prm_haiki)

            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.s_tani_name, prm_tani)
            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.s_tani_kanzan, prm_kanzan)
            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.s_tani_tanka, prm_tanka)
            ' The tax info is kept as the price cell's tag only when the layout has a price
            ' column.
            If e_col_no.tanka > 0 = True Then
                Call Me.spdList.subSetTag(prm_intRow, Me.e_col_no.tanka, prm_tax_info)
            End If

            ' Called last, so the per-person cells are reset after the food and its unit lists are
            ' in place.
            Call Me.subSetHitoriInit(prm_intRow)

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the unit popup spdTani for a cell of row prm_intRow. Rows at or below 0 are ignored.
    ''' prm_hitori_flg is passed on to subSetTaniList, and prm_leftpos, when greater than 0,
    ''' overrides the computed left edge.
    ''' </summary>
    Public Overridable Sub subCellClickTani(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_SpdPos As Point, _
                                            Optional ByVal prm_hitori_flg As Boolean = True, _
                                            Optional ByVal prm_leftpos As Integer = 0)
        Try

            Dim rct As System.Drawing.Rectangle

            Dim strTaniName As String
            Dim strTaniKanzan As String
            Dim strTaniTanka As String
            Dim intLeft As Integer

            If prm_intRow > 0 Then

                ' These are the tab-joined unit, conversion and price lists written by subSetShn
                ' for this row.
                strTaniName = spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_name, True)
                strTaniKanzan = spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_kanzan, True)
                strTaniTanka = spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_tanka, True)

                ' The popup is filled before it is positioned and shown.
                Call subSetTaniList(prm_intRow, prm_intCol, strTaniName, strTaniKanzan, strTaniTanka, prm_hitori_flg)

                ''表示位置
                rct = spdList.fncGetCellRectangle(prm_intRow, prm_intCol)
                ''表示位置
                intLeft = If(prm_leftpos > 0, prm_leftpos, prm_SpdPos.X + rct.X - spdTani.Width + 3)
                ' By default the popup's right edge sits 3 pixels right of the cell's left edge.
                ' For example, with the spread at X 100, the cell at X 250 and a popup 120 wide,
                ' the left edge is 100 + 250 - 120 + 3 = 233. The top is 2 pixels below the cell's
                ' top.
                Me.spdTani.Location = New System.Drawing.Point(intLeft, prm_SpdPos.Y + rct.Y + 2)
                ' Visible is set to False first, so the assignment to True below is always a real
                ' change, even when the popup was already open.
                If spdTani.Visible Then
                    spdTani.Visible = False
                End If
                spdTani.Visible = True
            End If

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick a food for row prm_intRow in the form frmListSelShn and rewrites the row
    ''' with it. prm_cancel is set to True whenever a food was selected, and prm_del_ins asks for
    ''' the row to be deleted and reinserted before it is refilled.
    ''' </summary>
    Protected Overridable Sub subCellClickShnIco(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, Optional ByRef prm_cancel As Boolean = False, Optional ByRef prm_del_ins As Boolean = False)
        Try

            ' When the row already has a food, its key preselects it in the form. With an empty
            ' key, pro_srtPrmkey keeps whatever values it held before. A key without three
            ' tab-separated parts makes the indexing throw, and the exception is wrapped below.
            Dim strKey As String = spdList.fncGetText(prm_intRow, Me.e_col_no.ryo_shn_inf, True)
            Dim strAryQFS As String()
            If Not IsNothing(strKey) AndAlso strKey.Length > 0 Then
                strAryQFS = strKey.Split(vbTab)

                pro_srtPrmkey.shnGun = CInt(strAryQFS(0))
                pro_srtPrmkey.shnCode = CInt(strAryQFS(1))
                pro_srtPrmkey.shnEda = strAryQFS(2)
            End If

            ' prm_ary_key is cleared before each call, so nothing from an earlier selection is
            ' passed to the form.
            pro_srtPrmkey.prm_ary_key = Nothing
            ' The form returns its result through pro_srtPrmkey: selected tells whether a food was
            ' chosen, and select_inf holds its group, code and branch.
            Call pro_clsCom.subShowNextForm(pro_owner_form, "frmListSelShn", pro_srtPrmkey, False, True, True, True)

            If pro_srtPrmkey.selected Then

                ' KEYが新しい場合データベースから、再取得
                Dim strSql As String = ""

                strSql = "M_食品.食品群 =  {0} " & Environment.NewLine & _
                         "AND M_食品.食品コード = {1} " & Environment.NewLine & _
                         "AND M_食品.食品枝番 = '{2}' " & Environment.NewLine

                ' Group and code go through Val, so non-numeric text becomes 0. Single quotes in
                ' the branch are doubled, so the value stays inside its quoted literal.
                strSql = String.Format(strSql, Val(pro_srtPrmkey.select_inf(0)), Val(pro_srtPrmkey.select_inf(1)), Replace(pro_srtPrmkey.select_inf(2), "'", "''"))

                ' dt is disposed in the Finally below whether or not the row is filled.
                Dim dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst3, "", strSql, "", "", "", clsEnum.e_db_kind.main)

                Try
                    '個数では正しく取得できなかったので、行数でチェックする
                    If dt.Rows.Count = 1 Then
                        Dim dr As DataRow = dt.Rows(0)
                        ' Deleting and reinserting the row first leaves an empty row, so cells
                        ' that subSetShn does not write are not kept from the previous food.
                        If prm_del_ins Then
                            Call spdList.subListAction(clsEnum.e_spd_lst_act.del, prm_intRow, prm_intRow, False, -1, 0)
                            Call spdList.subListAction(clsEnum.e_spd_lst_act.ins, prm_intRow, prm_intRow, False, -1, 0)
                        End If
                        ' The key is rebuilt from select_inf, not from the fetched row. The
                        ' heat-loss flag is always set to True here.
                        subSetShn(prm_intRow, pro_srtPrmkey.select_inf(0) & vbTab & pro_srtPrmkey.select_inf(1) & vbTab & pro_srtPrmkey.select_inf(2), _
                                   If(Not (dr.Item("アレルギーフラグ") <> 1 AndAlso dr.Item("複合食品アレルギーフラグ") <> 1), clsShard.pub_strAryMark, "  ") & _
                                             dr.Item("呼び名"), _
                                             True, _
                                             dr.Item("廃棄率"), _
                                             dr.Item("単位1") & vbTab & _
                                             dr.Item("単位2") & vbTab & _
                                             dr.Item("単位3") & vbTab & _
                                             dr.Item("単位4"), _
                                             dr.Item("換算1") & vbTab & _
                                             dr.Item("換算2") & vbTab & _
                                             dr.Item("換算3") & vbTab & _
                                             dr.Item("換算4"), _
                                             dr.Item("単価1") & vbTab & _
                                             dr.Item("単価2") & vbTab & _
                                             dr.Item("単価3") & vbTab & _
                                             dr.Item("単価4"), _
                                             dr.Item("課税区分") & vbTab & _
                                             dr.Item("消費税率区分"))

                        ' The order unit is applied through subSetJsk after subSetShn has reset
                        ' the row.
                        Call Me.subSetJsk(prm_intRow, dr.Item("発注単位"))

                        '仕入先情報取得
                        If Me.e_col_no.gyo_cd > 0 Then
                            Dim intGyosya As Integer = dr.Item("業者コード")
                            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.gyo_cd, CStr(If(intGyosya = 0, "", intGyosya)))
                            Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.gyo_name, dr.Item("業者略称"))
                        End If

                        If Me.e_col_no.sanchi_cd > 0 Then
                            Dim intSanchi As Integer = dr.Item("産地コード")
                            Call Me.spdList.subSetText(prm_intRow, e_col_no.sanchi_cd, CStr(If(intSanchi = 0, "", intSanchi)))
                            Call Me.spdList.subSetText(prm_intRow, e_col_no.sanchi_name, dr.Item("産地略称"))
                        End If
                        ' Clearing the key column unlinks the row from any `連番` written for it by
                        ' subSetRyoriMei.
                        Call Me.spdList.subSetText(prm_intRow, Me.e_col_no.key, Nothing)
                        dr = Nothing


                    Else
                        ' Any row count other than exactly one shows this error and leaves the row
                        ' unchanged.
                        Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_owner_form.Text, "食品の取得に失敗しました。", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                    End If
                Finally
                    If Not dt Is Nothing Then dt.Dispose()
                End Try


                ' These steps run for every selection, even when the food could not be fetched:
                ' the screen is marked edited, the caller is told to cancel its own handling, and
                ' an undo step is recorded.
                pub_blnEditFlg = True
                prm_cancel = True
                subOvrTtlSet(False)
                Call spdList.subAddUndoSeq(False)

            End If

            '食品情報の更新
            '変更があった箇所を更新
            subUpdShnInfo()

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

End Class
