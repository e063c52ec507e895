' Connects a menu-editing form's list grid (spdList) to its helper object pro_clsKonEditJsk. Most
' overrides only forward calls to that helper, which holds the edit flag, the totals and the
' per-row logic. The row-clear and row-delete handlers reshape the grid, then refresh dish
' numbering, finished weights, icons, the selected tab, the totals and the edit flag, in that
' order. subSetRyoriMem walks the grid from a dish row down to the next dish and builds an
' srtRyori record of its food rows, including extra entries for their kozuke data. Every Try block
' adds this method's name to a clsShard.ThrowException's route, or wraps any other exception in
' one, and rethrows.
Imports System.Runtime.InteropServices
Partial Public Class frmBaseEditKonAdjJsk
    Inherits frmBaseEditKonAdjOrg

#Region "定数定義"
    '20141202
    '従来のバラバラの定数を整理する


    Protected Enum e_btn_no
        ''' <summary>
        ''' Members take the implicit values 0 to 4, in declaration order.
        ''' </summary>
        nhn_jsk
        use_ryo
        eiyoka
        zansyoku
        kankyou
    End Enum

    ''' <summary>
    ''' Column numbers for the grid. The members with no explicit value count up from the member
    ''' before them, and the aliases at the end share their values with e_col_no.
    ''' </summary>
    Protected Enum e_pri_col_no

        '非表示列
        key
        ''' <summary>
        ''' key is 0 and ryo_shn_inf is 1; the unit columns that follow run 2 to 8, and no is 9.
        ''' </summary>
        ryo_shn_inf

        '料理単位列
        s_tani_no
        s_tani_name
        s_tani_kanzan
        s_tani_tanka
        k_h_g
        k_naiyo
        k_tanka

        '表示列
        no
        ''' <summary>
        ''' Assigning an e_col_no value here makes the implicit numbering restart from that value.
        ''' </summary>
        zan_ryo_no = e_col_no.zan_ryo_no
        ''' <summary>
        ''' shn_ico through haiki take ryo_ico + 1 through ryo_ico + 6, so h_bun1_start becomes
        ''' ryo_ico + 7.
        ''' </summary>
        ryo_ico = e_col_no.ryo_ico
        shn_ico
        ryo_no
        name
        kozuke
        netusonn
        haiki

        h_bun1_start            'split 5
        ''' <summary>
        ''' From here the starts are fixed. Each h_bun block spans 5 columns (25 to 30) and each
        ''' h_jskuse block spans 2 columns (30 to 32).
        ''' </summary>
        h_jskuse1_start = 23    'split 2
        h_bun2_start = 25       'split 5
        h_jskuse2_start = 30    'split 2
        h_bun3_start = 32       'split 5
        h_jskuse3_start = 37    'split 2
        h_bun4_start = 39       'split 5
        h_jskuse4_start = 44    'split 2
        h_bun5_start = 46       'split 5
        h_jskuse5_start = 51    'split 2
        h_htu_start = 53        'split 2
        h_nhn_start = 55        'split 2
        ''' <summary>
        ''' gyo_cd = 57 restarts the count, so gyo_name through biko become 58 to 63, the three zan_
        ''' columns become 64 to 66, eiyoka_hitori becomes 67 and eiyoka_start becomes 68.
        ''' </summary>
        gyo_cd = 57
        gyo_name
        nohin_tanka
        nohin_money
        sanchi_cd
        sanchi_name
        biko

        zan_dekiagari_kg
        zan_zansyoku_kg
        zan_zanshoku_ritu

        eiyoka_hitori
        eiyoka_start    'split ? 顧客栄養素分割数

        '新版の列範囲名(subOvrInitPkg のタブ振分け)：spdList(e_col_no)の列を指す
        nyuten_ondo = e_col_no.ryo_ico              '納品・使用量：読込アイコン
        ''' <summary>
        ''' VB allows several enum members to share a value. Each alias below is just another name
        ''' for an e_col_no column, and several of them bound a column range in pairs.
        ''' </summary>
        esu_btm_ondo = e_col_no.shn_ico
        netu_renzoku_jkn = e_col_no.netusonn        '納品：熱損耗
        netu_ondo = e_col_no.netusonn
        ondo_flg_u = e_col_no.gyo_cd                '納品：業者・単価
        ondo_flg_d = e_col_no.tanka_tani
        mos_ondo_u = e_col_no.htu_start             '納品・使用量：発注量
        mos_ondo_d = e_col_no.htu_start + 1
        rst_ys_sry = e_col_no.biko                  '納品：納品量～備考
        rst_hs_tm = e_col_no.tyouri_siji_txt        '納品・使用量：調理指示
        rst_hs_tn = e_col_no.tyouri_siji_btn
        shoki_kion = e_col_no.kozuke                '使用量：個付～切り方
        totatu_ondo = e_col_no.cut_name
        zan_ryo_sry = e_col_no.deki_jyor_ryo        '残食：出来上がり重量～残食率
        zan_ryo_rt = e_col_no.zan_ryo_rt
        eiyou_atai = e_col_no.eiyoka_hitori         '栄養価

    End Enum

#End Region

    ''' <summary>
    ''' Only forwards the call; the nutrient totals live in pro_clsKonEditJsk.
    ''' </summary>
    Protected Overrides Sub subOvrSetEiyoTtlCalc()

        '栄養素出力用変数を初期化する
        pro_clsKonEditJsk.subSetEiyoTtlCalc()

    End Sub

    ''' <summary>
    ''' The row kind comes from the helper. subSetRyoriMem relies on it to decide whether the food
    ''' rows start at the given row or on the row below.
    ''' </summary>
    Protected Overrides Function fncOvrGetRowKind(ByVal prm_row_no) As clsEnum.e_kon_row_kind

        '行種別を返す
        Return pro_clsKonEditJsk.fncGetRowKind(prm_row_no)

    End Function

    ''' <summary>
    ''' prm_start_row defaults to 1 and is passed to the helper unchanged, together with the table
    ''' and the read mode.
    ''' </summary>
    Public Overrides Sub subOvrSetRyoriMei(ByVal dt As DataTable, _
                               ByVal prm_read_mode As clsEnum.e_konmei_read_mode, _
                               Optional ByVal prm_start_row As Integer = 1)

        '■料理名抽出

        pro_clsKonEditJsk.subSetRyoriMei(dt, prm_read_mode, prm_start_row)

    End Sub

    ''' <summary>
    ''' Passes all five arguments through unchanged. prm_ttl_calc defaults to False here as well.
    ''' </summary>
    Protected Overrides Sub subOvrSetHitori_g( _
                               ByVal prm_intRow As Integer, _
                               ByVal prm_intCol As Integer, _
                               ByVal prm_Hitori_g As Double, _
                               ByVal prm_netu As Boolean, _
                               Optional ByVal prm_ttl_calc As Boolean = False)


        pro_clsKonEditJsk.subSetHitori_g(prm_intRow, _
                                         prm_intCol, _
                                         prm_Hitori_g, _
                                         prm_netu, _
                                         prm_ttl_calc)

    End Sub

    ''' <summary>
    ''' Both flag arguments are fixed at True. Any array the helper returns makes subSetRyoriMem
    ''' zero the parent row's amounts and append one entry per kozuke item with naiyo &gt; 0.
    ''' </summary>
    Protected Overrides Function fncOvrGetKodukeInf(ByVal prm_intRow As Integer) As clsShard.srtKoduke()
        ' コスト変動用に食材小数を返す
        ' 日付比較不要（現在日付で存在しない食材は検索にかからない）

        Return pro_clsKonEditJsk.fncGetKodukeInf(prm_intRow, True, True)

    End Function

    ''' <summary>
    ''' Copies the helper's edit flag to the base form's flag only when it is True, so closing never
    ''' clears an edit flag the base form already set.
    ''' </summary>
    Protected Overrides Sub subOvrFormCloseBefore()
        '親クラス変数の設定

        If pro_clsKonEditJsk.pub_blnEditFlg Then pro_blnEditFlg = True

        '20150312
        '「【ＣＯ】献コピーを改修」
    End Sub

    '******************************************************************************************************************
    Protected Overrides Sub subOvrTtlSet(Optional ByVal prm_formula_set As Boolean = False)

        ' The totals calculation is done by the helper. prm_formula_set is True when a row action
        ' triggers the recalculation.
        Try
            pro_clsKonEditJsk.subOvrTtlSet(prm_formula_set)

        Catch ex As ComCalLib.clsShard.ThrowException
            ' The ThrowException keeps its own message and gains this method in its route, so the
            ' chain of callers can be traced.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped, with the original kept as the inner exception and
            ' this type and method recorded as its origin.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '******************************************************************************************************************
    Protected Overrides Function fncOvrGetEditFlg() As Boolean
        '純正
        Return pro_clsKonEditJsk.pub_blnEditFlg
    End Function
    '******************************************************************************************************************
    Protected Overrides Sub subOvrSetEditFlg(Optional ByVal prm_edit_flg As Boolean = True)

        ' The edit flag lives on the helper object, not on the form, so fncOvrGetEditFlg and
        ' subOvrFormCloseBefore both read it back from there.
        pro_clsKonEditJsk.pub_blnEditFlg = prm_edit_flg
    End Sub
    '******************************************************************************************************************
    Private Sub subSetCtlEditCanged() Handles uscKonKbn.evtSelectedIndexChanged, uscEnvTenTenki.evtTextChanged, uscEnvTenKion1.evtTextChanged, uscEnvTenKion2.evtTextChanged, _
            uscEnvTenShitudo1.evtTextChanged, uscEnvTenShitudo2.evtTextChanged, uscEnvZanShusyoku.evtTextChanged, uscEnvZanGyunyu.evtTextChanged, _
            uscEnvZanFukusyoku.evtTextChanged, uscEnvHknReizou1.evtTextChanged, uscEnvHknReizou2.evtTextChanged, uscEnvHknReitou1.evtTextChanged, _
            uscEnvHknReitou2.evtTextChanged, uscEnvHknHorei1.evtTextChanged, uscEnvHknHorei2.evtTextChanged, uscEnvHknGyunyuHokan1.evtTextChanged, _
            uscEnvHknGyunyuHokan2.evtTextChanged, uscEnvHknShokuHokan1.evtTextChanged, uscEnvHknShokuHokan2.evtTextChanged, uscEnvHknEnso1.evtTextChanged, _
            uscEnvHknEnso2.evtTextChanged, uscEnvSagyoAM1.evtTextChanged, uscEnvSagyoAM2.evtTextChanged, uscEnvSagyoPM1.evtTextChanged, _
            uscEnvSagyoPM2.evtTextChanged
        ' While pro_blnExecFlg is set, changes to these header and environment controls are not
        ' counted as user edits.
        If pro_blnExecFlg Then Exit Sub

        ' A single user change to any of the listed controls marks the whole menu as edited.
        subOvrSetEditFlg(True)

    End Sub

    '★ラインアクションを自製化する場合は
    '　それぞれにオーバーライドで
    'プロシジャを追加する
    '******************************************************************************************************************
    Protected Overrides Sub subOvrLineActionAfter()

        Try

            ' Dish numbers are renumbered only when the grid has a ryo_no column, that is when its
            ' column number is above 0.
            If e_col_no.ryo_no > 0 Then
                subSetRyoriNoAll()
            End If

            '20150202
            '「【ＣＯ】次ページ以降を追加するときのロジックの問題点」
            If spdList.Prp_RowCnt <> pro_DefRowCnt + 1 Then
                ' Resets the row count to pro_DefRowCnt + 1 whenever it differs, then renumbers
                ' the no column from 1 and re-applies the icon column. A row delete therefore gets
                ' its rows topped back up.
                spdList.subSetRowCnt(pro_DefRowCnt + 1)
                spdList.subSetAutoNo(e_col_no.no, 1)
                subOvrSetIconCol(clsEnum.e_spd_inf_act.column_set)
            End If

            ' The visible tab is refreshed before the totals are recalculated with formulas and
            ' the menu is marked edited.
            subOvrTglClickMain(tabMain.SelectedIndex, False, True)
            subOvrTtlSet(True)
            subOvrSetEditFlg(True)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '******************************************************************************************************************
    Protected Overrides Sub subOvrLineClr()

        ' The active row and the top row are saved here and restored in the Finally block, so the
        ' view does not jump when rows are deleted and inserted.
        Dim lngActiveRow As Integer = spdList.fncGetActiveRowIndex
        Dim lngTopRow As Integer = spdList.fncGetTopRow
        ' The exec flag stays on until the Finally block and is cleared even when an exception is
        ' thrown.
        spdList.subSetExecFlg(True)
        Try
            Dim arySelection() As clsShard.srtListSelection = spdList.fncGetSelection

            Dim i As Integer

            ' Each selected block is deleted and then the same number of blank rows is inserted at
            ' the same place. The rows are emptied, but the row count and the positions of the
            ' rows below stay the same.
            For i = 0 To arySelection.Length - 1
                With arySelection(i)
                    '範囲クリアの場合　202030108【ＣＯ】料理一覧の「行クリア」の問題

                    '削除
                    spdList.subListAction(clsEnum.e_spd_lst_act.del, _
                                          .row_no, .row_no + .row_cnt - 1, True, e_col_no.no, 1)

                    '挿入 
                    spdList.subListAction(clsEnum.e_spd_lst_act.ins, _
                                          .row_no, .row_no + .row_cnt - 1, True, e_col_no.no, 1)
                End With
            Next

            If e_col_no.ryo_no > 0 Then
                subSetRyoriNoAll()
            End If

            ' Finished weights are recalculated only for the first selected block. For example,
            ' rows 5 to 7 are selected as row_no 5 with row_cnt 3, giving the range 5 to 7.
            subSetDekiagariCalc(arySelection(0).row_no, _
                      arySelection(0).row_no + arySelection(0).row_cnt - 1)

            ' After the rows are emptied, the icons, the tab, the edit flag and the totals are
            ' refreshed, in that order.
            subOvrSetIconCol(clsEnum.e_spd_inf_act.column_set)
            subOvrTglClickMain(tabMain.SelectedIndex, False, True)
            subOvrSetEditFlg(True)
            subOvrTtlSet(True)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            ' Scroll position and active cell are restored first, and the exec flag is released
            ' last.
            spdList.subSetTopRow(lngTopRow)
            spdList.subSetActiveCell(lngActiveRow, spdList.fncGetActiveColIndex, clsEnum.e_focus_set.fcs_none)

            '思わぬ副作用　「クリア」でSheetが更新モードになる
            spdList.subSetExecFlg(False)
        End Try

    End Sub

    '******************************************************************************************************************
    Protected Overrides Sub subOvrLineDel()

        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        '選択行の「行削除」
        '　減らしたときの、行数の自動調整あり
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim lngActiveRow As Integer = spdList.fncGetActiveRowIndex
        Dim lngTopRow As Integer = spdList.fncGetTopRow
        ' As in subOvrLineClr, the exec flag is held for the whole operation and released in
        ' Finally.
        spdList.subSetExecFlg(True)

        Try
            Dim arySelection() As clsShard.srtListSelection = spdList.fncGetSelection

            Dim i As Integer

            For i = 0 To arySelection.Length - 1
                With arySelection(i)
                    '範囲クリアの場合　2010108【ＣＯ】料理一覧の「行クリア」の問題

                    '削除
                    spdList.subListAction(clsEnum.e_spd_lst_act.del, _
                                          .row_no, .row_no + .row_cnt - 1, True, e_col_no.no, 1)

                End With
            Next

            ' Deleting shrinks the grid. subOvrLineActionAfter restores the default row count,
            ' renumbers the rows, and refreshes the totals and the edit flag.
            subOvrLineActionAfter()

            ' The deletion has already run, so these row numbers now point at the rows that moved
            ' up into the deleted range.
            subSetDekiagariCalc(arySelection(0).row_no, _
                      arySelection(0).row_no + arySelection(0).row_cnt - 1)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            spdList.subSetTopRow(lngTopRow)
            spdList.subSetActiveCell(lngActiveRow, spdList.fncGetActiveColIndex, clsEnum.e_focus_set.fcs_none)
            spdList.subSetExecFlg(False)
        End Try

    End Sub


    '出来上がり重量計算
    Protected Sub subSetDekiagariCalc(ByVal prm_row1 As Integer, _
                                      ByVal prm_row2 As Integer)

        ' This starting value is always overwritten before it is read.
        Dim strValue As String = Chr(34)
        Dim intRow As Integer

        ' When prm_row1 is greater than prm_row2, the loop body never runs.
        For intRow = prm_row1 To prm_row2


            '空行はスルー
            If intRow = prm_row1 Then

                ' The first row of the range is always recalculated, whatever it contains.
                pro_clsKonEditJsk.subSetDekiagari(prm_row1)

            Else
                strValue = spdList.fncGetText(intRow, e_col_no.ryo_no, True)
                ' After the first row, only rows whose ryo_no cell has text (dish rows) are
                ' recalculated. For example, for rows 5 to 8 with a dish number only in row 7,
                ' rows 5 and 7 are processed.
                If strValue.Length > 0 Then pro_clsKonEditJsk.subSetDekiagari(intRow)
            End If

        Next
    End Sub
    '20150323
    '「【ＣＯ】ＥＮＴＥＲキーでフォーカスが移動しない問題」
    Protected Overrides Sub subOvrKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' On uscKonKbn the key is never passed to the base handler. Focus moves to
            ' uscEnvTenTenki only when the tab at index 4 is selected; on any other tab the key
            ' has no effect.
            If Me.ActiveControl.Name = "uscKonKbn" Then
                If tabMain.SelectedIndex = 4 Then
                    uscEnvTenTenki.Focus()
                End If
            Else
                ' Every other control gets the base form's key handling.
                MyBase.subOvrKeyDown(e)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                        System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' pro_blnPressFlg is reset whether or not the handling succeeded.
            pro_blnPressFlg = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads one dish and its food rows from spdList into ryo_data. prm_max_mei_no is read in and
    ''' written back, so detail numbers keep rising from one call to the next. prm_renum forces new
    ''' numbers, and prm_ryo_name_set replaces each detail number with the row's display position.
    ''' </summary>
    Protected Overrides Sub subSetRyoriMem(ByRef ryo_data As clsShard.srtRyori,
                                             ByRef prm_max_mei_no As Integer,
                                             ByVal prm_row_no As Integer,
                                             Optional ByVal prm_ryo_no As Integer = 0,
                                             Optional ByVal prm_ryo_name_set As Boolean = False,
                                             Optional ByVal prm_renum As Boolean = False)

        Try

            Dim aryKoduke() As clsShard.srtKoduke = Nothing

            Dim intLastCol As Integer
            Dim strValue As String = ""
            Dim intMeiNo As Integer = 0
            Dim intMaxMeiNo As Integer = prm_max_mei_no
            Dim intShnCnt As Integer = 0
            Dim intColType As Integer = 0
            Dim strKeyValue As String = ""
            Dim intDispNo As Integer = 0
            Dim aryKey() As String = Nothing
            Dim k As Integer = 0
            Dim intTbkRow As Integer = 0


            '料理NO
            If prm_ryo_no > 0 Then

                ' With a dish number, the dish row itself supplies the name, the reading (the tag
                ' of the name column), the units, the cooking instruction and the leftover values.
                ryo_data.work_row_no = prm_row_no
                ryo_data.ryo_no = prm_ryo_no

                '料理名
                ryo_data.name = spdList.fncGetText(prm_row_no, e_col_no.name, True)

                ryo_data.kana = spdList.fncGetTag(prm_row_no, e_col_no.name)

                '単位-----------------------------------------------
                Dim strDataKey As String = spdList.fncGetTag(prm_row_no, e_col_no.key).ToString
                ' The tag of the key column on a dish row holds tab-separated units. The first
                ' part goes to t_dai and the second to t_sho.
                aryKey = strDataKey.Split(Chr(9))

                ryo_data.t_dai = aryKey(0)
                ryo_data.t_sho = aryKey(1)
                '------------------------------------------------------

                ryo_data.tyori_siji = spdList.fncGetTag(prm_row_no, e_col_no.tyouri_siji_btn)

                '残食：出来上がり重量・残食量・残食率
                ryo_data.zan_dekiagari = spdList.fncGetValue(prm_row_no, e_col_no.deki_jyor_ryo, True)
                ryo_data.zan_vol = spdList.fncGetValue(prm_row_no, e_col_no.zan_ryo_no, True)
                ryo_data.zan_ritu = spdList.fncGetValue(prm_row_no, e_col_no.zan_ryo_rt, True)

                ' The dish's food rows start on the row after the dish row.
                intTbkRow = prm_row_no + 1

            Else

                '料理が存在しないとき
                ryo_data.ryo_no = 0
                ryo_data.name = ""
                ryo_data.kana = ""

                ryo_data.t_dai = 0
                ryo_data.t_sho = 0
                ryo_data.tyori_siji = ""

                ' Without a dish, the food rows start below the given row only when that row is a
                ' dish row; otherwise they start on the given row itself.
                If fncOvrGetRowKind(prm_row_no) = clsEnum.e_kon_row_kind.ryo Then
                    intTbkRow = prm_row_no + 1
                Else
                    intTbkRow = prm_row_no
                End If

                '★献どうしのコピーの場合は料理行は無いので、どっちの場合でも空料理行は挿入しない方針

                ryo_data.shn = Nothing

            End If


            '食品メモリクリア
            intShnCnt = 0

            ' Fallback: if the loop finds neither a next dish nor any food row, the end is taken
            ' as the last grid row.
            intMeiNo = spdList.Prp_RowCnt - 1

            ' intLastCol counts rows here, not columns. The scan stops at the first row whose
            ' ryo_no cell has text, because that row begins the next dish.
            For intLastCol = intTbkRow To (spdList.Prp_RowCnt - 1)

                '料理が始まったら終了
                If spdList.fncGetText(intLastCol, e_col_no.ryo_no, True).Length > 0 Then
                    ' This row becomes the end marker, so mei_cnt includes any blank rows before
                    ' the next dish.
                    intMeiNo = intLastCol
                    Exit For
                End If

                ' Only rows whose haiki cell has text produce a food entry; the other rows are
                ' skipped.
                If spdList.fncGetText(intLastCol, e_col_no.haiki, True).Length > 0 Then
                    ' The array grows by one for each food row, and the kozuke block below can
                    ' grow it further.
                    ReDim Preserve ryo_data.shn(intShnCnt)

                    strKeyValue = spdList.fncGetText(intLastCol, e_col_no.key, True)
                    ' ryo_shn_inf holds the food group, code and branch, separated by tabs.
                    aryKey = spdList.fncGetText(intLastCol, e_col_no.ryo_shn_inf, True).Split(Chr(9))

                    '明細番号
                    With ryo_data.shn(intShnCnt)
                        '20150206
                        '続けて料理追加したときの動きの不具合
                        If prm_renum OrElse _
                           IsNothing(strKeyValue) OrElse _
                           strKeyValue.Length = 0 Then

                            ' A new detail number is the running maximum plus one, and the entry
                            ' is saved as an insert. An existing number is read from the key cell
                            ' and saved as an update.
                            intMaxMeiNo += 1

                            intColType = intMaxMeiNo

                            .save_mode = clsEnum.e_save_mode.ins

                            .edit_mode = clsEnum.e_konshn_sts.edit

                        Else
                            ' Integer.Parse throws on text that is not numeric. The Catch block
                            ' then wraps that error in a ThrowException.
                            intColType = Integer.Parse(strKeyValue)

                            .save_mode = clsEnum.e_save_mode.upd

                            ' For existing rows, the edit status is kept in the tag of the no
                            ' column.
                            .edit_mode = spdList.fncGetTag(intLastCol, e_col_no.no)
                        End If

                        ' hitori always has five slots (0 to 4), whether the amounts are filled
                        ' from the grid or zeroed.
                        ReDim Preserve .hitori(4)

                        ' Display position is the offset from the first food row plus one. For
                        ' example, with food starting at row 10, row 12 gets disp_no 3.
                        intDispNo = (intLastCol - intTbkRow) + 1

                        ' prm_ryo_name_set swaps the detail number for the display position. The
                        ' running maximum has still been raised for new rows.
                        intColType = If(prm_ryo_name_set, intDispNo, intColType)

                        '明細番号
                        .mei_no = intColType
                        '2014121
                        '表示用番号
                        .disp_no = intDispNo

                        .shnGun = aryKey(0)
                        .shnCode = aryKey(1)
                        .shnEda = aryKey(2)


                        ' Units come from the tags of the column after the first hitori block and
                        ' the column after the first jsk-use block.
                        .h_tani = spdList.fncGetTag(intLastCol, pro_intHitoriColStart(0) + 1)

                        'uscJskUseVol.subOvrSetCellMemo()の引数prm_use_tani_noにアクセスしている
                        '20150916 「JSK項目メモ化時使用単位の不具合」
                        .u_tani = spdList.fncGetTag(intLastCol, pro_intJskUseColStart(0) + 1)
                        .jsk_h_tani = .h_tani
                        .jsk_u_tani = .u_tani
                        ' Val gives 0 for an empty or non-numeric tag.
                        .yti_mei_no = Val("" & spdList.fncGetTag(intLastCol, e_col_no.key))

                        ' The kozuke data for this row decides whether the amounts below come from
                        ' the grid or from the kozuke items.
                        aryKoduke = fncOvrGetKodukeInf(intLastCol)

                        .koduke_no = 0
                        .koduke_naiyo = 0
                        ' koduke_flg is 1 whenever the helper returns any array, even one whose
                        ' items are all skipped below.
                        .koduke_flg = If(IsNothing(aryKoduke), 0, 1)
                        ' k remembers the parent entry's index so the kozuke entries appended
                        ' later can copy its fields.
                        k = intShnCnt

                        If Not IsNothing(aryKoduke) Then

                            ' With kozuke data, all five amount slots and the unit price on the
                            ' parent are zeroed. The amounts are carried by the appended kozuke
                            ' entries instead.
                            For ii As Integer = 0 To 4

                                .hitori(ii).h_bun = 0
                                .hitori(ii).h_g = 0
                                If pro_UseColCnt > 0 Then
                                    .hitori(ii).u_vol = 0
                                End If
                            Next

                            .tanka = 0

                        Else

                            '単価
                            For i As Integer = 0 To pro_SetTaniCnt - 1
                                ' Without kozuke data, only the first pro_SetTaniCnt slots are
                                ' filled. In each block, h_bun comes from the block's start column
                                ' and h_g from two columns to the right.
                                .hitori(i).h_bun = spdList.fncGetValue(intLastCol, pro_intHitoriColStart(i), True)
                                .hitori(i).h_g = spdList.fncGetValue(intLastCol, pro_intHitoriColStart(i) + 2, True)
                                If pro_UseColCnt > 0 Then
                                    .hitori(i).u_vol = spdList.fncGetValue(intLastCol, pro_intUseColStart(i), True)
                                End If
                                .hitori(i).jsk_use_vol = "" & spdList.fncGetValue(intLastCol, pro_intJskUseColStart(i), True)
                            Next
                            .tanka = spdList.fncGetValue(intLastCol, e_col_no.tanka, True)
                        End If

                        .netu = spdList.fncGetCheck(intLastCol, e_col_no.netusonn)


                        strValue = spdList.fncGetText(intLastCol, e_col_no.cut_cd, True)
                        ' An empty cut, supplier or origin code becomes 0; anything else must
                        ' parse as an integer.
                        .cut_cd = If(strValue.Length = 0, 0, Integer.Parse(strValue))

                        strValue = spdList.fncGetText(intLastCol, e_col_no.gyo_cd, True)
                        .gyo_cd = If(strValue.Length = 0, 0, Integer.Parse(strValue))

                        strValue = spdList.fncGetText(intLastCol, e_col_no.sanchi_cd, True)
                        .sanchi_cd = If(strValue.Length = 0, 0, Integer.Parse(strValue))
                        .nhn_vol = "" & spdList.fncGetValue(intLastCol, e_col_no.nhn_start, True)
                        ' The delivery unit comes from the tag of the column next to the delivery
                        ' amount.
                        .nhn_tani = Val("" & spdList.fncGetTag(intLastCol, e_col_no.nhn_start + 1))

                        If Not IsNothing(aryKoduke) Then

                            ' Each kozuke item with naiyo above 0 becomes a new entry right after
                            ' the parent. Items with naiyo of 0 or less are skipped.
                            For j As Integer = 0 To aryKoduke.Length - 1
                                If aryKoduke(j).naiyo > 0 Then
                                    intShnCnt += 1
                                    ReDim Preserve ryo_data.shn(intShnCnt)

                                    With ryo_data.shn(intShnCnt)

                                        ReDim Preserve .hitori(4)
                                        .save_mode = aryKoduke(j).upd_flg

                                        ' A kozuke entry shares the parent's detail number and
                                        ' display position, and copies its food, unit, supplier
                                        ' and origin fields from entry k.
                                        .mei_no = intColType

                                        '20150203
                                        '「【ＣＯ】２つの食品が入っている料理でＣＯ行に表示されない食品が出てくる ケースがある」修正
                                        .disp_no = intDispNo

                                        .shnGun = ryo_data.shn(k).shnGun
                                        .shnCode = ryo_data.shn(k).shnCode
                                        .shnEda = ryo_data.shn(k).shnEda

                                        .netu = ryo_data.shn(k).netu
                                        .cut_cd = ryo_data.shn(k).cut_cd
                                        .gyo_cd = ryo_data.shn(k).gyo_cd

                                        .h_tani = ryo_data.shn(k).h_tani

                                        'uscJskUseVol.subOvrSetCellMemo()の引数prm_use_tani_noにアクセスしている
                                        '20150916 「JSK項目メモ化時使用単位の不具合」
                                        .u_tani = ryo_data.shn(k).u_tani
                                        .jsk_h_tani = ryo_data.shn(k).jsk_h_tani
                                        .jsk_u_tani = ryo_data.shn(k).jsk_u_tani
                                        .nhn_tani = ryo_data.shn(k).nhn_tani
                                        .sanchi_cd = ryo_data.shn(k).sanchi_cd
                                        .yti_mei_no = ryo_data.shn(k).yti_mei_no

                                        ' Only slot 0 of hitori is set on kozuke entries.
                                        .koduke_flg = 1
                                        .koduke_no = aryKoduke(j).koduke_no
                                        .hitori(0).h_bun = aryKoduke(j).h_bun
                                        .koduke_naiyo = aryKoduke(j).naiyo

                                        .tanka = aryKoduke(j).tanka

                                        ' Weight per person is h_bun times naiyo. For example,
                                        ' h_bun 12.5 with naiyo 4 gives h_g 50.
                                        .hitori(0).h_g =
                                            aryKoduke(j).h_bun * aryKoduke(j).naiyo
                                        If pro_UseColCnt > 0 Then
                                            .hitori(0).u_vol = aryKoduke(j).use_vol
                                            .hitori(0).jsk_use_vol = aryKoduke(j).use_vol
                                        End If
                                        .nhn_vol = aryKoduke(j).nhn_vol

                                    End With
                                End If
                            Next

                        End If

                        ' Moves the index past the parent and any kozuke entries, to the next free
                        ' slot.
                        intShnCnt += 1

                    End With

                    ' After a food row, the end marker points just past it. A dish with food rows
                    ' at 10 and 11 and no dish below gets an end of 12.
                    intMeiNo = intLastCol + 1

                End If
            Next


            ' The count runs from the first food row to the end marker. For example, food starting
            ' at row 10 with the next dish at row 14 gives mei_cnt 4, including the blank rows 12
            ' and 13.
            ryo_data.mei_cnt = intMeiNo - intTbkRow

            ' The raised maximum goes back to the caller so that the next dish continues the
            ' numbering.
            prm_max_mei_no = intMaxMeiNo

        Catch ex As clsShard.ThrowException
            ' The ThrowException gains this method in its route and is rethrown.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Any other error, such as a failed parse, is wrapped in a ThrowException with this
            ' type and method recorded.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                        System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try


    End Sub

End Class
