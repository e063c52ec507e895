' Handles the spread grid's click, right-click, button and edit-start events, routing each by the
' clicked column and by the row kind that fncGetRowKind derives from the row's cells. Row kind
' gates every handler: list columns, clearing and the kozuke button act only on rows at or above
' sgr, and the unit-popup columns act only on shn rows. subBtnClickKoduke sends row data to
' frmKodukeSet through the shared pro_srtPrmkey and reads the result back from its prm_ary_key
' array. It then rewrites the row's kozuke cells, recomputes totals and records an undo step, or
' resets the row through subSetHitoriInit. Handlers that change data set pub_blnEditFlg and put
' "1" in the tag of the no column. Every method wraps failures in clsShard.ThrowException and adds
' its own class and method name to the exception's route.
Imports ComCalLib.clsEnum

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class clsKonEdit

#Region "一人前設定クリック"

    ''' <summary>
    ''' セルクリック時の処理（リスト検索実行）
    ''' </summary>
    ''' <param name="prm_intRow">対象行</param>
    ''' <param name="prm_intCol">対象列</param>
    ''' <param name="prm_gmn_prt_no">画面対象項目インデックス</param>
    ''' <remarks></remarks>
    Public Overridable Sub subCellClickList(ByVal prm_intRow As Integer, _
                                             ByVal prm_intCol As Integer, _
                                             ByVal prm_gmn_prt_no As e_gmn_prt_no)
        ' Opens at most one list-selection window for the clicked row. The chosen value is not
        ' read here; it comes back later through dgtCallBack.
        Try
            ' A row whose name text is blank after trimming gets no list.
            If spdList.fncGetText(prm_intRow, e_col_no.name, True).Trim.Length = 0 Then Exit Sub

            ' pro_list acts as a guard: while it holds a window, further clicks do nothing. This
            ' method never sets it back to Nothing.
            If IsNothing(pro_list) = False Then Exit Sub

            pro_list = New frmBaseListSelMas(AddressOf dgtCallBack, True)

            ' Of the key arguments, only the screen item index is set. It decides which list
            ' opens, for example g_kirikata or g_gyousha when called from subEvtCellClick.
            pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, _
            Nothing, Nothing, Nothing, Nothing, prm_gmn_prt_no, _
            Nothing, Nothing, False, Nothing, Nothing)

            pro_list.subShowForm(pro_owner_form, pro_srtPrmkey, False, False)
            pro_list.Activate()

        Catch ex As clsShard.ThrowException
            ' An exception that is already a ThrowException only gets this method appended to its
            ' route, and the bare Throw keeps its original stack.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped here together with its message and this location, so
            ' callers above see only ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 一人前設定ボタンクリック時の処理
    ''' </summary>
    ''' <param name="prm_intRow">行</param>
    ''' <param name="prm_intCol">列</param>  
    ''' <param name="strKodukeText">登録されている小付け名称</param>
    ''' <remarks></remarks>
    Public Overridable Sub subBtnClickKoduke(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal strKodukeText As String, Optional ByVal prm_sisetu_no As Integer = 0)
        ' Sends the row's current kozuke data to frmKodukeSet, then applies what the form
        ' returned. Nothing in the grid changes unless pro_srtPrmkey.selected comes back True.
        Try
            Dim intHitoriColNo As Integer
            Dim strSisetu_no As String
            Dim strShn_cd As String
            Dim srtKodukes() As clsShard.srtKoduke
            Dim blnIdolEditFlg As Boolean

            ' The tag of the column just after the first per-person start column holds a number
            ' that is handed to the form as its column argument.
            intHitoriColNo = spdList.fncGetTag(prm_intRow, pro_intHitoriColStart(0) + 1)

            strShn_cd = spdList.fncGetText(prm_intRow, e_col_no.name, False)
            ' Drops the first character of the name text and trims the rest, so "XABC " becomes
            ' "ABC". An empty name text makes Substring throw, and that exception is wrapped
            ' below.
            strShn_cd = strShn_cd.Substring(1, strShn_cd.Length - 1).Trim
            ' The default prm_sisetu_no of 0 is sent as "0". subEvtButtonClicked always passes 0.
            strSisetu_no = prm_sisetu_no.ToString

            ' The kozuke data is captured before the form opens. The non-modify branch later
            ' checks it for Nothing to decide whether to leave without changes.
            srtKodukes = fncGetKodukeInf(prm_intRow, True, True)
            pro_srtPrmkey.subSetPrmKey( _
                            pro_kon_edit_mode, _
                            strSisetu_no, _
                            srtKodukes, _
                            pro_koduke_base, _
                            intHitoriColNo, _
                            strShn_cd)

            ' The form's results are read from the same pro_srtPrmkey as soon as this call
            ' returns, so the key object must not be replaced in between.
            pro_clsCom.subShowNextForm(pro_owner_form, "frmKodukeSet", pro_srtPrmkey, False, True, True, True)


            ' If the form returns with selected False, only the focus restore in Finally runs.
            If pro_srtPrmkey.selected = True Then
                Dim strHitori_bun As String
                Dim intEiyoka_cnt As Integer
                Dim strKodukeKbn As String
                Dim strHitori As String
                Dim strKodukeNaiyo As String
                Dim strKodukeTanka As String
                Dim decKodukeTanka As Decimal
                Dim strKodukeUseVol As String
                Dim strKodukeNhnVol As String
                Dim strKodukeUpdFlg As String
                Dim strHitori_ary() As String

                strHitori = ""
                intEiyoka_cnt = 0
                strKodukeKbn = Nothing
                strHitori_bun = Nothing
                strKodukeNaiyo = Nothing
                strKodukeTanka = Nothing
                strKodukeUseVol = Nothing
                strKodukeNhnVol = Nothing
                strKodukeUpdFlg = Nothing

                decKodukeTanka = Nothing
                ' Reads the netusonn flag before any cell is rewritten, and passes it to
                ' subSetHitori_g below.
                blnIdolEditFlg = spdList.fncGetValue(prm_intRow, e_col_no.netusonn, True)
                pub_blnEditFlg = True


                '修正呼出の場合
                If pro_srtPrmkey.prm_ary_key(0) = "1" Then
                    ' prm_ary_key(0) = "1" marks returned kozuke data. Elements 1 to 8 are read in
                    ' fixed positions, and a non-numeric element 1 makes Integer.Parse throw.
                    intEiyoka_cnt = Integer.Parse(CStr(pro_srtPrmkey.prm_ary_key(1)))
                    strKodukeKbn = CStr(pro_srtPrmkey.prm_ary_key(2))
                    strHitori_bun = CStr(pro_srtPrmkey.prm_ary_key(3))
                    strKodukeNaiyo = CStr(pro_srtPrmkey.prm_ary_key(4))
                    strKodukeTanka = CStr(pro_srtPrmkey.prm_ary_key(5))
                    strKodukeUseVol = CStr(pro_srtPrmkey.prm_ary_key(6))
                    strKodukeNhnVol = CStr(pro_srtPrmkey.prm_ary_key(7))
                    strKodukeUpdFlg = CStr(pro_srtPrmkey.prm_ary_key(8))

                    ' Hands the returned values to subOvrSetKodukeParent before this row's own
                    ' cells are written.
                    Call subOvrSetKodukeParent(prm_intRow, intEiyoka_cnt, strKodukeKbn, strHitori_bun, strKodukeNaiyo, strKodukeTanka, decKodukeTanka)

                    ' The per-person amounts are tab-separated numbers. Any value above zero sets
                    ' the marker: "0\t1.5" gives "●", while "0\t0" leaves it empty. An empty
                    ' segment makes Decimal.Parse throw.
                    strHitori_ary = strHitori_bun.Split(vbTab)
                    For n As Integer = 0 To strHitori_ary.Length - 1
                        If Decimal.Parse(strHitori_ary(n)) > 0 Then
                            strHitori = "●"
                            Exit For
                        End If
                    Next
                    '新規呼出の場合(TO ColIndex)
                Else
                    'キャンセル
                    If IsNothing(srtKodukes) Then Exit Sub
                    '一人前小付け行処理
                    subSetHitoriInit(prm_intRow)
                End If


                '名称を設定する
                spdList.subSetTag(prm_intRow, e_col_no.kozuke, strKodukeKbn)



                ' On the non-modify path every value string is still Nothing or "", so these
                ' writes clear the kozuke tag, marker and text cells. The kozuke tag is what
                ' fncGetRowKind reads to tell shn_koduke from shn.
                spdList.subSetCellText(prm_intRow, e_col_no.kozuke, strHitori, Nothing, 0, 99, 99, Nothing, Nothing, "", False, e_alm_hzn.none)

                spdList.subSetText(prm_intRow, e_col_no.k_h_bun, strHitori_bun)
                spdList.subSetText(prm_intRow, e_col_no.k_naiyo, strKodukeNaiyo)
                spdList.subSetText(prm_intRow, e_col_no.k_tanka, strKodukeTanka)
                ' Recomputes the first unit set's g column (start + 2) with the netusonn flag read
                ' before the edit.
                subSetHitori_g(prm_intRow, pro_intHitoriColStart(0) + 2, decKodukeTanka, blnIdolEditFlg, True)
                subSetKodukeUpdFlg(prm_intRow, strKodukeUpdFlg)
                subSetUseNhnVol(prm_intRow, strKodukeUseVol, strKodukeNhnVol)

                ' Totals are recomputed only after all of the row's cells have been written.
                subOvrTtlSet(False)

                ' The "1" in the no column's tag marks the row as changed, as the other handlers
                ' do. The undo step is recorded only after every write.
                spdList.subSetTag(prm_intRow, e_col_no.no, "1")
                spdList.subAddUndoSeq(False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Runs after selection, cancel, early Exit Sub and errors alike, returning focus to
            ' the owner form and the grid line.
            pro_owner_form.Focus()
            spdList.subSetFocusLine(True, 2)
        End Try
    End Sub

    ''' <summary>
    ''' 指定行の使用量・使用単位の値を設定
    ''' </summary>
    ''' <param name="prm_intRow">行index</param>
    ''' <param name="prm_koduke_use_vol">使用量の値</param>
    ''' <param name="prm_koduke_nhn_vol">使用単位の値</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetUseNhnVol(ByVal prm_intRow As Integer, _
                                              ByVal prm_koduke_use_vol As String, _
                                              ByVal prm_koduke_nhn_vol As String)
        ' Recalculates the usage amount only when the first use column exists (index above 0) and
        ' pro_blnUseRyoCalc is on, and then marks the row changed.
        Try
            If pro_intUseColStart(0) > 0 AndAlso _
               pro_blnUseRyoCalc = True Then
                Call subSetUseRyoKoduke(prm_intRow, pro_intUseColStart(0), "")
                spdList.subSetTag(prm_intRow, e_col_no.no, "1")
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Derives the row kind from cell contents. A non-empty s_tani_kanzan text gives shn, or
    ''' shn_koduke if the kozuke tag is non-empty. Otherwise a non-empty ryo_no text gives ryo, and
    ''' anything else gives blank. Callers compare the result against sgr with &lt; and &gt;=, so
    ''' the enum's order matters.
    ''' </summary>
    Public Overridable Function fncGetRowKind(ByVal prm_row_no) As e_kon_row_kind
        ' blank is the result for rows that match neither test. Exceptions are rethrown, not
        ' turned into blank.
        fncGetRowKind = e_kon_row_kind.blank
        Try
            Dim strKeyCd As String

            strKeyCd = ""
            strKeyCd = spdList.fncGetText(prm_row_no, e_col_no.s_tani_kanzan, True)
            'NOTE ST 2014/10/03 下付けアイコン行判定 -------------------------------->>
            If strKeyCd.Length > 0 Then
                ' This tag is set to the kozuke kind by subBtnClickKoduke and cleared by
                ' subSetHitoriInit.
                strKeyCd = spdList.fncGetTag(prm_row_no, e_col_no.kozuke)
                If IsNothing(strKeyCd) OrElse strKeyCd.Length = 0 Then
                    fncGetRowKind = e_kon_row_kind.shn
                Else
                    fncGetRowKind = e_kon_row_kind.shn_koduke
                End If
            ElseIf e_col_no.ryo_no > 0 Then
                'NOTE ED 2014/10/03 下付けアイコン行判定 -------------------------------<<
                strKeyCd = spdList.fncGetText(prm_row_no, e_col_no.ryo_no, True)
                If strKeyCd.Length > 0 Then fncGetRowKind = e_kon_row_kind.ryo
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 新規時に一人前小付け行を初期化する
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetHitoriInit(ByVal prm_intRow As Integer)
        ' Resets a row to having no kozuke: zeroes and reselects the per-person and usage values
        ' for each of pro_TaniCnt unit sets, then clears the kozuke cells and tag.
        Dim intWriteCol As Integer
        Dim strUseTaniName As String
        '3列単位対応
        Dim strUseTaniCd As String
        Dim strUseTaniList() As String

        Try
            '一人前列の値を初期化
            strUseTaniName = If(pro_UseColCnt = 0, "", Me.fncGetUseTaniName(prm_intRow, 1))
            For intRyoCnt As Integer = 0 To pro_TaniCnt - 1
                ' Each unit set's g column sits two columns after that set's per-person start
                ' column.
                intWriteCol = pro_intHitoriColStart(intRyoCnt) + 2

                '一人前小付け行の単位分のg/kcalの一人前を初期化
                spdList.subSetValue(prm_intRow, pro_intHitoriColStart(intRyoCnt) + 2, 0)

                ' eiyoka_hitori and the columns from eiyoka_start up to pro_EiyokaCnt - 1 after it
                ' do not depend on the unit set, so each loop pass writes the same zeros. With
                ' pro_EiyokaCnt 0 the inner loop does nothing.
                spdList.subSetValue(prm_intRow, e_col_no.eiyoka_hitori, 0)

                '一人前小付け行の栄養化分すべてを初期化
                For Eiy_cnt As Integer = 0 To pro_EiyokaCnt - 1
                    spdList.subSetValue(prm_intRow, e_col_no.eiyoka_start + Eiy_cnt, 0)
                Next

                ' 2013/08/23 キャンセル時に栄養化の数値が初期化されない不具合改良 ----------------------- start
                '一人前小付け行の単位選択
                subHitoriTaniSelect(prm_intRow, pro_intHitoriColStart(intRyoCnt) + 1, 0, "", "0", False, True)
                ' 2013/08/23 キャンセル時に栄養化の数値が初期化されない不具合改良 ----------------------- end

                'ロックする
                spdList.subSetLock(prm_intRow, intWriteCol, prm_intRow, intWriteCol, False, Nothing, Nothing)

                '一人前小付け行の使用量初期化
                If pro_UseColCnt > 0 Then
                    strUseTaniName = Me.fncGetUseTaniName(prm_intRow, 1)


                    intWriteCol = pro_intUseColStart(intRyoCnt)

                    '一人前小付け行の使用量の単位分すべてを初期化
                    spdList.subSetValue(prm_intRow, intWriteCol, 0)
                    ' The usage column is zeroed and its lock state applied with black text before
                    ' its unit is reselected.
                    spdList.subSetLock(prm_intRow, intWriteCol, prm_intRow, intWriteCol, False, Color.Black, Nothing)

                    '一人前小付け行の使用単位選択
                    strUseTaniCd = spdList.fncGetText(prm_intRow, e_col_no.s_tani_tanka, True)
                    ' Only the first tab-separated entry is used as the unit code, so "A\tB" gives
                    ' "A", and an empty text gives "".
                    strUseTaniList = strUseTaniCd.Split(vbTab)
                    strUseTaniCd = strUseTaniList(0)

                    Call subYtiUseTaniSelect(prm_intRow, intWriteCol + 1, 1, strUseTaniName, strUseTaniCd)

                    'ロックする
                    spdList.subSetCellText(prm_intRow, intWriteCol + 1, Nothing, Color.Black, 0, 99, 99, Nothing, Nothing, "", True, e_alm_hzn.none)
                End If
            Next

            'ラスト、一人前列の入り数の消去
            If e_col_no.tanka > 0 Then spdList.subSetLock(prm_intRow, e_col_no.tanka, prm_intRow, e_col_no.tanka, False, Nothing, Nothing)

            '小付け行をクリアする
            spdList.subSetTag(prm_intRow, e_col_no.kozuke, Nothing)
            ' With the kozuke tag cleared, fncGetRowKind returns shn again for a row whose
            ' s_tani_kanzan text is non-empty.
            spdList.subSetCellText(prm_intRow, e_col_no.kozuke, "", Nothing, 0, 99, 99, Nothing, Nothing, "", False, e_alm_hzn.none)
            spdList.subSetText(prm_intRow, e_col_no.k_h_bun, Nothing)
            spdList.subSetText(prm_intRow, e_col_no.k_naiyo, Nothing)
            spdList.subSetText(prm_intRow, e_col_no.k_tanka, Nothing)
            spdList.subSetTag(prm_intRow, e_col_no.k_naiyo, Nothing)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "スプレッドイベント処理"

    ''' <summary>
    ''' Dispatches a left click by column. Icon columns are validated first, the unit popup is
    ''' hidden, and then the column decides which list, icon or unit handler runs.
    ''' </summary>
    Protected Overridable Sub subEvtCellClick( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer, _
            Optional ByRef prm_cancel As Boolean = False)

        Dim intKeyCol As Integer
        Dim eGyouKnd As e_kon_row_kind
        Dim blcanl As Boolean

        Dim Point_Spread As Point
        Dim Point_Tani As Point


        Try

            intKeyCol = prm_intCol
            '名称系
            eGyouKnd = Me.fncGetRowKind(prm_intRow)

            ' Clicking an icon column runs spdList_Validating before the click is handled.
            Select Case prm_intCol
                Case e_col_no.shn_ico, e_col_no.ryo_ico
                    Call spdList_Validating(False)
            End Select

            ' The unit popup is hidden on every click. Only the unit cases below can show it again
            ' through subCellClickTani.
            spdTani.Visible = False
            Select Case intKeyCol
                ' The icon handler works on a copy of the cancel flag. If it cancels, the active
                ' cell moves to the first g column and the cancel is passed back through the ByRef
                ' prm_cancel.
                Case e_col_no.shn_ico
                    If eGyouKnd <> e_kon_row_kind.ryo Then
                        blcanl = prm_cancel
                        Call subCellClickShnIco(prm_intRow, prm_intCol, blcanl, False)
                        If blcanl = True Then
                            spdList.subSetActiveCell(prm_intRow, pro_intHitoriColStart(0) + 2, e_focus_set.fcs_none)
                            prm_cancel = blcanl
                        End If
                    End If
                Case e_col_no.cut_name
                    ' The list columns open a window only for rows of kind sgr or above.
                    If eGyouKnd >= e_kon_row_kind.sgr Then
                        subCellClickList(prm_intRow, prm_intCol, e_gmn_prt_no.g_kirikata)
                    End If
                Case e_col_no.gyo_name
                    If eGyouKnd >= e_kon_row_kind.sgr Then
                        subCellClickList(prm_intRow, prm_intCol, e_gmn_prt_no.g_gyousha)
                    End If
                ' The case values are computed at run time and checked in order, so the first
                ' match wins if a per-person unit column coincides with a later column.
                ' pro_intHitoriColStart needs at least five entries, otherwise indexing throws and
                ' the exception is wrapped below.
                Case pro_intHitoriColStart(0) + 1, pro_intHitoriColStart(1) + 1, pro_intHitoriColStart(2) + 1, pro_intHitoriColStart(3) + 1, pro_intHitoriColStart(4) + 1
                    '単位系
                    If eGyouKnd = e_kon_row_kind.shn Then
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ START
                        If pro_kon_edit_mode = e_kon_edit_mode.ryo Then
                            ' In ryo mode the frozen columns are set to 0 while the popup is open.
                            ' They are set back to kozuke only if subCellClickTani returns
                            ' normally.
                            spdList.subSetFrozonCol(0)
                        End If
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ END

                        '小付けがある時ポップアップ用の座標
                        Point_Spread = spdList.Location
                        ' The popup is positioned from a copy of the grid's location.
                        Point_Tani = New Point(Point_Spread.X, Point_Spread.Y)
                        ' True selects the per-person unit columns, while the use-column case
                        ' below passes False to the same handler.
                        Call subCellClickTani(prm_intRow, prm_intCol, Point_Tani, True, 0)

                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ START
                        If pro_kon_edit_mode = e_kon_edit_mode.ryo Then
                            spdList.subSetFrozonCol(e_col_no.kozuke)
                        End If
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ END
                    Else
                        spdTani.Visible = False
                    End If

                ' Same flow for the usage unit columns, again relying on five entries in
                ' pro_intUseColStart.
                Case pro_intUseColStart(0) + 1, pro_intUseColStart(1) + 1, pro_intUseColStart(2) + 1, pro_intUseColStart(3) + 1, pro_intUseColStart(4) + 1
                    '単位系
                    If eGyouKnd = e_kon_row_kind.shn Then
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ START
                        If pro_kon_edit_mode = e_kon_edit_mode.ryo Then
                            spdList.subSetFrozonCol(0)
                        End If
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ END

                        '小付けがある時ポップアップ用の座標
                        Point_Spread = spdList.Location
                        Point_Tani = New Point(Point_Spread.X, Point_Spread.Y)
                        Call subCellClickTani(prm_intRow, prm_intCol, Point_Tani, False, 0)

                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ START
                        If pro_kon_edit_mode = e_kon_edit_mode.ryo Then
                            spdList.subSetFrozonCol(e_col_no.kozuke)
                        End If
                        'ADD 2013/06/11 一人前小付け行実装 ------------------------------------------------ END
                    Else
                        spdTani.Visible = False
                    End If
                Case Else


            End Select

            Exit Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' A right click clears the cut or vendor choice on rows of kind sgr or above and records an
    ''' edit and an undo step.
    ''' </summary>
    Protected Overridable Sub subEvtRightCellClick(ByVal prm_row As Integer, ByVal prm_col As Integer)
        Dim eGyouKnd As e_kon_row_kind

        Try
            eGyouKnd = Me.fncGetRowKind(prm_row)

            Select Case prm_col
                Case e_col_no.shn_ico, e_col_no.ryo_ico
                    Call spdList_Validating(False)
            End Select

            spdTani.Visible = False

            ' Rows below sgr stop here after the popup is hidden, so no edit flag or undo step is
            ' recorded.
            If eGyouKnd < e_kon_row_kind.sgr Then Exit Sub

            Select Case prm_col
                Case e_col_no.cut_name, e_col_no.gyo_name
                    ' The stored value sits in the column just left of the name column, and both
                    ' are cleared together.
                    spdList.subSetValue(prm_row, prm_col - 1, Nothing)
                    spdList.subSetText(prm_row, prm_col, "")
            End Select

            Select Case prm_col
                ' Only gyo_name sets the changed tag. A cut_name clear does not set it.
                Case e_col_no.gyo_name
                    'バックアップフラグON()
                    spdList.subSetTag(prm_row, e_col_no.no, "1")
            End Select

            ' For any clicked column on rows of sgr or above, the edit flag is set and an undo
            ' step recorded, even when nothing was cleared.
            pub_blnEditFlg = True
            spdList.subAddUndoSeq(False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Handles button and check cells. On rows of sgr or above, kozuke opens the kozuke form and
    ''' netusonn recomputes the per-person values. On other rows a netusonn check is reset to False.
    ''' </summary>
    Protected Overridable Sub subEvtButtonClicked( _
                ByVal prm_intRow As Integer, _
                ByVal prm_intCol As Integer, _
                ByVal prm_btn_kind As e_spd_cell_type, ByVal prm_on As Boolean)
        Dim intKeyCol As Integer
        Dim eGyouKnd As e_kon_row_kind
        Dim strKodukeName As String
        Dim decHitori_g As Decimal

        Try

            intKeyCol = prm_intCol

            eGyouKnd = Me.fncGetRowKind(prm_intRow)

            '名称系
            If eGyouKnd >= e_kon_row_kind.sgr Then
                Select Case intKeyCol
                    Case e_col_no.kozuke
                        '小付けが押される場合
                        strKodukeName = spdList.fncGetCellText(prm_intRow, prm_intCol, True)
                        ' The sisetu number is always 0 from here. The kozuke text read above is
                        ' passed again as the registered name.
                        Call subBtnClickKoduke(prm_intRow, prm_intCol, spdList.fncGetCellText(prm_intRow, prm_intCol, True), 0)

                    Case e_col_no.netusonn
                        '一人前小付け行　加熱ロス状態切り替え

                        decHitori_g = CDec(spdList.fncGetValue(prm_intRow, pro_intHitoriColStart(0) + 2, True))
                        ' prm_on is the check's new state, passed as the loss flag for the
                        ' eiyoka_hitori recalculation.
                        subSetHitori_g(prm_intRow, e_col_no.eiyoka_hitori, decHitori_g, prm_on, True)

                        pub_blnEditFlg = True
                        spdList.subAddUndoSeq(False)
                End Select
            Else
                Select Case intKeyCol
                    Case e_col_no.netusonn
                        ' Rows below sgr cannot keep netusonn checked, because the clicked cell is
                        ' immediately set back to False.
                        spdList.subSetValue(prm_intRow, prm_intCol, False)
                End Select
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' スプレッドのイベント処理
    ''' </summary>
    ''' <param name="prm_intRow">行index</param>
    ''' <param name="prm_intCol">列index</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subEvtEditModeStarting(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
        ' Before a cell enters edit mode, applies a value limit by column group. Per-person start
        ' columns get 9.99, g columns and eiyoka_hitori get 999.99, and usage columns get 9999.99.
        ' Other columns are left as they are, and the first matching case wins where indexes
        ' coincide.
        Try
            Select Case prm_intCol
                Case pro_intHitoriColStart(0), pro_intHitoriColStart(1), pro_intHitoriColStart(2), pro_intHitoriColStart(3), pro_intHitoriColStart(4)
                    spdList.subSetKeta(prm_intRow, prm_intCol, 9.99, 0)

                Case pro_intHitoriColStart(0) + 2, pro_intHitoriColStart(1) + 2, pro_intHitoriColStart(2) + 2, pro_intHitoriColStart(3) + 2, pro_intHitoriColStart(4) + 2, e_col_no.eiyoka_hitori
                    spdList.subSetKeta(prm_intRow, prm_intCol, 999.99, 0)

                Case pro_intUseColStart(0), pro_intUseColStart(1), pro_intUseColStart(2), pro_intUseColStart(3), pro_intUseColStart(4)
                    spdList.subSetKeta(prm_intRow, prm_intCol, 9999.99, 0)
                Case Else

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

End Class
