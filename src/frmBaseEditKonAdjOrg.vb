''' <summary>
''' 献立調整画面の基底(原案・予定・実績)。
''' spdList の列構成とタブ毎の表示列、料理行の読み書きを持ち、計算と一覧操作は
''' pro_clsKonEditOrg(実績では pro_clsKonEditJsk)に任せます。
''' </summary>
Public Class frmBaseEditKonAdjOrg
    Inherits frmBaseEditOrgTl

#Region "列挙体"
    ''' <summary>
    ''' spdList の列番号。h_bun1_start から一人分量グループを5列(一人分量・単位・g・使用量・使用量単位、
    ''' 実績画面は実績使用量・単位を加えた7列)ずつ25列確保します。eiyoka_hitori 以降は fncAddColEiyoka が追加します。
    ''' </summary>
    Protected Enum e_col_no
        key = 0
        ryo_shn_inf
        s_tani_no
        s_tani_name
        s_tani_kanzan
        s_tani_tanka
        k_h_g
        k_naiyo
        k_tanka
        no
        ryo_ico
        shn_ico
        ryo_no
        name
        kozuke
        netusonn
        haiki
        ''' <summary>
        ''' Twenty-five columns are reserved from here for the portion groups, so cut_cd lands at
        ''' h_bun1_start + 25. With the defaults (key at 0, h_bun1_start at 17) the groups use
        ''' columns 17 to 41 and cut_cd is 42. With pro_JskUseColCnt at 0, that is five groups of
        ''' five columns.
        ''' </summary>
        h_bun1_start
        cut_cd = h_bun1_start + 25
        cut_name
        gyo_cd
        gyo_name
        tanka
        tanka_tani
        tyouri_siji_txt
        tyouri_siji_btn
        deki_jyor_ryo
        zan_ryo_no
        zan_ryo_rt
        ''' <summary>
        ''' Two columns start here: the order quantity and its unit at htu_start + 1. That is why
        ''' nhn_start is placed two further on.
        ''' </summary>
        htu_start
        ''' <summary>
        ''' The delivery quantity and its unit also take two columns, so nhn_money follows at
        ''' nhn_start + 2.
        ''' </summary>
        nhn_start = htu_start + 2
        nhn_money = nhn_start + 2
        sanchi_cd
        sanchi_name
        biko
        zan_dekiagari_kg
        zan_zansyoku_kg
        zan_zanshoku_ritu
        simple_name
        seibun_more
        ''' <summary>
        ''' Only columns below eiyoka_hitori are built by subOvrInitFirst. The nutrition columns
        ''' from eiyoka_start onward are appended later by the edit class, in the order of the
        ''' output nutrition setting.
        ''' </summary>
        eiyoka_hitori
        eiyoka_start
        '栄養価列(出力栄養価設定の先頭からの並び)
        energy = eiyoka_start
        p
        kz
        nensyou
        ff
        shokuen
        ten
        k
        vc
        siokari
    End Enum

    ''' <summary>文字入力の列</summary>
    Protected Enum e_col_no_new
        ''' <summary>
        ''' These members carry the same numbers as the matching e_col_no members, so a column index
        ''' can be compared against either enum.
        ''' </summary>
        name = e_col_no.name
        simple_name = e_col_no.simple_name
        seibun_more = e_col_no.seibun_more
    End Enum

    ''' <summary>ボタン・ツールバーのメニューID(frmBaseEditOrg.pro_menu_id の値)</summary>
    Protected Enum e_label_no
        hitori_cnv = 430
        pfc = 510
        square = 520
    End Enum

    Protected Enum e_tool_no
        call_rcd = 110
        copy = 210
        edit1 = 211
        paste = 212
        delete_line = 222
        recycle_gen = 180
        recycle2_gen = 181
        shn_info = 189
        edit1_ryo = 410
        edit1_shn = 420
        eiyoka_select = 481
    End Enum

    ''' <summary>帳票プレビューの表示倍率</summary>
    Protected Enum e_syokki_ser_cd
        gen_pfc = 68
    End Enum
#End Region

#Region "変数"
    ''' <summary>
    ''' intCnt is both the number of registered columns and the next free index in intColNo.
    ''' subSetBtnCol grows the array one slot at a time.
    ''' </summary>
    Protected Structure srtBtnCol
        Dim intCnt As Integer
        Dim intColNo() As Integer
    End Structure

    ''' <summary>
    ''' Every delegating method in the delegation region dereferences this field directly. Only
    ''' subSetColNo and fncOvrGetEditFlg check it for Nothing first.
    ''' </summary>
    Protected pro_clsKonEditOrg As clsKonEdit
    Protected pro_clsKonEditJsk As clsKonEditJsk
    ''' <summary>
    ''' subOvrLineActionAfter forces the list back to pro_DefRowCnt + 1 rows, which is 31 with the
    ''' default of 30.
    ''' </summary>
    Protected pro_DefRowCnt As Integer = 30             '表示行数
    Protected pro_SetTaniCnt As Integer = 5             '一人分量グループ数
    ''' <summary>
    ''' pro_HitoribunColCnt + pro_UseColCnt is the group stride that subSetColNo uses. With 3 + 2
    ''' this gives the same five-column groups that subAddListCol builds.
    ''' </summary>
    Protected pro_HitoribunColCnt As Integer = 3        '一人分量の列数
    ''' <summary>
    ''' When this is 0, the use-volume start columns become -99. subSetRyoriMem then skips reading
    ''' u_vol and the use unit.
    ''' </summary>
    Protected pro_UseColCnt As Integer = 2              '使用量の列数
    ''' <summary>
    ''' In subAddListCol this widens each group from 5 to 5 + this value columns, adding the
    ''' actual-use columns at offsets 5 and 6. The group starts in subSetColNo do not read this
    ''' field.
    ''' </summary>
    Protected pro_JskUseColCnt As Integer = 0           '実績使用量の列数(実績画面)
    Protected pro_EiyokaCnt As Integer = 0
    Protected pro_EiyoSelectSql As String = ""
    Protected pro_max_mei_no As Integer = 0
    ''' <summary>
    ''' There is one entry per portion group (indexes 0 to 4). subSetColNo fills these arrays, and
    ''' subSetRyoriMem and subHitoriCnv read them.
    ''' </summary>
    Protected pro_intHitoriColStart(4) As Integer
    Protected pro_intUseColStart(4) As Integer
    ''' <summary>
    ''' Entries are indexed by tab index. subOvrTglClickMain ignores any tab index beyond 4.
    ''' </summary>
    Protected pro_BtnCol(4) As srtBtnCol                'タブ毎の表示列
#End Region

    ''' <summary>献立種別(0 のときは呼出し元のキーのまま)</summary>
    Public Property Prp_KonKind As e_kon_kind

