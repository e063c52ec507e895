' Configures a list-selection screen around a FarPoint Spread grid, choosing columns, titles,
' sizes and the follow-on form by the screen kind held in pro_srtPrmkey.gmn_prt_no.
' subSetGamenInfo runs the setup: it fills pri_FormInfo with the title, data kind, widths, last
' column index and row cap, and adds columns to spdList. subSetData then runs for one read row
' after the base class has filled it, and overwrites the cells for two of the kinds.
' fncGetNextForm returns the edit form name for the same kinds. All three methods branch on the
' same kind value, so adding a kind means revisiting each of them. Errors are rethrown as
' ThrowException with the class and method added to the call path.
Imports FarPoint.Win.Spread
Imports System.Reflection

Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
''' <summary>
''' Only the hooks the base list form calls are overridden here; the grid, chkContinue, pri_FormInfo
''' and the parameter key all come from frmBaseListSelMas.
''' </summary>
Public Class frmHListSelMas
    Inherits frmBaseListSelMas

#Region "プロパティ"

#End Region

    ''' <summary>
    ''' There is no Case Else, so a kind not listed leaves pri_FormInfo unchanged and adds no
    ''' columns to the grid. Columns are appended in order, so key, code and name(s) land at indexes
    ''' 0, 1, 2 (and 3). subSetData relies on that layout.
    ''' </summary>
    Protected Overrides Sub subSetGamenInfo()

        Try
            With spdList

                ' The form width is derived from the list width plus a margin. For example, 240 +
                ' 40 = 280 for most kinds, and 272 + 50 = 322 for contractors.
                Select Case pro_srtPrmkey.gmn_prt_no
                    Case clsEnum.e_gmn_prt_no.g_tokki
                        pri_strGmnNm = "特記事項一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_tokki
                        pri_FormInfo.list_w = 240
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 40
                        ' lastcol_no is the index of the last column added: three columns give 2
                        ' here, and the four-column branches below use 3. subSetData checks it
                        ' before writing column 3.
                        pri_FormInfo.lastcol_no = 2

                        ' data_cnt is also passed after 0 as the final two arguments of both
                        ' number columns, so changing it changes those column settings as well.
                        pri_FormInfo.data_cnt = 100

                        ' This is column 0. subSetData writes the same code into it and into
                        ' column 1.
                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                            clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                            , , , , , Color.Black, _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "特記事項名", 200, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                        ' Contractors, producing areas, food compositions and allergy items set
                        ' chkContinue.Visible in the same way.
                        chkContinue.Visible = pri_blnVisible 'サイズ変更で選択して継続の位置がずれないようにする

                    Case clsEnum.e_gmn_prt_no.g_gyousha
                        pri_strGmnNm = "業者一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_gyousha
                        ' This branch is wider and has a larger margin because it carries a fourth
                        ' column for the short name.
                        pri_FormInfo.list_w = 272
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 50
                        pri_FormInfo.lastcol_no = 3

                        pri_FormInfo.data_cnt = 200

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                                        clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                                        , , , , , Color.Black, _
                                        0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "業者名称", 160, True, True, Nothing, _
                                        clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                        , , , , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)
                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "略称", 72, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                        chkContinue.Visible = pri_blnVisible 'サイズ変更で選択して継続の位置がずれないようにする

                    ' Unlike the other branches, this one never sets chkContinue.Visible, so the
                    ' checkbox keeps whatever visibility it already had.
                    Case clsEnum.e_gmn_prt_no.g_kirikata
                        pri_strGmnNm = "切り方一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_kirikata
                        pri_FormInfo.list_w = 240
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 40
                        pri_FormInfo.lastcol_no = 2

                        pri_FormInfo.data_cnt = 100

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                            clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                            , , , , , Color.Black, _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "切り方名称", 200, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                    Case clsEnum.e_gmn_prt_no.g_sanchi
                        pri_strGmnNm = "産地一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_sanchi
                        pri_FormInfo.list_w = 240
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 40
                        ' Four columns (key, code, name, short name) give a last index of 3.
                        pri_FormInfo.lastcol_no = 3

                        pri_FormInfo.data_cnt = 100

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                            clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                            , , , , , Color.Black, _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "産地名", 140, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)
                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "略称", 60, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                        chkContinue.Visible = pri_blnVisible 'サイズ変更で選択して継続の位置がずれないようにする

                    Case clsEnum.e_gmn_prt_no.g_shnksi
                        pri_strGmnNm = "食品構成一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_shnksi
                        pri_FormInfo.list_w = 240
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 40
                        pri_FormInfo.lastcol_no = 2

                        ' This kind allows the largest row cap of the listed kinds, 250.
                        pri_FormInfo.data_cnt = 250

                        ' The filter is set only for a positive group. Otherwise sqlwhere keeps
                        ' its previous value. For example, a group of 5 yields "食品構成グループコード=5".
                        If pro_srtPrmkey.shnksi_grp > 0 Then
                            pri_FormInfo.sqlwhere = "食品構成グループコード=" & CStr(pro_srtPrmkey.shnksi_grp)
                        End If

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                            clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                            , , , , , Color.Black, _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "食品構成名", 200, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                        chkContinue.Visible = pri_blnVisible 'サイズ変更で選択して継続の位置がずれないようにする

                    Case clsEnum.e_gmn_prt_no.g_arlkmk
                        pri_strGmnNm = "アレルギー項目一覧"
                        pri_FormInfo.data_kind = e_data_kind.m_arlkmk
                        pri_FormInfo.list_w = 240
                        pri_FormInfo.form_w = pri_FormInfo.list_w + 40
                        pri_FormInfo.lastcol_no = 2

                        ' The allergy-item list has the smallest row cap, 50.
                        pri_FormInfo.data_cnt = 50

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, _
                            clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, _
                            , , , , , , _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, Color.AntiqueWhite, _
                            clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, _
                            , , , , , Color.Black, _
                            0, pri_FormInfo.data_cnt)

                        .subSetInfText(-1, -1, e_spd_inf_act.column_add, "アレルギー項目名", 200, True, True, Nothing, _
                                clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, _
                                , , True, , , Color.Black, 100, , , System.Windows.Forms.ImeMode.On)

                        chkContinue.Visible = pri_blnVisible 'サイズ変更で選択して継続の位置がずれないようにする

                End Select

            End With

        Catch exTHROW360 As ThrowException

            ' A ThrowException raised deeper down gets this class and method appended to its path,
            ' and is rethrown unchanged.
            exTHROW360.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped once, keeping its message and the original as the
            ' inner exception. This means callers only ever see ThrowException from here.
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>カーソル行にデータをセットする</summary>
    ''' <param name="prm_dt">読込んだデータ</param>
    ''' <param name="prm_intRecCnt">読込んだデータの行位置</param>
    ''' <param name="prm_intRowIdx">Grid上の行位置</param>
    Protected Overrides Sub subSetData(ByRef prm_dt As System.Data.DataTable, prm_intRecCnt As Integer, prm_intRowIdx As Integer)
        ' The base fill runs first. The assignments below then overwrite cells for the kinds
        ' handled here.
        MyBase.subSetData(prm_dt, prm_intRecCnt, prm_intRowIdx)

        Dim int_code As Integer
        Dim str_mnm As String = ""
        Dim str_knm As String = ""

        Try
            Select Case pro_srtPrmkey.gmn_prt_no

                Case clsEnum.e_gmn_prt_no.g_tokki
                    ' CStr and Integer.Parse raise an exception for a null or non-numeric field;
                    ' it is wrapped by the handler below. For example, the text "12" becomes 12.
                    int_code = Integer.Parse(CStr(prm_dt.Rows(prm_intRecCnt)("特記事項番号")))
                    ' The name is trimmed so padded database text does not show trailing spaces in
                    ' the grid.
                    str_mnm = prm_dt.Rows(prm_intRecCnt)("特記事項名").ToString.Trim

                Case clsEnum.e_gmn_prt_no.g_shnksi
                    int_code = Integer.Parse(CStr(prm_dt.Rows(prm_intRecCnt)("食品構成コード")))
                    str_mnm = prm_dt.Rows(prm_intRecCnt)("食品構成名").ToString.Trim

            End Select

            ' int_code stays 0 for every kind except special notes and food compositions, so for
            ' those kinds this method writes nothing beyond the base call. A code of 0 or less is
            ' also skipped.
            If int_code > 0 Then
                ' The code goes into both the key column (0) and the visible code column (1), so
                ' the two always agree for these kinds.
                spdList.subSetValue(prm_intRowIdx, 0, int_code)
                spdList.subSetValue(prm_intRowIdx, 1, int_code)
                spdList.subSetText(prm_intRowIdx, 2, str_mnm)
                ' Column 3 exists only when subSetGamenInfo built four columns. The check stops
                ' writes past the last column for the three-column layouts.
                If pri_FormInfo.lastcol_no > 2 Then
                    spdList.subSetText(prm_intRowIdx, 3, str_knm)
                End If
            End If

        Catch exTHROW360 As ThrowException
            ' Same path-append and rethrow as in subSetGamenInfo.
            exTHROW360.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Other errors, such as a missing column name in prm_dt, are wrapped here.
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>次画面名称を返す</summary>
    Protected Overrides Function fncGetNextForm() As String

        ' The base class name is the default. Only special notes and food compositions replace it,
        ' so every other kind gets the base class result.
        Dim str_form As String = MyBase.fncGetNextForm

        Select Case pro_srtPrmkey.gmn_prt_no
            Case clsEnum.e_gmn_prt_no.g_tokki

                ' Special notes open the general master edit form.
                str_form = "frmEditMas"

            Case clsEnum.e_gmn_prt_no.g_shnksi

                ' Food compositions open their own edit form.
                str_form = "frmHEditShnKsi"

        End Select

        ' The caller receives a form name as a string, not a form instance.
        Return str_form

    End Function

End Class
