''' <summary>
''' Lets users edit the display color of allergy items and saves it back to M_アレルギー項目. subOvrRead
''' loads the rows whose 表示フラグ is 1. The row whose code equals clsShard.pub_AlrFukusuCd goes onto
''' btnTyoufukuColorSet, and every other row fills the three-column spdList grid. A color is picked
''' through a ColorDialog by clicking the color column or the button, and Delete resets it to white.
''' Each change stores a "#RRGGBB" string in the cell or the button Tag and sets pro_blnEditFlg.
''' subOvrUpdateMain checks and confirms, then subOvrUpdate writes one UPDATE per grid row plus one
''' for the button's code, rereads the data and closes the form.
''' </summary>
Public Class frmBaseAllergyColorSet

    ''' <summary>
    ''' Screen name given to pro_strGmnNm, which every error display and the confirmation message
    ''' below receive.
    ''' </summary>
    Protected pri_strGmnNm As String

    ''' <summary>
    ''' Grid column indexes; subOvrInitBefore must add the columns in this same order (key 0, name
    ''' 1, _color 2), or reads and writes land in the wrong column.
    ''' </summary>
    Protected Enum e_col_no As Integer
        key = 0
        name
        _color
    End Enum

    Public Sub New()
        pri_strGmnNm = "アレルギー項目色設定"
        InitializeComponent()
        '画面名称プロパティの設定
        Me.pro_strGmnNm = pri_strGmnNm
        Me.subGmnNmSet(Me.pro_strGmnNm, False)
    End Sub

    ''' <summary>
    ''' Only the color column reacts to a click; clicks on the key or name columns fall through the
    ''' Select Case with no effect.
    ''' </summary>
    Private Sub spdList_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        Select Case prm_intCol
            Case e_col_no._color
                ' Makes the clicked cell active before the dialog opens, so the active-cell
                ' lookups in spdList_evtKeyDown point at this row.
                spdList.subSetActiveCell(prm_intRow, prm_intCol, clsEnum.e_focus_set.fcs_next)

                Dim clrDlg As ColorDialog = fncGetSelectColorCode()
                'ｷｬﾝｾﾙされた場合
                If IsNothing(clrDlg) Then
                    Exit Sub
                End If

                ' Each channel becomes two uppercase hex digits and alpha is dropped, e.g. R=255,
                ' G=128, B=0 gives "#FF8000"; subOvrRead parses this form back with
                ' ColorTranslator.FromHtml.
                Dim strColorHtml As String = String.Format("#{0:X2}{1:X2}{2:X2}", clrDlg.Color.R, clrDlg.Color.G, clrDlg.Color.B)

                ' The same color is passed twice and the hex string goes in the position that
                ' subOvrRead also fills from 表示色; subOvrUpdate reads this column through
                ' fncGetTag, so this string is the value that gets saved.
                spdList.subSetCellText(prm_intRow, e_col_no._color, , , 0, , , clrDlg.Color, clrDlg.Color, strColorHtml, True)

                ' Marks an unsaved change; subOvrRead and subOvrUpdateMain clear it again.
                Me.pro_blnEditFlg = True
        End Select
    End Sub

    ''' <summary>
    ''' The button holds the color of the pub_AlrFukusuCd row, which is kept out of the grid; its
    ''' Tag is what subOvrUpdate writes for that code.
    ''' </summary>
    Private Sub btnTyoufukuColorSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTyoufukuColorSet.Click
        Try
            Dim clrDlg As ColorDialog = fncGetSelectColorCode()
            'ｷｬﾝｾﾙされた場合
            If IsNothing(clrDlg) Then
                Exit Sub
            End If

            Dim strColorHtml As String = String.Format("#{0:X2}{1:X2}{2:X2}", clrDlg.Color.R, clrDlg.Color.G, clrDlg.Color.B)

            Me.btnTyoufukuColorSet.BackColor = clrDlg.Color
            Me.btnTyoufukuColorSet.Prp_GrdEndColor = clrDlg.Color
            ' Tag keeps the hex text because subOvrUpdate builds the SQL from CStr(Tag), not from
            ' BackColor.
            Me.btnTyoufukuColorSet.Tag = strColorHtml

            Me.pro_blnEditFlg = True

        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries its class and method names, so it is shown with its
            ' own details.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            ' Any other exception is wrapped with this method's names so the same display routine
            ' can show it, with "なし" in the last argument.
            Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            ex2.subErrMsgDisp(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnTyoufukuColorSet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnTyoufukuColorSet.KeyDown
        Try
            ' Delete resets the button to white and stores pub_white_color_code in Tag, so the
            ' next save writes that code for pub_AlrFukusuCd.
            If e.KeyCode = Keys.Delete Then
                Me.btnTyoufukuColorSet.BackColor = Color.White
                Me.btnTyoufukuColorSet.Prp_GrdEndColor = Color.White
                Me.btnTyoufukuColorSet.Tag = clsShard.pub_white_color_code

                Me.pro_blnEditFlg = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            ex2.subErrMsgDisp(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub spdList_evtKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyDown
        If e.Control AndAlso e.KeyCode = Keys.Q Then
        ElseIf e.KeyCode = Keys.Delete Then
            Try
                Dim iColIdx As Integer = Me.spdList.fncGetActiveColIndex
                ' Delete only acts while the active cell is in the color column; in other columns
                ' it does nothing here.
                If iColIdx = e_col_no._color Then
                    Dim iRowIdx As Integer = Me.spdList.fncGetActiveRowIndex
                    ' The reset mirrors the click path: White for both colors and
                    ' pub_white_color_code as the saved value.
                    Me.spdList.subSetCellText(iRowIdx, e_col_no._color, Nothing, Nothing, 0, , , Color.White, Color.White, clsShard.pub_white_color_code, True)

                    Me.pro_blnEditFlg = True
                End If

            Catch ex As clsShard.ThrowException
                ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
            Catch ex As Exception
                Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
                ex2.subErrMsgDisp(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
            Finally
                ' Runs on success and on failure alike, so subSetExecFlg is always left False
                ' after a Delete.
                Me.spdList.subSetExecFlg(False)
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Configures the grid, adds the key, name and color columns in e_col_no order, then loads the
    ''' data and activates the first color cell.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            Me.spdList.subSetInit(clsEnum.e_spd_op_mode.cell_single_select, False, 0, True, False, -1, -1, -1.0!, -1, 20.0!, _
                                  True, True, True, Nothing, False, True, -1, True, False, True, _
                                  True, False, 0, True, False, False, False)

            Me.spdList.subSetScrollvarAlways(False, True)

            'ｷｰ項目情報設定
            Me.spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25.0, True, False, Nothing, _
                                       clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, _
                                       0, 100.0, 0.0, False, 1D, "0")

            Me.spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 194.0, True, True, Nothing, _
                                     clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, _
                                     20, False, False, ImeMode.On)

            Me.spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "色設定", 60.0, True, True, Nothing, _
                                     clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, _
                                     100, False, False, ImeMode.On)

            ' Must come after the columns are added, because subOvrRead writes into the column
            ' indexes from e_col_no.
            Me.subOvrReadMain(True)

            Me.spdList.subSetActiveCell(0, e_col_no._color, clsEnum.e_focus_set.fcs_first)

        Catch ex As clsShard.ThrowException
            ' Records this class and method on the exception through subAddKeiro and rethrows,
            ' leaving display to the caller; other exceptions are wrapped the same way.
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    Protected Overrides Sub subOvrMenuSelect(ByVal toolkind As clsEnum.e_tool_menu_kind, ByVal blnMsg As Boolean, ByVal strMenuId As String)
        Try

            ' Commits a cell still being edited before the base menu handling runs, so an
            ' in-progress edit is part of the action.
            If Me.spdList.fncGetEditMode() Then
                Me.spdList.Focus()
                Me.spdList.subSetCellEditing(False, True)
            End If

            '親クラス内の処理を呼び出し
            MyBase.subOvrMenuSelect(toolkind, blnMsg, strMenuId)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    Protected Overrides Sub subOvrRead()
        Try
            ' Only rows with 表示フラグ=1 are read; Using disposes the table once the grid and button
            ' are filled.
            Using odt As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, , "表示フラグ=1")
                ' A separate grid index is kept because the pub_AlrFukusuCd row is skipped; if
                ' table row 2 is that row, table row 3 goes into grid row 2.
                Dim intListRowIdx As Integer = 0
                Dim clrColor As Color = Nothing
                Me.spdList.subSetListDataInit(odt.Rows.Count - 1)
                For intRowIdx As Integer = 0 To odt.Rows.Count - 1
                    Dim dr As DataRow = odt.Rows(intRowIdx)
                    ' 表示色 must be a string FromHtml can parse, such as "#FF8000"; a bad value
                    ' throws and is wrapped below.
                    clrColor = Drawing.ColorTranslator.FromHtml(dr("表示色"))

                    If dr("アレルギー項目コード") = clsShard.pub_AlrFukusuCd Then
                        Me.btnTyoufukuColorSet.BackColor = clrColor
                        Me.btnTyoufukuColorSet.Prp_GrdEndColor = clrColor
                        Me.btnTyoufukuColorSet.Tag = dr("表示色")
                    Else

                        Me.spdList.subSetText(intListRowIdx, e_col_no.key, dr("アレルギー項目コード"))
                        ' The code is right-aligned to three characters before the name, e.g. code
                        ' 7 shows as "  7：" followed by アレルギー項目名.
                        Me.spdList.subSetText(intListRowIdx, e_col_no.name, dr("アレルギー項目コード").ToString.PadLeft(3, " "c) & "：" & dr("アレルギー項目名"))
                        Me.spdList.subSetCellText(intListRowIdx, e_col_no._color, , , 0, , , clrColor, clrColor, dr("表示色"), True)

                        intListRowIdx += 1
                    End If
                Next
            End Using

            ' The screen now matches the database, so no unsaved change is flagged.
            Me.pro_blnEditFlg = False

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        Finally
            Me.spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' Order is subOvrUpdateBefore, then fncOvrUpdErrChk, then the optional confirmation, then
    ''' subOvrUpdate. A failed check returns with prm_ret_err_chk False; a No answer returns with it
    ''' True and the edit flags left set.
    ''' </summary>
    Protected Overrides Sub subOvrUpdateMain(Optional ByVal blnMsg As Boolean = True, Optional ByRef prm_ret_err_chk As Boolean = True)
        Try
            Call subOvrUpdateBefore()
            prm_ret_err_chk = fncOvrUpdErrChk()
            If prm_ret_err_chk = False Then
                Exit Sub
            End If

            If blnMsg = True Then
                If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "反映します。よろしいですか？", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If

            ' pro_blnExecFlg and the wait cursor stay set only while subOvrUpdate runs; Finally
            ' resets both even if it throws.
            Me.pro_blnExecFlg = True
            Me.Cursor = Cursors.WaitCursor

            Call subOvrUpdate()

            ' Edit flags are cleared only when subOvrUpdate returns without an exception.
            Me.pro_blnEditFlg = False
            Me.pro_blnEditFlg_2 = False

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        Finally
            Me.pro_blnExecFlg = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Protected Overrides Sub subOvrUpdate()
        Try
            Dim sSql() As String = Nothing
            Dim intCnt As Integer = -1
            ' {0} color, {1} user name and {2} timestamp are quoted, with single quotes doubled
            ' below; {3} is the item code, inserted unquoted.
            Dim strSql As String = "UPDATE M_アレルギー項目 SET 表示色='{0}', 更新ユーザー名='{1}', 更新日付='{2}' WHERE アレルギー項目コード={3}"
            ' One timestamp is taken so every statement in this save carries the same 更新日付.
            Dim strNowDate As String = Me.pro_clsDb.fncGetUpdTime()
            For intRowIdx As Integer = 0 To Me.spdList.Prp_RowCnt - 1
                intCnt += 1
                ' The array grows one slot per statement; with N grid rows it ends with N+1
                ' entries, including the button's statement.
                ReDim Preserve sSql(intCnt)
                sSql(intCnt) = String.Format(strSql, Replace(CStr(Me.spdList.fncGetTag(intRowIdx, e_col_no._color)), "'", "''"), Replace(Me.pro_srtPrmkey.user_nm, "'", "''"), Replace(strNowDate, "'", "''"), Me.spdList.fncGetText(intRowIdx, e_col_no.key, True))
            Next

            intCnt += 1
            ReDim Preserve sSql(intCnt)
            ' The button's color is always appended as a separate statement keyed by
            ' pub_AlrFukusuCd, even when the grid has no rows.
            sSql(intCnt) = String.Format(strSql, Replace(CStr(Me.btnTyoufukuColorSet.Tag), "'", "''"), Replace(Me.pro_srtPrmkey.user_nm, "'", "''"), Replace(strNowDate, "'", "''"), clsShard.pub_AlrFukusuCd.ToString)

            If Not IsNothing(sSql) Then
                ' All statements go to fncDbExec in a single call.
                Me.pro_clsDb.fncDbExec(sSql)
            End If

            ' The saved flag on pro_srtPrmkey is set only after fncDbExec returns without
            ' throwing.
            Me.pro_srtPrmkey.saved = True

            ' Rereads the saved values and clears pro_blnEditFlg before the form is closed.
            Me.subOvrReadMain(True)

            Me.subOvrFormClose()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the cell being edited, so its value is read from the grid rather than left in the
    ''' editor.
    ''' </summary>
    Protected Overrides Sub subOvrListEditModeOff()
        Try
            '変更中のセルの変更を確定する
            Me.spdList.subSetCellEditing(False, True)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the dialog after OK so callers can read its Color, or Nothing after Cancel; it
    ''' starts at Black each time, so the cell's current color is not preselected.
    ''' </summary>
    Private Function fncGetSelectColorCode() As ColorDialog
        Dim oTmp As ColorDialog = Nothing
        Dim clrDlg As ColorDialog = New ColorDialog()

        ' ColorDialogのColorプロパティの初期値を設定
        clrDlg.Color = Color.Black

        ' [作成したカスタムカラー]を有効にする場合 True（既定値） 
        clrDlg.AllowFullOpen = True

        ' 単色以外も選択可能にする場合 False（既定値）
        clrDlg.SolidColorOnly = False

        If clrDlg.ShowDialog() = DialogResult.OK Then
            oTmp = clrDlg
        End If

        Return oTmp
    End Function
End Class
