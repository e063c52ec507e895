' Shows the rows for one draft number, time division, meal type and branch in a spread, one list
' row per menu with its dishes in the columns to the right. subOvrInitSet builds columns that
' match e_col, choosing a date or year-month heading from pro_ListMode. subOvrRead queries through
' the overridable fncOvrGetDataTable, folds consecutive result rows into list rows, and scrolls to
' the first menu at or after the key's month. Changing the branch combo reruns subOvrRead unless
' pro_blnExecFlg is set.
Imports FarPoint.Win.Spread.CellType

Public Class frmBaseListSelGen
    Inherits ComCalLib.frmBaseListSelOrg


    ''' <summary>
    ''' Column indexes in the list. Dishes start at ryori and each takes the next column to the
    ''' right. ryori + max_ryo_cnt columns are allocated when the list is filled.
    ''' </summary>
    Protected Enum e_col As Integer
        ''' <summary>
        ''' This must match the order of columns in subOvrInitSet: key, date, No, meal type and time
        ''' take columns 0 to 4.
        ''' </summary>
        key = 0
        kon_day = 1         '献立日
        no = 2              '番号
        shokusyu = 3        '食種
        timeKbn = 4         '時間区分

        ryori = 5           '料理
        cnt_ryori = 12
        max_col_no = 16
    End Enum

    Private pri_strGmnNm As String = "献立原案一覧"
    ''' <summary>
    ''' The default is none; gen_date switches the headings and subOvrRead to per-day dates, and any
    ''' other value uses year-month.
    ''' </summary>
    Protected pro_ListMode As clsEnum.e_list_mode = clsEnum.e_list_mode.none
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm '画面名称
        pro_intDispRowCnt = 12

    End Sub


    Private Sub uscSerch_Changed() Handles uscEdaCmb.evtSelectedIndexChanged
        If pro_blnExecFlg = True Then
            '初期処理中は処理を行なわない
            Exit Sub
        End If
        subOvrRead()
    End Sub

    ''' <summary>
    ''' 初期設定（設定クラスでオーバーライド可能）
    ''' </summary>
    Protected Overrides Sub subOvrInitSet()
        Try

            Dim lcCol As Integer
            uscEdaCmb.subSetInit(pro_srtPrmkey, _
                               pro_srtPrmkey.eda)

            With spdList
                '行列モードの設定
                .subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True)
                'キー項目
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 50)
                ' Date mode shows a wide day column and a narrow No column, and other modes a
                ' year-month column, so the heading agrees with what subOvrRead writes to
                ' e_col.kon_day.
                If pro_ListMode = clsEnum.e_list_mode.gen_date Then
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "展　開　日", 170, True, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 25)
                Else
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "献立年月", 120, True, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 50, True, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                End If

                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食種", 40, True, False, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "時間", 40, True, False, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                ' There is one dish column per max_ryo_cnt; for example, 7 gives columns 5 to 11,
                ' which matches the e_col.ryori + max_ryo_cnt columns allocated in subOvrRead.
                For lcCol = 1 To pro_srtPrmkey.sys_inf.max_ryo_cnt
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                                "料理" + lcCol.ToString, 100, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, True, System.Windows.Forms.ImeMode.On)
                Next
            End With

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' データ読込処理（設定クラスでオーバーライド可能）
    ''' </summary>
    Protected Overrides Sub subOvrRead()

        Dim lcclsDate As clsDate
        Dim lcDT As DataTable


        Dim lcSelectedIndex As Integer
        Try
            lcclsDate = New clsDate
            Dim lcKey1 As String
            Dim lcKey2 As String
            Dim lcRow As Integer = -1
            Dim lcCol As Integer = -1
            Dim wkTimeBlock() As String = Nothing
            Dim wkRyo As String = ""
            Dim lcHenk As String
            Dim lcRee As Boolean
            Dim lcWhere As String

            lcKey1 = ""
            lcSelectedIndex = -1
            lcWhere = "T_献立基本料理.献立原案番号 = {0} " + System.Environment.NewLine
            lcWhere += "AND T_献立基本料理.時間区分 = {1} " + System.Environment.NewLine
            lcWhere += "AND T_献立基本料理.食種区分 = {2} " + System.Environment.NewLine
            lcWhere += "AND T_献立基本料理.献立枝番 = {3} "
            ' The key's draft number, time division and meal type fill the placeholders, along
            ' with the branch chosen in the combo, so rereading after a combo change narrows the
            ' list to that branch.
            lcWhere = String.Format(lcWhere, pro_srtPrmkey.kon_gen_no, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue)

            lcDT = fncOvrGetDataTable(lcWhere)
            Using lcDT
                With lcDT
                    lcRow = -1
                    lcCol = -1
                    wkTimeBlock = Nothing
                    wkRyo = ""
                    ' The table's row count is only an upper bound, because several table rows can
                    ' fold into one list row; subSetRowCnt trims the surplus after the loop.
                    spdList.subSetListDataInit(.Rows.Count, e_col.ryori + pro_srtPrmkey.sys_inf.max_ryo_cnt, 2, 0, 0)
                    For lcTRow As Integer = 0 To .Rows.Count - 1
                        ' These six tab-joined fields identify one menu, and consecutive rows with
                        ' the same key are its dishes, so each menu's rows must come back next to
                        ' each other.
                        lcKey2 = .Rows(lcTRow)("献立原案番号").ToString
                        lcKey2 += vbTab + .Rows(lcTRow)("献立年月").ToString
                        lcKey2 += vbTab + .Rows(lcTRow)("時間区分").ToString
                        lcKey2 += vbTab + .Rows(lcTRow)("食種区分").ToString
                        lcKey2 += vbTab + .Rows(lcTRow)("献立枝番").ToString
                        lcKey2 += vbTab + .Rows(lcTRow)("献立番号").ToString

                        ' A new key starts a list row and resets the dish column; for example,
                        ' keys A, A, B give row 0 with dishes in columns 5 and 6, and row 1 with a
                        ' dish in column 5.
                        If lcKey2 <> lcKey1 Then
                            lcKey1 = lcKey2
                            lcRow += 1
                            lcCol = e_col.ryori
                            spdList.subSetValue(lcRow, e_col.key, lcKey2)

                            If pro_ListMode = clsEnum.e_list_mode.gen_date Then
                                lcHenk = .Rows(lcTRow)("献立日").ToString

                                ' This picks only the first row whose six-character year-month is
                                ' not before the start of kon_day; for digit strings of equal
                                ' length, the string comparison follows numeric order.
                                lcRee = If(lcSelectedIndex = -1 AndAlso pro_srtPrmkey.kon_day.Substring(0, 6) <= lcHenk.Substring(0, 6), True, False)

                                If lcRee = True Then '今月以降の初めて
                                    lcSelectedIndex = lcRow
                                End If

                                ' The raw value has already been compared, so the display text can
                                ' be replaced with the era date plus the weekday in brackets.
                                lcHenk = lcclsDate.fncGetWareki(lcHenk, clsEnum.e_ymd_kind.gmd, True) + lcclsDate.fncGetYoubiName(lcHenk, clsEnum.e_week_fmt.kakko)
                                spdList.subSetValue(lcRow, e_col.kon_day, lcHenk)
                            Else
                                lcHenk = .Rows(lcTRow)("献立年月").ToString
                                ' Year-month mode compares the whole 献立年月 value against the key's
                                ' month.
                                lcRee = If(lcSelectedIndex = -1 AndAlso pro_srtPrmkey.kon_day.Substring(0, 6) <= lcHenk, True, False)

                                If lcRee = True Then '今月以降の初めて
                                    lcSelectedIndex = lcRow
                                End If

                                lcHenk = lcclsDate.fncGetWareki(lcHenk, clsEnum.e_ymd_kind.gm, True)
                                spdList.subSetValue(lcRow, e_col.kon_day, lcHenk)
                            End If

                            spdList.subSetValue(lcRow, e_col.no, .Rows(lcTRow)("献立番号").ToString)
                        Else
                            lcCol = lcCol + 1
                        End If

                        ' The dish name is split by fncGetNewLineText with 12 and rejoined with
                        ' line breaks, with none before the first piece, so the name wraps inside
                        ' the cell.
                        wkTimeBlock = pro_clsCom.fncGetNewLineText(.Rows(lcTRow)("料理名").ToString, 12)
                        wkRyo = ""
                        For lcLineCol As Integer = 0 To wkTimeBlock.Length - 1
                            wkRyo += If(lcLineCol = 0, "", Environment.NewLine) + wkTimeBlock(lcLineCol)
                        Next

                        spdList.subSetValue(lcRow, lcCol, wkRyo)
                    Next

                    ' lcRow is the last used index, so an empty result gives -1, a row count of 0
                    ' and the label 0件.
                    spdList.subSetRowCnt(lcRow + 1)

                    lblCnt.Text = spdList.Prp_RowCnt.ToString & "件"
                End With
            End Using

            ' This receives -1 when no row passed the month test.
            subSetListTopRow(lcSelectedIndex)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        Finally
            ' This runs on failure too, so the spread's exec flag is cleared even when reading
            ' throws.
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' データテーブルを取得する
    ''' </summary>
    Protected Overridable Function fncOvrGetDataTable(ByVal prm_strWhere As String) As DataTable
        Try
            ' This is overridable so that a derived form can change the source; the where text is
            ' passed on unchanged.
            fncOvrGetDataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_gen9, "", prm_strWhere, "T_献立基本料理")


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

End Class