#Region "初期処理"
    ''' <summary>
    ''' spdList の固定列(栄養価以外)を作成します。
    ''' </summary>
    Protected Overrides Sub subOvrInitFirst()
        Try
            ' A kind of 0 or less leaves the kind already held in pro_srtPrmkey untouched.
            If Prp_KonKind > 0 Then pro_srtPrmkey.kon_kind = Prp_KonKind
            spdList.subSetInit(e_spd_op_mode.nomal, False, 0, True, False, -1, -1, -1, 2, 20, _
                True, True, True, Nothing, False, False, e_col_no.ryo_ico, True, False, True, True, False, 0, True, False, False, False, False)
            ' subAddListCol always appends a column, so adding them in enum order makes each
            ' column's index equal its e_col_no value (0 to 65 here).
            For col As Integer = 0 To e_col_no.eiyoka_hitori - 1
                subAddListCol(col)
            Next
            ' The optional column arguments are omitted, so the edit class receives -99 for cut_cd
            ' and the other optional columns. If pro_clsKonEditOrg is not yet assigned, only the
            ' group start arrays are filled.
            subSetColNo(e_col_no.key, e_col_no.ryo_shn_inf, e_col_no.s_tani_no, e_col_no.s_tani_name, e_col_no.s_tani_kanzan, e_col_no.s_tani_tanka, _
                        e_col_no.k_h_g, e_col_no.k_naiyo, e_col_no.k_tanka, e_col_no.no, e_col_no.ryo_ico, e_col_no.shn_ico, e_col_no.ryo_no, e_col_no.name, _
                        e_col_no.kozuke, e_col_no.netusonn, e_col_no.haiki, e_col_no.h_bun1_start, e_col_no.eiyoka_hitori, e_col_no.eiyoka_start)
            ' This leaves the list in the same cleared exec state that subLineAction and
            ' subRyoLineDel restore in their Finally blocks.
            spdList.subSetExecFlg(False)
        Catch ex As clsShard.ThrowException
            ' A ThrowException already raised lower down only gets this method appended to its
            ' route before being rethrown. Any other exception is wrapped once below, so the error
            ' display shows the full call path.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' タブ毎の表示列(subOvrInitPkg)が決まった後、表示中タブの列を表示します。
    ''' </summary>
    Protected Overrides Sub subOvrInitAfter()
        ' The call moves focus to the list and scrolls to the first column, so the first shown tab
        ' opens at its left edge.
        subOvrTglClickMain(tabMain.SelectedIndex, True, False)
    End Sub

    ''' <summary>
    ''' 1列追加。見出しは2段(vbTab 区切り)。どのタブにも登録されない列は subOvrTglClickMain で非表示になります。
    ''' </summary>
    Private Sub subAddListCol(ByVal prm_col As Integer)
        ' These defaults are a locked text column 60 wide. An intDeci of 0 or more turns the
        ' column into a number column with that many decimal places.
        Dim strHead As String = ""
        Dim intWidth As Integer = 60
        Dim blnLock As Boolean = True
        Dim intDeci As Integer = -1     '-1:文字列
        With spdList
            Select Case prm_col
                ' Image, button and check columns are fully created inside their case and leave
                ' early. They never reach the text/number creation at the end.
                Case e_col_no.ryo_ico, e_col_no.shn_ico
                    .subSetInfImage(-1, -1, e_spd_inf_act.column_add, If(prm_col = e_col_no.ryo_ico, "読込" & vbTab & "料", "食品"), 25, False, True, Nothing, _
                                    e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, _
                                    If(prm_col = e_col_no.ryo_ico, My.Resources.ryoserch5, My.Resources.serch1).ToBitmap())
                    Exit Sub
                Case e_col_no.kozuke, e_col_no.tyouri_siji_btn
                    .subSetInfBtn(-1, -1, e_spd_inf_act.column_add, If(prm_col = e_col_no.kozuke, "個付", "指示"), 40, False, True, Nothing, _
                                  e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False)
                    Exit Sub
                Case e_col_no.netusonn
                    .subSetInfCheck(-1, -1, e_spd_inf_act.column_add, "熱" & vbTab & "損耗", 25, False, True, Nothing, _
                                    e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
                    Exit Sub
                Case e_col_no.no : strHead = "No" : intWidth = 30
                Case e_col_no.ryo_no : strHead = "料理" & vbTab & "番号" : intWidth = 40
                Case e_col_no.name : strHead = "料理名・食品名" : intWidth = 160 : blnLock = False
                Case e_col_no.haiki : strHead = "廃棄" & vbTab & "率" : intWidth = 45 : intDeci = 0
                ' The offset from h_bun1_start gives both the group number and the position within
                ' the group. For example, column 29 with a stride of 5 has offset 12, which is
                ' group 2 (header suffix "3") and position 2. Its header is therefore the gram
                ' column "一人分量 ｇ3". Group 0 gets no number suffix.
                Case e_col_no.h_bun1_start To e_col_no.cut_cd - 1
                    Dim intGrp As Integer = (prm_col - e_col_no.h_bun1_start) \ (5 + pro_JskUseColCnt)
                    Dim strNo As String = If(intGrp = 0, "", CStr(intGrp + 1))
                    Select Case (prm_col - e_col_no.h_bun1_start) Mod (5 + pro_JskUseColCnt)
                        Case 0 : strHead = "一人分量" & strNo : intWidth = 70 : intDeci = 2 : blnLock = False
                        Case 1 : strHead = "単位" : intWidth = 50
                        Case 2 : strHead = "一人分量" & vbTab & "ｇ" & strNo : intWidth = 70 : intDeci = 2 : blnLock = False
                        Case 3 : strHead = "使用量" & strNo : intWidth = 70 : intDeci = 2 : blnLock = False
                        ' Positions 5 and 6 only occur when pro_JskUseColCnt is at least 2.
                        Case 4, 6 : strHead = "単位" : intWidth = 50
                        Case 5 : strHead = "実績" & vbTab & "使用量" & strNo : intWidth = 70 : intDeci = 2 : blnLock = False
                    End Select
                Case e_col_no.cut_cd : strHead = "切方" : intWidth = 40 : intDeci = 0 : blnLock = False
                Case e_col_no.cut_name : strHead = "切り方" : intWidth = 100
                Case e_col_no.gyo_cd : strHead = "業者" : intWidth = 40 : intDeci = 0 : blnLock = False
                Case e_col_no.gyo_name : strHead = "業者名" : intWidth = 120
                Case e_col_no.tanka : strHead = "単価" : intWidth = 80 : intDeci = 2 : blnLock = False
                Case e_col_no.tanka_tani : strHead = "単価" & vbTab & "単位" : intWidth = 50
                Case e_col_no.tyouri_siji_txt : strHead = "調理指示" : intWidth = 260
                Case e_col_no.deki_jyor_ryo : strHead = "出来上がり" & vbTab & "重量" : intDeci = 2 : intWidth = 80
                Case e_col_no.zan_ryo_no, e_col_no.zan_dekiagari_kg : strHead = "残食量" : intDeci = 2 : intWidth = 70 : blnLock = False
                Case e_col_no.zan_ryo_rt, e_col_no.zan_zanshoku_ritu : strHead = "残食率" : intDeci = 1 : intWidth = 60
                Case e_col_no.zan_zansyoku_kg : strHead = "残食" & vbTab & "kg" : intDeci = 2 : intWidth = 70 : blnLock = False
                Case e_col_no.htu_start, e_col_no.nhn_start
                    strHead = If(prm_col = e_col_no.htu_start, "発注量", "納品量") : intDeci = 2 : intWidth = 70 : blnLock = False
                Case e_col_no.htu_start + 1, e_col_no.nhn_start + 1 : strHead = "単位" : intWidth = 50
                Case e_col_no.nhn_money : strHead = "納品金額" : intDeci = 0 : intWidth = 80
                Case e_col_no.sanchi_cd : strHead = "産地" : intDeci = 0 : intWidth = 40 : blnLock = False
                Case e_col_no.sanchi_name : strHead = "産地名" : intWidth = 100
                Case e_col_no.biko : strHead = "備考" : intWidth = 150 : blnLock = False
                ' Columns 0 to 8, simple_name and seibun_more fall through to here as narrow
                ' locked text columns with an empty header.
                Case Else
                    '非表示のキー項目
                    .subSetInfText(-1, -1, e_spd_inf_act.column_add, "", 10, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center)
                    Exit Sub
            End Select
            If intDeci < 0 Then
                .subSetInfText(-1, -1, e_spd_inf_act.column_add, strHead, intWidth, blnLock, True, Nothing, e_alm_hzn.left, e_alm_vcl.center)
            Else
                .subSetInfNumber(-1, -1, e_spd_inf_act.column_add, strHead, intWidth, blnLock, True, Nothing, e_alm_hzn.right, e_alm_vcl.center, _
                                 0, "", False, 0, False, Nothing, intDeci, 9999999.99, 0, False, 1, "")
            End If
        End With
    End Sub

    ''' <summary>
    ''' 列番号を献立編集クラスへ渡し、一人分量・使用量グループの先頭列を求めます。
    ''' 省略した列は -99(なし)。
    ''' </summary>
    Public Overridable Sub subSetColNo( _
      ByVal prm_key As Integer, ByVal prm_ryo_shn_inf As Integer, ByVal prm_s_tani_no As Integer, ByVal prm_s_tani_name As Integer, _
      ByVal prm_s_tani_kanzan As Integer, ByVal prm_s_tani_tanka As Integer, ByVal prm_k_h_g As Integer, ByVal prm_k_naiyo As Integer, _
      ByVal prm_k_tanka As Integer, ByVal prm_no As Integer, ByVal prm_ryo_ico As Integer, ByVal prm_shn_ico As Integer, _
      ByVal prm_ryo_no As Integer, ByVal prm_name As Integer, ByVal prm_kozuke As Integer, ByVal prm_netusonn As Integer, _
      ByVal prm_haiki As Integer, ByVal prm_hitori_start As Integer, ByVal prm_eiyoka_hitori As Integer, ByVal prm_eiyoka_start As Integer, _
      Optional ByVal prm_cut_cd As Integer = -99, Optional ByVal prm_cut_name As Integer = -99, _
      Optional ByVal prm_gyo_cd As Integer = -99, Optional ByVal prm_gyo_name As Integer = -99, _
      Optional ByVal prm_tanka As Integer = -99, Optional ByVal prm_tanka_tani As Integer = -99, _
      Optional ByVal prm_tyouri_siji_txt As Integer = -99, Optional ByVal tyouri_siji_btn As Integer = -99, _
      Optional ByVal prm_htu_start As Integer = -99, Optional ByVal prm_nhn_start As Integer = -99, _
      Optional ByVal prm_nhn_money As Integer = -99, Optional ByVal prm_sanchi_cd As Integer = -99, _
      Optional ByVal prm_sanchi_name As Integer = -99, Optional ByVal prm_biko As Integer = -99, _
      Optional ByVal prm_zan_dekiagari_kg As Integer = -99, Optional ByVal prm_zan_zansyoku_kg As Integer = -99, _
      Optional ByVal prm_zan_zanshoku_ritu As Integer = -99)
        Try
            ' Group starts are spaced by the stride. With prm_hitori_start 17 and the 3 + 2
            ' defaults they are 17, 22, 27, 32 and 37, and the use-volume starts are 20, 25, 30,
            ' 35 and 40.
            For i As Integer = 0 To pro_intHitoriColStart.Length - 1
                pro_intHitoriColStart(i) = prm_hitori_start + i * (pro_HitoribunColCnt + pro_UseColCnt)
                pro_intUseColStart(i) = If(pro_UseColCnt > 0, pro_intHitoriColStart(i) + pro_HitoribunColCnt, -99)
            Next
            ' The edit class is told only the columns up to tyouri_siji_btn.
            If pro_clsKonEditOrg IsNot Nothing Then
                pro_clsKonEditOrg.subSetColNo(prm_key, prm_ryo_shn_inf, prm_s_tani_no, prm_s_tani_name, prm_s_tani_kanzan, prm_s_tani_tanka, _
                    prm_k_h_g, prm_k_naiyo, prm_k_tanka, prm_no, prm_ryo_ico, prm_shn_ico, prm_ryo_no, prm_name, prm_kozuke, prm_netusonn, _
                    prm_haiki, prm_hitori_start, prm_eiyoka_hitori, prm_eiyoka_start, prm_cut_cd, prm_cut_name, prm_gyo_cd, prm_gyo_name, _
                    prm_tanka, prm_tanka_tani, prm_tyouri_siji_txt, tyouri_siji_btn)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' タブ(prm_intIndex)に表示する列を登録します。
    ''' </summary>
    Protected Sub subSetBtnCol(ByVal prm_intIndex As Integer, ByVal prm_colNo As Integer)
        ' Each call appends one column to the tab's list. Registering the same column twice only
        ' shows it twice, which has no visible effect.
        Dim col_idx As Integer = pro_BtnCol(prm_intIndex).intCnt
        ReDim Preserve pro_BtnCol(prm_intIndex).intColNo(col_idx)
        pro_BtnCol(prm_intIndex).intColNo(col_idx) = prm_colNo
        pro_BtnCol(prm_intIndex).intCnt += 1
    End Sub

    ''' <summary>
    ''' 環境項目の数値コントロールへ値を設定します(空・数値以外は空欄)。
    ''' </summary>
    Protected Sub subSetEnvNumCtl(ByVal prm_ctl As uscComNum, ByVal prm_value As String)
        ' An empty string is not numeric, so blank settings leave the control empty rather than
        ' showing 0.
        If IsNumeric(prm_value) Then
            prm_ctl.Prp_Value = CDec(prm_value)
        Else
            prm_ctl.Prp_Text = ""
        End If
    End Sub
#End Region

#Region "タブ切替"
    Private Sub tabMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.SelectedIndexChanged
        Try
            ' The tab can change before subOvrInitFirst has built any columns. Nothing is shown
            ' until then.
            If spdList.Prp_ColCnt = 0 Then Exit Sub
            subOvrTglClickMain(tabMain.SelectedIndex)
        Catch ex As clsShard.ThrowException
            ' As an event handler this is the top of the call chain, so errors are displayed here
            ' instead of rethrown.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exTrp As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTrp.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' タブに登録した列だけを表示し、画面毎の配置(subOvrTglClickSub)を行います。
    ''' </summary>
    ''' <param name="prm_focus">一覧へフォーカスを移す</param>
    ''' <param name="prm_keep_pos">表示位置(左端列)を保つ</param>
    Protected Overridable Sub subOvrTglClickMain(ByVal prm_Index As Integer, Optional ByVal prm_focus As Boolean = True, Optional ByVal prm_keep_pos As Boolean = False)
        Try
            ' An index outside pro_BtnCol leaves the current column visibility unchanged.
            If prm_Index < 0 OrElse prm_Index > pro_BtnCol.Length - 1 Then Exit Sub
            With pro_BtnCol(prm_Index)
                ' Hiding every column first (including the nutrition columns added later) means
                ' that only the columns registered for this tab are shown. A column registered for
                ' no tab stays hidden.
                spdList.subSetColVisible(0, spdList.Prp_ColCnt - 1, False)
                For i As Integer = 0 To .intCnt - 1
                    spdList.subSetColVisible(.intColNo(i), .intColNo(i), True)
                Next
                ' A tab with no registered columns hides the whole list. The focus request at the
                ' end is then skipped.
                spdList.Visible = .intCnt > 0
            End With
            ' Callers that change rows or columns pass prm_keep_pos True, so the user's horizontal
            ' scroll position survives the refresh.
            If Not prm_keep_pos Then spdList.subSetLeftCol(0)
            subOvrTglClickSub(prm_Index)
            '栄養価タブの合計行は一覧のすぐ下、固定列の右（一人分量の列）から一覧の右端までに置く
            If tabMain.SelectedTab Is tabPageEiyoka Then
                ' The total grid starts to the right of the frozen columns so that its cells line
                ' up under the scrolling columns. spdList's position is shifted by the tab control
                ' and tab page offsets to get the total grid's coordinates.
                Dim intFrozenW As Integer = spdList.fncGetFrozenWidth
                spdListTotal.SetBounds(spdList.Left - tabMain.Left - tabPageEiyoka.Left + intFrozenW, spdList.Bottom - tabMain.Top - tabPageEiyoka.Top, spdList.Width - intFrozenW, spdListTotal.Height)
            End If
            If prm_focus AndAlso spdList.Visible Then spdList.Focus()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>画面毎のタブ切替処理。既定は編集開始列の切替のみ。</summary>
    Protected Overridable Sub subOvrTglClickSub(ByVal prm_Index As Integer)
        ' Tab 0 starts editing at the dish-load icon column; every other tab starts at the dish
        ' number column.
        spdList.subSetEditStartColNo(If(prm_Index = 0, e_col_no.ryo_ico, e_col_no.ryo_no))
    End Sub

    ''' <summary>料理・食品アイコン列の設定</summary>
    Protected Overridable Sub subOvrSetIconCol(ByVal prm_act As e_spd_inf_act)
        ' The action is column_set when called after the row count is reset, so the images are
        ' applied to the rows the list now holds.
        spdList.subSetInfImage(e_col_no.ryo_ico, -1, prm_act, "読込" & vbTab & "料", 25, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, _
                               0, "", False, 0, False, Nothing, My.Resources.ryoserch5.ToBitmap())
        spdList.subSetInfImage(e_col_no.shn_ico, -1, prm_act, "食品", 25, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, _
                               0, "", False, 0, False, Nothing, My.Resources.serch1.ToBitmap())
    End Sub
#End Region

#Region "献立編集クラスへの委譲(実績画面で差し替え)"
    ''' <summary>
    ''' Each delegate here forwards to pro_clsKonEditOrg, and the actual-results screen overrides
    ''' them to use its own edit class. They assume pro_clsKonEditOrg is assigned.
    ''' </summary>
    Protected Overridable Sub subOvrSetEiyoTtlCalc()
        pro_clsKonEditOrg.subSetEiyoTtlCalc()
    End Sub

    Protected Overridable Function fncOvrGetRowKind(ByVal prm_row_no) As e_kon_row_kind
        Return pro_clsKonEditOrg.fncGetRowKind(prm_row_no)
    End Function

    Public Overridable Sub subOvrSetRyoriMei(ByVal dt As DataTable, ByVal prm_read_mode As e_konmei_read_mode, Optional ByVal prm_start_row As Integer = 1)
        pro_clsKonEditOrg.subSetRyoriMei(dt, prm_read_mode, prm_start_row)
    End Sub

    Protected Overridable Sub subOvrSetHitori_g(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_Hitori_g As Double, _
                                                ByVal prm_netu As Boolean, Optional ByVal prm_ttl_calc As Boolean = False)
        ' The gram value arrives as Double and is converted to Decimal before it reaches the edit
        ' class.
        pro_clsKonEditOrg.subSetHitori_g(prm_intRow, prm_intCol, CDec(prm_Hitori_g), prm_netu, prm_ttl_calc)
    End Sub

    Protected Overridable Function fncOvrGetKodukeInf(ByVal prm_intRow As Integer) As clsShard.srtKoduke()
        ' The second argument tells the edit class whether use-volume columns exist on this
        ' screen.
        Return pro_clsKonEditOrg.fncGetKodukeInf(prm_intRow, pro_UseColCnt > 0)
    End Function

    Protected Overridable Sub subOvrTtlSet(Optional ByVal prm_formula_set As Boolean = False)
        pro_clsKonEditOrg.subOvrTtlSet(prm_formula_set)
    End Sub

    Protected Overridable Function fncOvrGetEditFlg() As Boolean
        Return pro_clsKonEditOrg IsNot Nothing AndAlso pro_clsKonEditOrg.pub_blnEditFlg
    End Function

    Protected Overridable Sub subOvrSetEditFlg(Optional ByVal prm_edit_flg As Boolean = True)
        pro_clsKonEditOrg.pub_blnEditFlg = prm_edit_flg
    End Sub

    ''' <summary>終了時、一覧の編集状態を画面の編集フラグへ反映します。</summary>
    Protected Overrides Sub subOvrFormCloseBefore()
        ' This can only raise the screen's edit flag, never clear it. An earlier unsaved change is
        ' therefore still reported on close.
        If fncOvrGetEditFlg() Then pro_blnEditFlg = True
    End Sub
