' Shows planned or actual menus with one grid row per menu and that menu's dishes spread across
' the dish columns. subOvrInitSet fills the facility, branch and plan/actual controls from the
' shared key and lays out the grid. A change to any of those controls calls subOvrRead. subOvrRead
' queries the chosen table through fncGetWhere and fncGetFlg, folds dish records into menu rows,
' and scrolls to the first menu dated on or after the key's date. Derived forms can override both
' helper functions to change the filter.
Imports System.Text
Imports ComCalLib.clsEnum

Public Class frmBaseListSelKon : Inherits frmBaseListSelOrg
    '画面タイトル
    Private pri_strGmnNm As String = "献立一覧"

    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged, _
                                           uscKonKind.EvtCheckedChanged, _
                                           uscEdaCmb.evtSelectedIndexChanged
        ' Ignored while pro_blnExecFlg is True. The read runs before the key is updated, but
        ' subOvrRead takes plan/actual from the radio itself, so only later users of the key see
        ' the new kind. Radio index 1 maps to yotei and any other index maps to jisseki.
        If pro_blnExecFlg = True Then
            Exit Sub
        End If

        subOvrRead()
        pro_srtPrmkey.subSetKey(Nothing, _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                If(uscKonKind.Prp_rdoSelectedIdx = 1, _
                                   e_kon_kind.yotei, e_kon_kind.jisseki), _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                False, _
                                Nothing, _
                                Nothing)
    End Sub
    Sub New()
        InitializeComponent()

        ' Hands the screen title to the base form.
        pro_strGmnNm = pri_strGmnNm
    End Sub
    Protected Overrides Sub subOvrInitSet()
        Try
            uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu, "", "", "")
            uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda, "", "", "")
            ' A kon_kind of 2 selects radio index 1, which subOvrRead maps to the 予定 tables; any
            ' other value selects index 2.
            uscKonKind.Prp_rdoSelectedIdx = If(pro_srtPrmkey.kon_kind = 2, 1, 2)
            ' The first element of prm_ary_key decides whether the user can switch between plan
            ' and actual.
            uscKonKind.Enabled = pro_srtPrmkey.prm_ary_key(0)

            spdList.subSetInit(e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, 43, -1, 20, True, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)
            ' Fixed columns are added in e_col order, and subOvrRead writes to them by those enum
            ' indices.
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "献　立　日", 170, True, True, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "食種", 40, True, False, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            ' This is column 3, which is e_col.eda, so the menu branch number is shown under the
            ' 選択 header.
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "選択", 40, True, False, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "時間", 40, True, False, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            '料理名列追加
            Dim lngLoop As Integer
            ' One dish column is added per max_ryo_cnt, starting at index 5 (e_col.ryori); for
            ' example, a max_ryo_cnt of 8 gives columns 5 to 12.
            For lngLoop = 1 To pro_srtPrmkey.sys_inf.max_ryo_cnt
                spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "料理" & lngLoop.ToString, 100, True, True, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, True, ImeMode.On)
            Next

        Catch oExcept As clsShard.ThrowException
            ' Known errors pass on unchanged here, unlike in subOvrRead, which adds its route.
            Throw
        Catch ex As Exception
            Dim oMethod As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            Throw New clsShard.ThrowException(ex.Message, ex, oMethod.DeclaringType.ToString, oMethod.Name)
        End Try
    End Sub
    Protected Overrides Sub subOvrRead()
        Try
            Dim oDate As New clsDate

            Dim strDayTmp As String = ""
            Dim strKonHiduke As String
            Dim lngHiTmp As Integer = -1
            Dim strTname As String

            Dim strOder As String
            ' The table name must match the prefix that fncGetWhere puts on each condition, and
            ' both take it from the same radio index.
            strTname = If(uscKonKind.Prp_rdoSelectedIdx = 1, "T_献立予定料理", "T_献立実績料理")
            ' This is the column name read for each dish's text, not a sort order.
            strOder = "料理名"

            Dim strWhere As String = fncGetWhere()
            Dim strFlg As String = fncGetFlg()

            '献立データを検索
            Using tblKon As DataTable = pro_clsDb.fncGetTblData(If(uscKonKind.Prp_rdoSelectedIdx = 1, _
                                                                   e_data_kind.k_yotei30, _
                                                                   e_data_kind.k_jisseki30), _
                                                                   "", _
                                                                   strWhere, _
                                                                   strTname, _
                                                                   strFlg, _
                                                                   "", _
                                                                   e_db_kind.cal)

                Dim lngRec As Integer = -1
                Dim intCnt As Integer = -1
                Dim strRyoInf() As String = Nothing
                Dim strRyoName As String = ""
                Dim lngTmp As Integer = 0
                Dim strKey As String = ""

                Dim stbWork As New StringBuilder
                '○行数設定
                Dim intColCnt As Integer = 5 + pro_srtPrmkey.sys_inf.max_ryo_cnt

                ' Allocates one grid row per fetched record, which is the most rows possible;
                ' subSetRowCnt later trims this to the number of menus actually found.
                spdList.subSetListDataInit(tblKon.Rows.Count, intColCnt, 1, 0, 0)
                For lngLoop As Integer = 0 To tblKon.Rows.Count - 1
                    With tblKon.Rows(lngLoop)
                        stbWork.Length = 0
                        stbWork.Clear()
                        stbWork.Append(tblKon.Rows(lngLoop)("施設番号").ToString)
                        stbWork.Append(vbTab & .Item("時間区分").ToString)
                        stbWork.Append(vbTab & .Item("食種区分").ToString)
                        stbWork.Append(vbTab & .Item("献立枝番").ToString)
                        stbWork.Append(vbTab & .Item("献立日").ToString)
                        ' The tab-joined key of facility, time, food type, branch and date
                        ' identifies one menu, and it is also stored in the key column.
                        strKey = stbWork.ToString

                        ' Only adjacent records merge, so a menu's dishes join one row only if the
                        ' query returns them consecutively; a key that reappears later starts a
                        ' new row.
                        If strKey = strDayTmp Then
                            intCnt += 1
                        Else
                            strDayTmp = strKey

                            lngRec += 1
                            ' The first dish of a new row lands in column 5, and each further dish
                            ' in that menu takes 6, 7 and so on.
                            intCnt = 5
                            '日付
                            strKonHiduke = .Item("献立日").ToString
                            ' Remembers the first row whose date text is not below kon_day; this
                            ' is a string comparison, so both values need the same format.
                            If lngHiTmp = -1 _
                            AndAlso pro_srtPrmkey.kon_day <= strKonHiduke Then
                                lngHiTmp = lngRec
                            End If
                            spdList.subSetValue(lngRec, e_col.key, strKey)
                            strKonHiduke = oDate.fncGetWareki(strKonHiduke, _
                                                              clsEnum.e_ymd_kind.gmd, _
                                                              True) & oDate.fncGetYoubiName(strKonHiduke, _
                                                                                            clsEnum.e_week_fmt.kakko)
                            ' Shown as a 和暦 date with the weekday in brackets, prefixed by a
                            ' space.
                            spdList.subSetValue(lngRec, e_col.kon_day, " " & strKonHiduke)
                            '食種
                            spdList.subSetValue(lngRec, e_col.shokusyu, .Item("食種区分"))
                            '枝番
                            spdList.subSetValue(lngRec, e_col.eda, .Item("献立枝番"))
                            '時間区分
                            spdList.subSetValue(lngRec, e_col.timeKbn, .Item("時間区分"))
                        End If

                        '料理名取得
                        strRyoInf = pro_clsCom.fncGetNewLineText(.Item(strOder).ToString, 12)
                        strRyoName = ""
                        ' At most three wrapped pieces are kept and joined by line breaks; for
                        ' example, five pieces show only the first three.
                        lngTmp = If(strRyoInf.Length > 3, 3, strRyoInf.Length)

                        For lngLoopS As Integer = 0 To lngTmp - 1
                            strRyoName &= If(lngLoopS = 0, "", System.Environment.NewLine) & strRyoInf(lngLoopS)
                        Next
                        spdList.subSetValue(lngRec, intCnt, strRyoName)
                    End With
                Next
                ' lngRec is the last used row index, so adding 1 gives the count; with no records
                ' it stays at -1 and the count becomes 0.
                spdList.subSetRowCnt(lngRec + 1)
                '○件数　set
                lblCnt.Text = spdList.Prp_RowCnt.ToString & "件"

            End Using

            '◆初期アクティブ設定
            If spdList.Prp_RowCnt = 0 Then
                ' The Finally block below still clears the display flag on this early exit and on
                ' any exception.
                Exit Sub

            ElseIf spdList.Prp_RowCnt <= 12 Then
                ' Up to 12 rows are treated as a single page, so the first row becomes active
                ' without scrolling.
                spdList.subSetActiveRow(0)

            Else
                If lngHiTmp < 0 Then
                    ' When no row reaches kon_day, the list scrolls to the last page.
                    lngHiTmp = spdList.Prp_RowCnt - 12
                Else
                    ' Clamped so that a full page of 12 rows stays visible; with 20 rows and a
                    ' match at row 15, the top and active row become 8, showing rows 8 to 19.
                    If lngHiTmp > spdList.Prp_RowCnt - 12 Then
                        lngHiTmp = spdList.Prp_RowCnt - 12
                    End If
                End If
                spdList.subSetTopRow(lngHiTmp)
                spdList.subSetActiveRow(lngHiTmp)
            End If

        Catch oExcept As clsShard.ThrowException
            ' Adds this method to the error's route before rethrowing; other exceptions are
            ' wrapped below.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            '表示禁止解除
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds equality conditions on facility, time, food type and branch, each prefixed by the
    ''' chosen table. Facility and branch come from the combos, and time and food type come from the
    ''' key. The values are inserted as formatted text, so the result looks like "T_献立予定料理.施設番号 = 3
    ''' AND ...".
    ''' </summary>
    Protected Overridable Function fncGetWhere() As String
        Dim strWhere As String = ""
        Dim strTname As String

        '*//----- 2013.07補正 ADD STR -----//
        strTname = If(uscKonKind.Prp_rdoSelectedIdx = 1, "T_献立予定料理", "T_献立実績料理")
        '*//----- 2013.07補正 ADD END -----//

        strWhere = "{0}.施設番号 = {1} "
        strWhere &= "AND {0}.時間区分 = {2} "
        strWhere &= "AND {0}.食種区分 = {3} "
        strWhere &= "AND {0}.献立枝番 = {4} "
        strWhere = String.Format(strWhere, _
                                 strTname, _
                                 uscSisetuCmb.Prp_SelectedValue, _
                                 pro_srtPrmkey.time_div, _
                                 pro_srtPrmkey.shokusyu_kbn, _
                                 uscEdaCmb.Prp_SelectedValue)
        Return strWhere
    End Function
    ''' <summary>
    ''' Supplies the fifth argument of fncGetTblData in subOvrRead. It is empty by default and can
    ''' be overridden by derived forms.
    ''' </summary>
    Protected Overridable Function fncGetFlg() As String
        Return ""
    End Function

    '一覧の列用enum
    Protected Enum e_col As Integer
        key
        kon_day
        shokusyu
        eda
        timeKbn
        ryori
    End Enum
End Class
