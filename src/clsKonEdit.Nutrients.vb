' Builds and maintains the nutrient columns of the list grid spdList and of its total grid
' spdListTotal, and handles unit selection on list rows. fncAddColEiyoka loads the default
' nutrient definitions from the database, adds one column per nutrient to both grids, fills
' pro_eiyoka and sets col_no on the six main nutrients. It must run before subSetEiyoTtlCalc,
' which relies on pro_EiyokaCnt and those col_no values to copy totals into spdListTotal and
' pro_uscEiyokaMain. fncGetKodukeInf unpacks tab-separated per-row storage data from cell texts
' and tags into srtKoduke records. subHitoriTaniSelect toggles which of three adjacent cells can
' be edited and passes the chosen unit on to each usage column through subYtiUseTaniSelect.
Option Explicit On

Imports System.Drawing

Partial Public Class clsKonEdit


    #Region "栄養価列を追加"
    ''' <summary>
    ''' 栄養価列を追加
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function fncAddColEiyoka(Optional ByVal prm_lock As Boolean = False, _
                                                       Optional ByVal prm_remove_col As Boolean = False) As Integer
        ' The returned value is the number of nutrient definitions loaded, which is also stored in
        ' pro_EiyokaCnt.
        Dim intRet As Integer = 0
        Try
            ' Every column added below gets the same values, so the per-person column and each
            ' nutrient column share one header layout.
            Dim intListColspan As Integer = 10
            Dim intListRowspan As Integer = 11
            ' With prm_remove_col the existing nutrient columns are dropped and then re-added from
            ' the query below, so the nutrient block is rebuilt rather than duplicated. Otherwise
            ' the per-person gram column is added first, so it comes before the nutrient columns
            ' in both grids.
            If prm_remove_col Then
                '------------------------------------------------------
                ' 栄養価部分以外の列を削除
                '------------------------------------------------------
                'その部分で削除対象の建を削除
                spdList.subDropCol(e_col_no.eiyoka_start, spdList.Prp_ColCnt - 1)
                ' spdListTotal keeps only column 0, the per-person gram total, which is the slot
                ' subSetEiyoTtlCalc writes the gram total into.
                spdListTotal.subDropCol(1, spdListTotal.Prp_ColCnt - 1) 'ListTotalは不要では？
            Else
                '------------------------------------------------------
                ' 栄養価を挿入
                '------------------------------------------------------
                '一人分量部分
                spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "一人分量" & vbTab & "ｇ", _
                                        65, prm_lock, , , clsEnum.e_alm_hzn.right, , , , False, intListRowspan)
                spdList.subSetColHeadInf(0, e_col_no.eiyoka_hitori, , , , intListColspan, 30)
                spdList.subSetColHeadInf(1, e_col_no.eiyoka_hitori, , , , intListColspan, 20)
                spdListTotal.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, , 65, , , , clsEnum.e_alm_hzn.right, _
                                                , , , False, intListRowspan, , System.Drawing.Color.Black, , , , , , "0")
            End If

            'クエリで抽出条件に追加する文字列に設定する条件文字列を作成
            Dim stCndEiyoDef As String = "画面帳票番号 IN ({0}) AND デフォルト区分 = {1} "
            ' The condition becomes "画面帳票番号 IN (n) AND デフォルト区分 = 1", where n is the integer value
            ' of g_eiyoka_sel, so only rows flagged 1 for that screen number are loaded.
            stCndEiyoDef = String.Format(stCndEiyoDef, CInt(clsEnum.e_gmn_prt_no.g_eiyoka_sel), 1)
            ' The row order of this table fixes the column order: row i becomes grid column
            ' eiyoka_start + i and entry pro_eiyoka(i).
            Dim odtblData01 As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka_all, , stCndEiyoDef)
            With Me
                Try

                    Dim stKanji As String = ""
                    Dim stEiyokaName As String = ""
                    Dim intHyoujiKeta As Integer
                    Dim intTaniCnt As Integer = 0
                    Dim intHyoujiKetas() As Integer
                    Dim iArrEiyokaCol() As Integer
                    Dim intEiyosoSuuryou() As Decimal

                    '栄養価レコード数
                    pro_EiyokaCnt = odtblData01.Rows.Count
                    intRet = pro_EiyokaCnt
                    ' ReDim without Preserve discards any earlier pro_eiyoka entries, so a rebuild
                    ' starts from the fresh query only.
                    ReDim pro_eiyoka(0 To odtblData01.Rows.Count - 1)
                    '栄養価のカラムNo.
                    ReDim iArrEiyokaCol(0 To .pro_EiyokaCnt - 1)
                    '表示桁数格納用配列
                    ReDim intHyoujiKetas(0 To .pro_EiyokaCnt - 1)
                    '栄養素の損耗率格納用配列
                    ReDim intEiyosoSuuryou(0 To .pro_EiyokaCnt - 1)

                    For i As Integer = 0 To .pro_EiyokaCnt - 1
                        '栄養価一覧格納用の構造体変数にセット
                        .pro_eiyoka(i).no = CInt(odtblData01.Rows(i)("栄養価番号"))
                        .pro_eiyoka(i).name = CStr(odtblData01.Rows(i)("略称"))
                        .pro_eiyoka(i).deci_keta = CInt(odtblData01.Rows(i)("小数桁"))
                        .pro_eiyoka(i).netu_ritu = CDec(odtblData01.Rows(i)("熱損耗率"))
                        ' disp_flg is True when 出力栄養価番号 is zero or greater and False when it is
                        ' negative.
                        .pro_eiyoka(i).disp_flg = (odtblData01.Rows(i)("出力栄養価番号") >= 0)
                        With odtblData01.Rows(i)
                            intHyoujiKeta = CInt(.Item("小数桁"))
                            ' Spaces in the abbreviation become line breaks so longer names stack
                            ' inside the header. The tab then separates the name from its display
                            ' unit, the same name-tab-unit form used for the "一人分量" column.
                            stKanji = .Item("略称").ToString.Trim.Replace(" ", Environment.NewLine)
                            ' 小数桁 is passed as the digit setting of both the list column and the
                            ' matching total column, so both show the same precision.
                            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                                                    stKanji & vbTab & .Item("表示単位").ToString.Trim, _
                                                    80, , , , clsEnum.e_alm_hzn.right, , , , False, intListRowspan, , , _
                                                    CInt(.Item("小数桁")))
                            spdList.subSetColHeadInf(0, e_col_no.eiyoka_start + i, , , , intListColspan, 30)
                            spdList.subSetColHeadInf(1, e_col_no.eiyoka_start + i, , , , intListColspan, 20)

                            iArrEiyokaCol(i) = i                        '栄養価行番号格納
                            intHyoujiKetas(i) = intHyoujiKeta           '栄養価小数桁数格納
                            intEiyosoSuuryou(i) = CDec(.Item("熱損耗率"))

                            ''栄養価の合計列
                            spdListTotal.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, , 80, , , , clsEnum.e_alm_hzn.right, , , , False, 11, _
                                                    False, System.Drawing.Color.Black, CInt(.Item("小数桁")), , , , , "0")

                        End With

                        ' pro_main_eiyoka is read at indexes 0 to 5. A main entry whose number
                        ' matches gets col_no = i, the zero-based index inside the nutrient block,
                        ' not the absolute grid column. Entries with no match keep their previous
                        ' col_no. Example: if the third loaded row carries the number of main
                        ' entry 1, then pro_main_eiyoka(1).col_no = 2.
                        For j As Integer = 0 To 5
                            If .pro_eiyoka(i).no = .pro_main_eiyoka(j).no Then
                                .pro_main_eiyoka(j).col_no = i
                                Exit For
                            End If
                        Next
                    Next i

                    ' The SQL is built from the full pro_eiyoka array, passing the literal texts
                    ' "{0}" and "{1}" and the sys_inf.netu setting. The result is kept in
                    ' pro_EiyoSelectSql for other members to use.
                    .pro_EiyoSelectSql = .pro_clsDb.fncGetEiyokaSelectSql(.pro_eiyoka, _
                                                                          "{0}", _
                                                                          "{1}", _
                                                                          .pro_srtPrmkey.sys_inf.netu)

                Finally
                    '利用が終了したら必ずDispose
                    If Not odtblData01 Is Nothing Then
                        ' Disposal sits in Finally so the table is released even if filling a grid
                        ' throws. pro_eiyoka already holds the values read from it.
                        odtblData01.Dispose()
                    End If
                End Try
                Return intRet
            End With
        Catch ex As clsShard.ThrowException
            ' The type and method name are appended to the exception's path. Throw without an
            ' argument then rethrows it with its original stack.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with its message and inner exception, so it leaves
            ' this method as a ThrowException that records where it came from.
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    #End Region

    #Region "栄養価の1人分計算再設定、及び栄養価融合関連項目などのマスタ、アップデートテーブルのセット"
    ''' <summary>
    ''' 栄養価の合計再設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub subSetEiyoTtlCalc()
        Try
            ' The upper bound pro_EiyokaCnt gives n + 1 slots: index 0 for the per-person grams
            ' and 1 to n for the nutrients.
            Dim lngEiyoTtlHitori_g(pro_EiyokaCnt) As Decimal
            Dim lngTtlHitori_g As Decimal = 0
            ' Row 0 is left out of the sum. Example: rows 1 to 3 holding 50, 30 and 20 give 100.
            For iRow_ids As Integer = 1 To spdList.Prp_RowCnt - 1
                lngTtlHitori_g += spdList.fncGetValue(iRow_ids, e_col_no.eiyoka_hitori)
            Next
            ' Only the gram column of the total row is recalculated here. The nutrient totals in
            ' pro_TtlRowNo are read as they already stand.
            spdList.subSetValue(pro_TtlRowNo, e_col_no.eiyoka_hitori, lngTtlHitori_g)
            ' Reads consecutive columns starting at eiyoka_hitori. This picks up nutrient k-1 at
            ' offset k only while the nutrient block starts right after eiyoka_hitori.
            For iEiyouka_hitori As Integer = 0 To pro_EiyokaCnt
                lngEiyoTtlHitori_g(iEiyouka_hitori) = spdList.fncGetValue(pro_TtlRowNo, _
                                                                          e_col_no.eiyoka_hitori + iEiyouka_hitori)
            Next

            For intRowCount As Integer = 0 To pro_EiyokaCnt
                ' The loop variable is a column index. Row 0 of spdListTotal receives the gram
                ' total in column 0 and nutrient k-1 in column k.
                spdListTotal.subSetValue(0, intRowCount, lngEiyoTtlHitori_g(intRowCount))
            Next

            Dim iEiyouka(5) As Decimal
            For intRowCount As Integer = 0 To iEiyouka.Length - 1
                ' Adding 1 to col_no skips the gram column 0. Example: col_no 2 reads column 3.
                ' This relies on fncAddColEiyoka having set col_no.
                iEiyouka(intRowCount) = spdListTotal.fncGetValue(0, pro_main_eiyoka(intRowCount).col_no + 1)
            Next
            ' The six values are passed in pro_main_eiyoka order.
            pro_uscEiyokaMain.subSetEiyouka(iEiyouka(0), iEiyouka(1), iEiyouka(2), iEiyouka(3), _
                                            iEiyouka(4), iEiyouka(5))

            ''テキスト値は文字列として設定を行う
            lblTtlHitori_g.Text = spdList.fncGetText(0, e_col_no.eiyoka_hitori)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    #End Region

    #Region "指定行の小付収納庫データ取得"
    ''' <summary>
    ''' 指定行の小付収納庫データを取得する
    ''' </summary>
    ''' <param name="prm_intRow">読込対象行番号</param>
    ''' <returns>収納庫データ情報を含む構造体配列</returns>
    ''' <remarks></remarks>
    Public Overridable Function fncGetKodukeInf(ByVal prm_intRow As Integer, _
                                               Optional ByVal prm_get_use_vol As Boolean = False, _
                                               Optional ByVal prm_get_nhn_vol As Boolean = False) As clsShard.srtKoduke()
        Try
            ' Nothing is returned when the kozuke cell of the row has no tag.
            Dim clsRet() As clsShard.srtKoduke = Nothing

            'データの取得
            Dim arrKoduke_cd() As String
            Dim arrh_bun() As String
            Dim arrnaiyo() As String
            Dim arrtanka() As String
            Dim use_vol() As String = Nothing
            Dim nhn_vol() As String = Nothing
            Dim arrUpdateCnt() As String = Nothing
            Dim stTag As String
            Dim i As Integer


            ' The kozuke tag holds tab-separated codes, and their count sets how many records are
            ' built.
            stTag = spdList.fncGetTag(prm_intRow, e_col_no.kozuke)
            If Not IsNothing(stTag) Then
                arrKoduke_cd = stTag.Split(vbTab)
            Else
                'データ無し
                Return clsRet
            End If

            ' These texts and the k_naiyo tag are parallel lists. Each must hold at least as many
            ' tab-separated entries as there are codes, or indexing in the storing loop fails and
            ' is rethrown as a ThrowException.
            arrh_bun = spdList.fncGetText(prm_intRow, e_col_no.k_h_bun).Split(vbTab)
            arrnaiyo = spdList.fncGetText(prm_intRow, e_col_no.k_naiyo).Split(vbTab)
            arrtanka = spdList.fncGetText(prm_intRow, e_col_no.k_tanka).Split(vbTab)
            arrUpdateCnt = spdList.fncGetTag(prm_intRow, e_col_no.k_naiyo).Split(vbTab)

            '収納庫１人前重量を取る場合
            If prm_get_use_vol AndAlso _
               Me.pro_intUseColStart(0) > 0 Then
                ' Per-person usage weights come from the k_h_bun tag. They are read only when
                ' requested and when pro_intUseColStart(0) is above 0.
                stTag = spdList.fncGetTag(prm_intRow, e_col_no.k_h_bun)
                If Not IsNothing(stTag) Then
                    use_vol = stTag.Split(vbTab)
                Else
                    '取得できるはずなのにTagに入ってない場合は全て0'
                    ReDim use_vol(0 To arrKoduke_cd.Length - 1)
                    ' The zero fill is sized to the code count, so the storing loop can index it
                    ' for every code.
                    For i = 0 To use_vol.Length - 1
                        use_vol(i) = CStr(0)
                    Next
                End If
            End If

            '内包１人前重量を取る場合
            If prm_get_nhn_vol AndAlso _
               e_col_no.nhn_start > 0 Then
                ' Inner per-person weights come from the k_tanka tag, gated by nhn_start being
                ' above 0.
                stTag = spdList.fncGetTag(prm_intRow, e_col_no.k_tanka)
                If Not IsNothing(stTag) Then
                    nhn_vol = stTag.Split(vbTab)
                Else
                    '取得できるはずなのにTagに入ってない場合は全て0
                    ReDim nhn_vol(0 To arrKoduke_cd.Length - 1)
                    For i = 0 To nhn_vol.Length - 1
                        nhn_vol(i) = CStr(0)
                    Next
                End If
            End If

            'クラスへの格納
            For i = 0 To arrKoduke_cd.Length - 1
                ' The result array grows by one element per code, so n codes give n records in
                ' code order.
                ReDim Preserve clsRet(0 To i)
                With clsRet(i)
                    .koduke_no = arrKoduke_cd(i)
                    .h_bun = arrh_bun(i)
                    .naiyo = arrnaiyo(i)
                    .tanka = arrtanka(i)
                    ' The same gates as above decide whether use_vol and nhn_vol are indexed, so
                    ' an unfilled array is never read. Otherwise those fields keep their default
                    ' values.
                    If prm_get_use_vol AndAlso _
                       Me.pro_intUseColStart(0) > 0 Then .use_vol = use_vol(i)
                    If prm_get_nhn_vol AndAlso _
                       e_col_no.nhn_start > 0 Then .nhn_vol = nhn_vol(i)
                    ' Each k_naiyo tag entry is converted with CInt. A non-numeric entry throws
                    ' and is wrapped like any other failure.
                    .upd_flg = CInt(arrUpdateCnt(i))
                End With
            Next

            'ワーニングが消えないため
            Return clsRet
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    #End Region

    #Region "人数入力時　単位 選択時の処理"
    ''' <summary>
    ''' 人数入力時　単位 選択時の処理
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    ''' <param name="prm_intSelValue"></param>
    ''' <param name="prm_selected_tani_name"></param>
    ''' <param name="prm_tanka"></param>
    ''' <remarks></remarks>
    Public Overridable Sub subHitoriTaniSelect(ByVal prm_intRow As Integer, _
                                               ByVal prm_intCol As Integer, _
                                               ByVal prm_intSelValue As Integer, _
                                               ByVal prm_selected_tani_name As String, _
                                               ByVal prm_tanka As String, _
                                               Optional ByVal prm_focus_set As Boolean = True, _
                                               Optional ByVal prm_bun_set As Boolean = True)
        Dim color_black As Color
        Dim color_lock As System.Drawing.Color = clsShard.fncGetColor(clsEnum.e_color.list_lock)

        Dim lngBunrui_g As Decimal
        Dim lngHitori_g As Decimal
        Dim strTani As String

        ' The tag of the selected cell records the choice: 0 means person-count input, and any
        ' other value is a unit.
        spdList.subSetTag(prm_intRow, _
                          prm_intCol, _
                          prm_intSelValue)
        strTani = If(IsNothing(prm_selected_tani_name), _
                      "", _
                      prm_selected_tani_name)
        ' Columns prm_intCol - 1, prm_intCol and prm_intCol + 1 are handled as a group, and the
        ' choice decides which of them can be edited.
        If prm_intSelValue = 0 Then
            '人数入力を選択した時
            Dim blnInput As Boolean = False

            '人数列を入力可とする
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol, _
                                   "", _
                                   color_black, _
                                   , , , , , _
                                   "", _
                                   True)
            '人数列タグ列を入力可とする
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol - 1, _
                                   "", _
                                   color_black, _
                                   , , , , , _
                                   "", _
                                   True)
            '単位列を入力不可とする
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol + 1, _
                                   , _
                                   color_black, _
                                   , , , , , _
                                   "", _
                                   blnInput)
            ' Only when the selected column is hitori_start + 1 does eiyoka_hitori follow the
            ' locked state of the column to its right.
            If prm_intCol = e_col_no.hitori_start + 1 Then spdList.subSetCellText(prm_intRow, _
                                                                                  e_col_no.eiyoka_hitori, _
                                                                                  , _
                                                                                  color_black, _
                                                                                  , , , , , _
                                                                                  "", _
                                                                                  blnInput)
        Else
            '単位を選択した時
            '確定した単位名をセット
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol, _
                                   strTani, _
                                   System.Drawing.Color.Black, _
                                   , , , , , _
                                   "", _
                                   True)
            '人数列を入力不可とする
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol - 1, _
                                   , _
                                   color_black, _
                                   , , , , , _
                                   "", _
                                   False)
            '単位列を入力可とする
            spdList.subSetCellText(prm_intRow, _
                                   prm_intCol + 1, _
                                   , _
                                   color_black, _
                                   , , , , , _
                                   "", _
                                   True)
            ' As in the person-count branch, eiyoka_hitori is unlocked together with the
            ' right-hand column only for the column at hitori_start + 1.
            If prm_intCol = e_col_no.hitori_start + 1 Then spdList.subSetCellText(prm_intRow, _
                                                                                  e_col_no.eiyoka_hitori, _
                                                                                  , _
                                                                                  color_black, _
                                                                                  , , , , , _
                                                                                  "", _
                                                                                  True)

            ' The per-person amount at prm_intCol + 1 is converted through fncGetGtoB and written
            ' into prm_intCol - 1, which was just locked, so that cell shows a derived value. With
            ' prm_bun_set False the cell keeps its current value.
            If prm_bun_set Then

                '分量を変換
                lngHitori_g = spdList.fncGetValue(prm_intRow, prm_intCol + 1)
                lngBunrui_g = fncGetGtoB(lngHitori_g, prm_intRow, prm_intCol - 1)
                spdList.subSetValue(prm_intRow, prm_intCol - 1, lngBunrui_g)
            End If

            '収納庫毎消費量使用量重量 
            If pro_UseColCnt > 0 Then
                ' Each of the pro_TaniCnt usage columns gets the same choice in its unit cell at
                ' pro_intUseColStart(i) + 1, together with the same unit price text.
                For i As Integer = 0 To pro_TaniCnt - 1
                    Call subYtiUseTaniSelect(prm_intRow, _
                                             pro_intUseColStart(i) + 1, _
                                             prm_intSelValue, _
                                             strTani, _
                                             prm_tanka)

                Next
            End If
        End If

        If prm_focus_set Then
            ' Focus moves one column right for person-count input and one column left for a unit.
            ' Example: with prm_intCol 5 the choice 0 focuses column 6, and a unit focuses column
            ' 4.
            spdList.subSetActiveCell(prm_intRow, _
                                     prm_intCol + If(prm_intSelValue = 0, 1, -1), _
                                     clsEnum.e_focus_set.fcs_none)
        End If
    End Sub
    #End Region

    #Region "一人分量使用単位の選択時処理"
    ''' <summary>
    ''' 一人分量使用単位の選択時処理
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    ''' <param name="prm_intSelValue"></param>
    ''' <param name="prm_selected_tani_name"></param>
    ''' <param name="prm_strTanka"></param>
    ''' <remarks></remarks>
    Public Overridable Sub subYtiUseTaniSelect(ByVal prm_intRow As Integer, _
                                               ByVal prm_intCol As Integer, _
                                               ByVal prm_intSelValue As Integer, _
                                               ByVal prm_selected_tani_name As String, _
                                               ByVal prm_strTanka As String)

        Dim color_lock As System.Drawing.Color = clsShard.fncGetColor(clsEnum.e_color.list_lock)

        Dim strTani As String = If(IsNothing(prm_selected_tani_name), _
                                    "", _
                                    prm_selected_tani_name)
        ' The tag stores the selection value just as in subHitoriTaniSelect, and the cell text
        ' shows the unit name.
        spdList.subSetTag(prm_intRow, _
                          prm_intCol, _
                          prm_intSelValue)
        spdList.subSetText(prm_intRow, _
                           prm_intCol, _
                           strTani)
        '単価単位のセット
        If e_col_no.tanka_tani > 0 Then
            ' Unit price cells are written only when tanka_tani is above 0. The unit cell gets a
            ' leading slash, so "kg" becomes "/kg", while a blank or missing name gives no slash.
            spdList.subSetText(prm_intRow, _
                               e_col_no.tanka, _
                               prm_strTanka)

            spdList.subSetText(prm_intRow, _
                               e_col_no.tanka_tani, _
                               If(strTani.Trim.Length > 0, "/", "") & prm_selected_tani_name)
        End If
    End Sub
    #End Region

End Class