#End Region

#Region "行操作"
    Protected Overrides Sub subOvrLineIns()
        subLineAction(e_spd_lst_act.ins)
    End Sub

    Protected Overrides Sub subOvrLineDel()
        subLineAction(e_spd_lst_act.del)
    End Sub

    ''' <summary>
    ''' Clearing is a delete followed by inserting the same number of rows. The cleared block stays
    ''' in place and rows below it do not move.
    ''' </summary>
    Protected Overrides Sub subOvrLineClr()
        subLineAction(e_spd_lst_act.clr)
    End Sub

    ''' <summary>
    ''' 選択範囲の行挿入・削除・クリア(削除して同数挿入)。
    ''' </summary>
    Private Sub subLineAction(ByVal prm_act As e_spd_lst_act)
        ' The active row and the top row are saved before rows shift, so the Finally block can put
        ' the view back where the user was.
        Dim intActiveRow As Integer = spdList.fncGetActiveRowIndex
        Dim intTopRow As Integer = spdList.fncGetTopRow
        spdList.subSetExecFlg(True)
        Try
            ' Each selected block is handled separately. For a clear, the delete and the insert
            ' use the same row range.
            For Each sel As clsShard.srtListSelection In spdList.fncGetSelection
                If prm_act <> e_spd_lst_act.ins Then
                    spdList.subListAction(e_spd_lst_act.del, sel.row_no, sel.row_no + sel.row_cnt - 1, True, e_col_no.no, 1)
                End If
                If prm_act <> e_spd_lst_act.del Then
                    spdList.subListAction(e_spd_lst_act.ins, sel.row_no, sel.row_no + sel.row_cnt - 1, True, e_col_no.no, 1)
                End If
            Next
            ' Renumbering, row count repair and totals run once after all blocks, not per block.
            subOvrLineActionAfter()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' This restore runs even when an action fails, so the list is never left in the exec
            ' state.
            spdList.subSetTopRow(intTopRow)
            spdList.subSetActiveCell(intActiveRow, spdList.fncGetActiveColIndex, e_focus_set.fcs_none)
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' 行操作の後処理：料理番号の振り直し、行数の復元、合計再計算、編集フラグ。
    ''' </summary>
    Protected Overridable Sub subOvrLineActionAfter()
        Try
            ' Dish numbers are renumbered first because subSetKonMem and subSetRyoriMem treat any
            ' row with a dish number as a dish boundary.
            subSetRyoriNoAll()
            ' Inserting or deleting changes the row count; the list is set back to pro_DefRowCnt +
            ' 1 rows. For example, deleting 3 of 31 rows leaves 28, which is set back to 31. The
            ' No column and the icon images are then reapplied to the resized list.
            If spdList.Prp_RowCnt <> pro_DefRowCnt + 1 Then
                spdList.subSetRowCnt(pro_DefRowCnt + 1)
                spdList.subSetAutoNo(e_col_no.no, 1)
                subOvrSetIconCol(e_spd_inf_act.column_set)
            End If
            ' Visibility is reapplied after the structural change without moving focus or the
            ' horizontal scroll.
            subOvrTglClickMain(tabMain.SelectedIndex, False, True)
            ' Totals are recalculated with prm_formula_set True, because the rows feeding them
            ' have moved.
            subOvrTtlSet(True)
            subOvrSetEditFlg(True)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' アクティブ行の料理(料理行と続く食品行)を削除します。
    ''' </summary>
    Protected Sub subRyoLineDel()
        Try
            Dim intFrom As Integer = spdList.fncGetActiveRowIndex
            ' The walk goes upward from the active row to the nearest dish row, so a food row
            ' selects the dish it belongs to. If there is no dish row above (or no active row),
            ' nothing is deleted.
            Do While intFrom >= 0 AndAlso fncOvrGetRowKind(intFrom) <> e_kon_row_kind.ryo
                intFrom -= 1
            Loop
            If intFrom < 0 Then Exit Sub
            Dim intTo As Integer = intFrom
            ' The range extends to the last non-blank row before the next dish row. For example,
            ' with a dish at 3, foods at 4 and 5, a blank at 6 and a dish at 7, rows 3 to 5 are
            ' deleted and the blank row is kept.
            For r As Integer = intFrom + 1 To spdList.Prp_RowCnt - 1
                Dim kind As e_kon_row_kind = fncOvrGetRowKind(r)
                If kind = e_kon_row_kind.ryo Then Exit For
                If kind <> e_kon_row_kind.blank Then intTo = r
            Next
            ' The Finally block clears the exec flag even if the delete or the follow-up
            ' processing fails.
            spdList.subSetExecFlg(True)
            spdList.subListAction(e_spd_lst_act.del, intFrom, intTo, True, e_col_no.no, 1)
            subOvrLineActionAfter()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>料理行に上から 1,2,3… の料理番号を振り直します。</summary>
    Protected Sub subSetRyoriNoAll()
        ' Only dish rows are numbered, counting from the top. For example, dish rows at 0, 5 and 9
        ' get 1, 2 and 3. Other rows keep whatever text their dish number cell has.
        Dim intNo As Integer = 0
        For r As Integer = 0 To spdList.Prp_RowCnt - 1
            If fncOvrGetRowKind(r) = e_kon_row_kind.ryo Then
                intNo += 1
                spdList.subSetText(r, e_col_no.ryo_no, intNo.ToString)
            End If
        Next
    End Sub
#End Region

#Region "料理行"
    ''' <summary>
    ''' 料理行を書き込みます。調理形態は key 列のタグ(大分類 Tab 小分類)、かなは料理名のタグ、
    ''' 調理指示は指示ボタン列のタグに保持します。
    ''' </summary>
    Protected Sub subSetRyoriList(ByVal prm_intRow As Integer, ByVal prm_t_dai As String, ByVal prm_t_sho As String, _
                                  ByVal prm_name As String, ByVal prm_kana As String, ByVal prm_tyori_siji As String)
        spdList.subSetText(prm_intRow, e_col_no.name, prm_name)
        ' The kana and the cooking style codes are kept in cell tags, not in visible cells.
        ' subSetRyoriMem reads them back from the same tags and splits the key tag on the tab
        ' character.
        spdList.subSetTag(prm_intRow, e_col_no.name, prm_kana)
        spdList.subSetTag(prm_intRow, e_col_no.key, prm_t_dai & Chr(9) & prm_t_sho)
        ' The button column's tag holds the master copy of the instruction. subSetThoSijiAll
        ' copies it into the visible text column.
        spdList.subSetTag(prm_intRow, e_col_no.tyouri_siji_btn, prm_tyori_siji)
    End Sub

    ''' <summary>料理行の調理指示(タグ)を調理指示欄へ表示します。</summary>
    Protected Sub subSetThoSijiAll()
        For r As Integer = 0 To spdList.Prp_RowCnt - 1
            If fncOvrGetRowKind(r) = e_kon_row_kind.ryo Then
                ' Concatenating with "" turns a missing tag into an empty string.
                spdList.subSetText(r, e_col_no.tyouri_siji_txt, "" & spdList.fncGetTag(r, e_col_no.tyouri_siji_btn))
            End If
        Next
    End Sub

    ''' <summary>調理指示ボタン：料理行の調理指示を調理指示設定画面(frmThoriSijiSet)で入力します。閉じたときは元のままです。</summary>
    Private Sub spdList_evtButtonClicked(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        ' The button only acts on a dish row's instruction column. Clicks elsewhere, and button
        ' clicks on food rows, are ignored.
        If prm_intCol <> e_col_no.tyouri_siji_btn OrElse fncOvrGetRowKind(prm_intRow) <> e_kon_row_kind.ryo Then Exit Sub
        ' The current instruction is handed to the dialog as its key. The result is read from
        ' prm_ary_key(0) only when the dialog reports a selection.
        pro_srtPrmkey.subSetPrmKey("" & spdList.fncGetTag(prm_intRow, e_col_no.tyouri_siji_btn))
        pro_clsCom.subShowNextForm(Me, "frmThoriSijiSet", pro_srtPrmkey, False, True, True, True)
        If pro_srtPrmkey.selected = False Then Exit Sub
        Dim strSiji As String = "" & pro_srtPrmkey.prm_ary_key(0)
        spdList.subSetTag(prm_intRow, e_col_no.tyouri_siji_btn, strSiji)
        spdList.subSetText(prm_intRow, e_col_no.tyouri_siji_txt, strSiji)
        subOvrSetEditFlg(True)
    End Sub

    ''' <summary>
    ''' 一覧の料理を登録用構造体 pro_srtPrmkey.kon へ移します。
    ''' </summary>
    Protected Overridable Sub subSetKonMem()
        Dim intSelects As Integer = 0
        Dim intMax As Integer = 0
        Try
            ' The array is rebuilt from scratch, with one entry per row that has a dish number, in
            ' row order.
            pro_srtPrmkey.kon = Nothing
            For i As Integer = 0 To spdList.Prp_RowCnt - 1
                Dim strRyoNo As String = spdList.fncGetText(i, e_col_no.ryo_no, True)
                If strRyoNo.Length > 0 Then
                    ReDim Preserve pro_srtPrmkey.kon(intSelects)
                    pro_srtPrmkey.kon(intSelects).save_mode = e_save_mode.ins
                    ' intMax is shared across all dishes, and renumbering is requested. New detail
                    ' numbers therefore run on across the whole menu: a dish with two foods gets 1
                    ' and 2, and the next dish with three foods gets 3, 4 and 5. A non-numeric
                    ' dish number makes Integer.Parse throw, which is wrapped below.
                    subSetRyoriMem(pro_srtPrmkey.kon(intSelects), intMax, i, Integer.Parse(strRyoNo), False, True)
                    intSelects += 1
                End If
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' prm_row_no の料理と、次の料理行までの食品行を ryo_data へ読み込みます。
    ''' 個付のある食品は本体の量を 0 とし、個付毎の明細を後ろへ追加します。
    ''' </summary>
    Protected Overridable Sub subSetRyoriMem(ByRef ryo_data As clsShard.srtRyori, ByRef prm_max_mei_no As Integer, ByVal prm_row_no As Integer, _
                                             Optional ByVal prm_ryo_no As Integer = 0, Optional ByVal prm_ryo_name_set As Boolean = False, _
                                             Optional ByVal prm_renum As Boolean = False)
        Try
            Dim intMaxMeiNo As Integer = prm_max_mei_no
            Dim intShnCnt As Integer = 0
            Dim intStart As Integer
            Dim intEnd As Integer

            ' A positive prm_ryo_no means prm_row_no is the dish row, and its header fields are
            ' read. Otherwise the header is blanked and reading starts after the row if it is a
            ' dish row, or at the row itself if not.
            If prm_ryo_no > 0 Then
                ryo_data.work_row_no = prm_row_no
                ryo_data.ryo_no = prm_ryo_no
                ryo_data.name = spdList.fncGetText(prm_row_no, e_col_no.name, True)
                ryo_data.kana = "" & spdList.fncGetTag(prm_row_no, e_col_no.name)
                ' Splitting an empty tag yields one empty element, so aryKey(0) always exists.
                ' Missing or non-numeric codes become 0.
                Dim aryKey() As String = ("" & spdList.fncGetTag(prm_row_no, e_col_no.key)).Split(Chr(9))
                ryo_data.t_dai = If(IsNumeric(aryKey(0)), CInt(aryKey(0)), 0)
                ryo_data.t_sho = If(aryKey.Length > 1 AndAlso IsNumeric(aryKey(1)), CInt(aryKey(1)), 0)
                ryo_data.tyori_siji = spdList.fncGetText(prm_row_no, e_col_no.tyouri_siji_txt, True)
                intStart = prm_row_no + 1
            Else
                ryo_data.ryo_no = 0
                ryo_data.name = ""
                ryo_data.kana = ""
                ryo_data.tyori_siji = ""
                intStart = If(fncOvrGetRowKind(prm_row_no) = e_kon_row_kind.ryo, prm_row_no + 1, prm_row_no)
            End If
            ryo_data.shn = Nothing
            intEnd = intStart

            ' Reading stops at the next row with a dish number. Rows whose kind compares below
            ' shn, such as blank rows, are skipped but still count toward the row span.
            For r As Integer = intStart To spdList.Prp_RowCnt - 1
                If spdList.fncGetText(r, e_col_no.ryo_no, True).Length > 0 Then Exit For
                If fncOvrGetRowKind(r) < e_kon_row_kind.shn Then Continue For
                ReDim Preserve ryo_data.shn(intShnCnt)
                Dim k As Integer = intShnCnt
                Dim strKey As String = spdList.fncGetText(r, e_col_no.key, True)
                ' The food info cell is expected to hold three tab-separated parts: group, code
                ' and branch. Indexes 1 and 2 are read unconditionally.
                Dim aryShn() As String = spdList.fncGetText(r, e_col_no.ryo_shn_inf, True).Split(Chr(9))
                Dim aryKoduke() As clsShard.srtKoduke = fncOvrGetKodukeInf(r)
                Dim intMeiNo As Integer
                With ryo_data.shn(k)
                    ' A new number is taken from the running maximum when renumbering or when the
                    ' row has no key yet; such lines are marked for insert. Otherwise the row's
                    ' key is reused and the line is marked for update.
                    If prm_renum OrElse strKey.Length = 0 Then
                        intMaxMeiNo += 1
                        intMeiNo = intMaxMeiNo
                        .save_mode = e_save_mode.ins
                    Else
                        intMeiNo = Integer.Parse(strKey)
                        .save_mode = e_save_mode.upd
                    End If
                    ' disp_no counts rows from intStart, including skipped rows. For example, with
                    ' intStart 4 and foods at 4 and 6, disp_no is 1 and 3.
                    .disp_no = r - intStart + 1
                    .mei_no = If(prm_ryo_name_set, .disp_no, intMeiNo)
                    ' There is one hitori entry per portion group. Its elements start at their
                    ' default values.
                    ReDim .hitori(4)
                    .shnGun = aryShn(0)
                    .shnCode = aryShn(1)
                    .shnEda = aryShn(2)
                    ' The unit codes are taken from the tags of group 0's unit columns only.
                    .h_tani = spdList.fncGetTag(r, pro_intHitoriColStart(0) + 1)
                    .u_tani = If(pro_UseColCnt > 0, spdList.fncGetTag(r, pro_intUseColStart(0) + 1), 0)
                    .koduke_flg = If(aryKoduke Is Nothing, 0, 1)
                    .koduke_no = 0
                    .koduke_naiyo = 0
                    ' A food with individual portions keeps its portion amounts and unit price at
                    ' their defaults (0) on this main line. The amounts go on the lines added
                    ' below.
                    If aryKoduke Is Nothing Then
                        For i As Integer = 0 To 4
                            .hitori(i).h_bun = fncGetDec(r, pro_intHitoriColStart(i))
                            .hitori(i).h_g = fncGetDec(r, pro_intHitoriColStart(i) + 2)
                            If pro_UseColCnt > 0 Then .hitori(i).u_vol = fncGetDec(r, pro_intUseColStart(i))
                        Next
                        .tanka = fncGetDec(r, e_col_no.tanka)
                    End If
                    .netu = spdList.fncGetCheck(r, e_col_no.netusonn)
                    .cut_cd = CInt(fncGetDec(r, e_col_no.cut_cd))
                    .gyo_cd = CInt(fncGetDec(r, e_col_no.gyo_cd))
                End With
                ' Each individual portion with a positive count becomes an extra line. It is
                ' copied from the main line, so it shares its detail number, codes, units, cut and
                ' supplier.
                If aryKoduke IsNot Nothing Then
                    For Each kd As clsShard.srtKoduke In aryKoduke
                        If kd.naiyo <= 0 Then Continue For
                        intShnCnt += 1
                        ReDim Preserve ryo_data.shn(intShnCnt)
                        ryo_data.shn(intShnCnt) = ryo_data.shn(k)
                        With ryo_data.shn(intShnCnt)
                            ' Copying the structure shares the main line's hitori array. ReDim
                            ' gives the new line its own array, so the main line's zero amounts
                            ' are not overwritten.
                            ReDim .hitori(4)
                            .save_mode = kd.upd_flg
                            .koduke_flg = 1
                            .koduke_no = kd.koduke_no
                            .koduke_naiyo = kd.naiyo
                            .tanka = kd.tanka
                            .hitori(0).h_bun = kd.h_bun
                            ' The grams are the per-piece amount times the count. For example, 0.5
                            ' × 3 gives 1.5. Only group 0 is filled.
                            .hitori(0).h_g = kd.h_bun * kd.naiyo
                            If pro_UseColCnt > 0 Then .hitori(0).u_vol = kd.use_vol
                        End With
                    Next
                End If
                ' This moves past the main line. Any individual portion lines were already counted
                ' in the loop above.
                intShnCnt += 1
                intEnd = r + 1
            Next
            ' mei_cnt is the span of rows from intStart to the last food row, including skipped
            ' rows between foods. It is not the length of shn, which can be longer when individual
            ' portions were added.
            ryo_data.mei_cnt = intEnd - intStart
            ' The updated maximum goes back to the caller, so the next dish continues numbering
            ' from it.
            prm_max_mei_no = intMaxMeiNo
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>数値セルの値(空は 0)</summary>
    Private Function fncGetDec(ByVal prm_row As Integer, ByVal prm_col As Integer) As Decimal
        Dim obj As Object = spdList.fncGetValue(prm_row, prm_col, True)
        ' Empty or non-numeric cells read as 0, so callers can do arithmetic without checking.
        Return If(IsNumeric(obj), CDec(obj), 0D)
    End Function
#End Region

#Region "ツール"
    ''' <summary>
    ''' 一人分量変換：料理毎の乗率(frmHitoriCnv)で一人分量と g を換算し、栄養価を再計算します。
    ''' 呼出し前に subSetKonMem で pro_srtPrmkey.kon を作成しておきます。
    ''' </summary>
    Protected Sub subHitoriCnv()
        Try
            ' Without the dish list from subSetKonMem there are no ratios to apply, so nothing
            ' happens.
            If pro_srtPrmkey.kon Is Nothing OrElse pro_srtPrmkey.kon.Length = 0 Then Exit Sub
            pro_clsCom.subShowNextForm(Me, "frmHitoriCnv", pro_srtPrmkey, False)
            If pro_srtPrmkey.selected = False Then Exit Sub
            ' Joining then re-splitting gives one ratio per dish, whether the dialog returns one
            ' tab-separated string or separate elements. Both {"1.5" Tab "2"} and {"1.5", "2"}
            ' give 1.5 for dish 0 and 2 for dish 1.
            Dim aryRitu() As String = String.Join(vbTab, pro_srtPrmkey.prm_ary_key).Split(CChar(vbTab))
            spdList.subSetExecFlg(True)
            ' Extra ratios or extra dishes are ignored. A non-numeric ratio leaves that dish
            ' unchanged.
            For k As Integer = 0 To Math.Min(aryRitu.Length, pro_srtPrmkey.kon.Length) - 1
                If Not IsNumeric(aryRitu(k)) Then Continue For
                Dim decRitu As Decimal = CDec(aryRitu(k))
                ' work_row_no is the dish's row as recorded by subSetRyoriMem. The scan covers
                ' that dish's food rows up to the next dish number.
                For r As Integer = pro_srtPrmkey.kon(k).work_row_no + 1 To spdList.Prp_RowCnt - 1
                    If spdList.fncGetText(r, e_col_no.ryo_no, True).Length > 0 Then Exit For
                    If fncOvrGetRowKind(r) < e_kon_row_kind.shn Then Continue For
                    For g As Integer = 0 To pro_SetTaniCnt - 1
                        Dim intCol As Integer = pro_intHitoriColStart(g)
                        ' A zero portion stays zero. Non-zero values are scaled and rounded to two
                        ' decimals with Math.Round's default banker's rounding, so 1.5 × 1.25 =
                        ' 1.875 becomes 1.88. The gram column is always recalculated.
                        If fncGetDec(r, intCol) <> 0 Then spdList.subSetValue(r, intCol, Math.Round(fncGetDec(r, intCol) * decRitu, 2))
                        Dim decG As Decimal = Math.Round(fncGetDec(r, intCol + 2) * decRitu, 2)
                        spdList.subSetValue(r, intCol + 2, decG)
                        ' Only group 0's grams feed the per-row nutrition update, with totals
                        ' deferred. The totals are recalculated once after all dishes.
                        If g = 0 Then subOvrSetHitori_g(r, intCol + 2, decG, spdList.fncGetCheck(r, e_col_no.netusonn), False)
                    Next
                Next
            Next
            subOvrTtlSet(True)
            subOvrSetEditFlg(True)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' 出力栄養価設定：設定画面の後、栄養価列を作り直してタブ毎の表示列を登録し直します。
    ''' </summary>
    Protected Overridable Sub subOvrEiyokaSelect()
        ' The screen mode is switched to the nutrition selection mode for the dialog and put back
        ' right after it closes.
        Dim gmn_prt_no As e_gmn_prt_no = pro_srtPrmkey.gmn_prt_no
        Try
            pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.g_eiyoka_sel
            pro_clsCom.subShowNextForm(Me, "frmEditEiyo", pro_srtPrmkey, True, True, True, True)
            pro_srtPrmkey.gmn_prt_no = gmn_prt_no
            Me.Cursor = Cursors.WaitCursor
            ' The nutrition columns are rebuilt and their count is kept. The tab registrations
            ' that refer to them must then be redone.
            pro_EiyokaCnt = pro_clsKonEditOrg.fncAddColEiyoka(False, True)
            ' ReDim without Preserve empties every tab's column list, so subOvrInitPkg registers
            ' columns again without duplicating the old entries.
            ReDim pro_BtnCol(4)
            subOvrInitPkg()
            subOvrTtlSet(True)
            ' The list is redisplayed for the current tab without moving focus or the horizontal
            ' scroll.
            subOvrTglClickMain(tabMain.SelectedIndex, False, True)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' The wait cursor is cleared even when rebuilding fails.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

End Class
