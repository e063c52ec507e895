' Edits a food-list grid whose unit blocks add actual-use columns to the per-person and
' planned-use columns of clsKonEdit, alongside order, delivered-quantity, money and leftover
' cells. subSetColNo must follow the constructor, since it fills e_col_no and the block start
' arrays that the handlers index. subSetRyoriMei loads a DataTable grouped by dish number and
' flushes tab-joined kozuke strings into the parent row at each break. Edits, unit-list picks and
' lookup callbacks converge on subEvtEditModeOff, which chains the per-person, gram, money,
' cooked-amount and leftover-rate steps and ends in subOvrSumMoney. Per-unit lists travel as
' tab-separated cell strings indexed by unit number minus one.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard

''' <summary>
''' Works on the base class's grid (spdList), unit list (spdTani), column map e_col_no and block
''' start arrays. It adds three column counts and pro_intJskUseColStart. The all-row recalculation
''' loops here start at row 1. Row kinds from fncGetRowKind, such as blank, ryo, shn and ktu, decide
''' which calculation a row gets.
''' </summary>
Public Class clsKonEditJsk
    Inherits clsKonEdit

    ''****************************************************************
    ' <summary>コンストラクタ</summary>
    ''****************************************************************
    Public Sub New( _
        ByRef prm_owner_form As Form, _
        ByRef prm_spdMain As uscComList, _
        ByRef prm_spdTani As uscComList, _
        ByRef prm_spdTtl As uscComList, _
        ByRef prm_uscEiyokaMain As uscEiyokaMain, _
        ByRef prm_key As srtPrmKey, _
        ByVal prm_kon_edit_mode As e_kon_edit_mode, _
        ByVal prm_def_row_cnt As Integer, _
        ByVal prm_tani_cnt As Integer, _
        ByVal prm_hitori_col_cnt As Integer, _
        ByVal prm_use_col_cnt As Integer, _
        ByVal prm_jskuse_col_cnt As Integer, _
        ByVal prm_htuvol_col_cnt As Integer, _
        ByVal prm_nhnvol_col_cnt As Integer, _
        ByRef prm_lblHitori_g As lblLabel, _
        ByRef prm_lblHitoriTanka As lblLabel, _
        ByRef prm_lblTtlPlice As lblLabel, _
        ByRef prm_lblTtlPliceTax As lblLabel)

        ' The three extra counts are not passed to the base. VB runs this class's field
        ' initializers after MyBase.New returns, so the counts start at 0. pro_intJskUseColStart
        ' is sized from whatever pro_TaniCnt the base constructor left, and only then do the
        ' assignments below overwrite the counts. The trailing True is a flag of the base
        ' constructor.
        MyBase.New( _
                    prm_owner_form, _
                    prm_spdMain, _
                    prm_spdTani, _
                    prm_spdTtl, _
                    prm_uscEiyokaMain, _
                    prm_key, _
                    prm_kon_edit_mode, _
                    prm_def_row_cnt, _
                    prm_tani_cnt, _
                    prm_hitori_col_cnt, _
                    prm_use_col_cnt, _
                    prm_lblHitori_g, _
                    prm_lblHitoriTanka, _
                    prm_lblTtlPlice, _
                    prm_lblTtlPliceTax, _
                    True)

        'フィールド変更
        Me.pro_JskUseColCnt = prm_jskuse_col_cnt
        ' These counts have no effect until subSetColNo runs, because block widths and start
        ' columns are computed there. A handler called before subSetColNo finds
        ' pro_intJskUseColStart filled with zeros.
        Me.pro_HtuVolColCnt = prm_htuvol_col_cnt
        Me.pro_NhnVolColCnt = prm_nhnvol_col_cnt

    End Sub

#Region "宣言"
    '使用量
    Protected pro_JskUseColCnt As Integer = 0
    '発注量単位
    Protected pro_HtuVolColCnt As Integer = 0
    '納品量単位
    Protected pro_NhnVolColCnt As Integer = 0
    '使用量Start
    Protected pro_intJskUseColStart(pro_TaniCnt - 1) As Integer
#End Region

    ''****************************************************************
    ' <summary>列番号設定</summary>
    ''****************************************************************
    Public Overloads Sub subSetColNo( _
        ByVal prm_key As Integer, _
        ByVal prm_ryo_shn_inf As Integer, _
        ByVal prm_s_tani_no As Integer, _
        ByVal prm_s_tani_name As Integer, _
        ByVal prm_s_tani_kanzan As Integer, _
        ByVal prm_s_tani_tanka As Integer, _
        ByVal prm_k_h_b As Integer, _
        ByVal prm_k_naiyo As Integer, _
        ByVal prm_k_tanka As Integer, _
        ByVal prm_no As Integer, _
        ByVal prm_ryo_ico As Integer, _
        ByVal prm_shn_ico As Integer, _
        ByVal prm_ryo_no As Integer, _
        ByVal prm_name As Integer, _
        ByVal prm_kozuke As Integer, _
        ByVal prm_netusonn As Integer, _
        ByVal prm_haiki As Integer, _
        ByVal prm_hitori_start As Integer, _
        ByVal prm_eiyoka_hitori As Integer, _
        ByVal prm_eiyoka_start As Integer, _
        Optional ByVal prm_cut_cd As Integer = -99, _
        Optional ByVal prm_cut_name As Integer = -99, _
        Optional ByVal prm_gyo_cd As Integer = -99, _
        Optional ByVal prm_gyo_name As Integer = -99, _
        Optional ByVal prm_tanka As Integer = -99, _
        Optional ByVal prm_tanka_tani As Integer = -99, _
        Optional ByVal prm_tyouri_siji_txt As Integer = -99, _
        Optional ByVal tyouri_siji_btn As Integer = -99, _
        Optional ByVal prm_htu_start As Integer = -99, _
        Optional ByVal prm_nhn_start As Integer = -99, _
        Optional ByVal prm_nhn_money As Integer = -99, _
        Optional ByVal prm_sanchi_cd As Integer = -99, _
        Optional ByVal prm_sanchi_name As Integer = -99, _
        Optional ByVal prm_biko As Integer = -99, _
        Optional ByVal prm_zan_dekiagari_kg As Integer = -99, _
        Optional ByVal prm_zan_zansyoku_kg As Integer = -99, _
        Optional ByVal prm_zan_zanshoku_ritu As Integer = -99)

        ' Every column index lands in e_col_no. An optional column that is left out keeps -99,
        ' which marks it absent. Code below tests such columns with > 0 (tanka, tanka_tani,
        ' htu_start, nhn_start) before touching them. The block starts computed next depend on
        ' hitori_start from this map, so the map must be filled first.
        With e_col_no
            .key = prm_key
            .ryo_shn_inf = prm_ryo_shn_inf
            .s_tani_no = prm_s_tani_no
            .s_tani_name = prm_s_tani_name
            .s_tani_kanzan = prm_s_tani_kanzan
            .s_tani_tanka = prm_s_tani_tanka
            .k_h_bun = prm_k_h_b
            .k_naiyo = prm_k_naiyo
            .k_tanka = prm_k_tanka
            .no = prm_no
            .shn_ico = prm_shn_ico
            .ryo_ico = prm_ryo_ico
            .ryo_no = prm_ryo_no
            .name = prm_name
            .kozuke = prm_kozuke
            .netusonn = prm_netusonn
            .haiki = prm_haiki
            .hitori_start = prm_hitori_start
            .cut_cd = prm_cut_cd
            .cut_name = prm_cut_name
            .gyo_cd = prm_gyo_cd
            .gyo_name = prm_gyo_name
            .tanka = prm_tanka
            .tanka_tani = prm_tanka_tani
            .tyouri_siji_txt = prm_tyouri_siji_txt
            .tyouri_siji_btn = tyouri_siji_btn
            .eiyoka_hitori = prm_eiyoka_hitori
            .eiyoka_start = prm_eiyoka_start
            .htu_start = prm_htu_start
            .nhn_start = prm_nhn_start
            .nhn_money = prm_nhn_money
            .sanchi_cd = prm_sanchi_cd
            .sanchi_name = prm_sanchi_name
            .biko = prm_biko
            .zan_dekiagari_kg = prm_zan_dekiagari_kg
            .zan_zansyoku_kg = prm_zan_zansyoku_kg
            .zan_zanshoku_ritu = prm_zan_zanshoku_ritu
        End With

        ' The width of one unit block is the sum of all five column counts. Each block starts at
        ' hitori_start plus block index times that width. Example: counts 3, 2, 2, 0, 0 give a
        ' step of 7. With hitori_start 10, block 0 starts at 10 (planned use at 13, actual use at
        ' 15) and block 1 at 17 (planned use at 20, actual use at 22).
        Dim intUseColStep As Integer = Me.pro_HitoribunColCnt + Me.pro_UseColCnt + Me.pro_JskUseColCnt + Me.pro_HtuVolColCnt + Me.pro_NhnVolColCnt
        ' Each start array gets one entry per unit block, so every array must hold at least
        ' pro_TaniCnt entries. Within a block, code throughout this class uses start for the
        ' per-person count, start + 1 for its unit and start + 2 for the grams, and value then
        ' unit for the planned-use and actual-use columns.
        For i As Integer = 0 To Me.pro_TaniCnt - 1
            Me.pro_intHitoriColStart(i) = e_col_no.hitori_start + (i * intUseColStep)
            ' The planned-use start sits right after the per-person columns of the block. It is
            ' -99 when there are no planned-use columns, so callers guard with pro_UseColCnt > 0
            ' or a > 0 test on the start.
            Me.pro_intUseColStart(i) = If(Me.pro_UseColCnt > 0, Me.pro_intHitoriColStart(i) + Me.pro_HitoribunColCnt, -99)
            ' The actual-use start follows the per-person and planned-use columns of the block.
            ' A block with no actual-use columns gets -99, which the > 0 guards elsewhere treat
            ' as absent.
            Me.pro_intJskUseColStart(i) = If(Me.pro_JskUseColCnt > 0, Me.pro_intHitoriColStart(i) + Me.pro_HitoribunColCnt + Me.pro_UseColCnt, -99)
        Next
        ''内訳欄なしの場合計算時に使用するカラムは実績使用量とする
        Me.pro_intCalcUseColNo = Me.pro_intJskUseColStart(0)
    End Sub

    ''****************************************************************
    ' <summary>メイン献立一覧の初期描画</summary>
    ''****************************************************************
    Public Overrides Sub subListInit(ByVal prm_row_cnt As Integer)
        ''(フラグＯＦＦ）
        Me.pub_blnEditFlg = False
        ' subSetListDataInit first resizes the grid to prm_row_cnt, and then every cell is cleared
        ' using the Prp_RowCnt and Prp_ColCnt read after the resize. Only after that are the icon,
        ' numbering, colouring and formulas laid on top.
        With Me.spdList
            ''クリア
            .subSetListDataInit(prm_row_cnt)
            .subSetClear(0, 0, .Prp_RowCnt - 1, .Prp_ColCnt - 1)
            ''食品
            .subSetInfImage( _
                Me.e_col_no.shn_ico, _
                -1, _
                e_spd_inf_act.column_set, _
                "食品", _
                25, , , , _
                e_alm_hzn.center, _
                e_alm_vcl.center, , , , , , , _
                My.Resources.serch1.ToBitmap())
            ''No
            .subSetAutoNo(Me.e_col_no.no, 1)

            '' 罫線
            For i As Integer = 0 To Me.pro_TaniCnt - 1
                ' In each block, the per-person unit column (start + 1) gets a white background
                ' down all rows. When the per-person part is five columns wide, the column at
                ' start + 4 is painted too.
                .subSetBackColor(0, Me.pro_intHitoriColStart(i) + 1, .Prp_RowCnt - 1, Me.pro_intHitoriColStart(i) + 1, Color.White)
                If Me.pro_HitoribunColCnt = 5 Then
                    .subSetBackColor(0, Me.pro_intHitoriColStart(i) + 4, .Prp_RowCnt - 1, Me.pro_intHitoriColStart(i) + 4, Color.White)
                End If
            Next

            ''合計行（栄養価）
            Dim strTtl_DefFml As String = "SUM(R[1]C{0}:R[{1}]C{0})"
            Dim strTtl_Fml As String = ""
            ' The totals below are R1C1-style formulas: a bracketed relative row and a plain
            ' absolute column. The reference style is set before any formula is written.
            .subSetReferenceStyle()
            ' The loop covers the pro_EiyokaCnt nutrient columns that follow eiyoka_hitori and
            ' places one total formula for each in row pro_TtlRowNo.
            For i As Integer = Me.e_col_no.eiyoka_hitori + 1 _
                    To Me.e_col_no.eiyoka_hitori + Me.pro_EiyokaCnt
                ' Grid columns are 0-based while the formula's C index is 1-based, hence i + 1.
                ' The rows run from one below the total row to Prp_RowCnt - 1 rows below it.
                ' Example: i = 20 with 51 rows gives SUM(R[1]C21:R[50]C21), which, with the total
                ' row at row 0, sums rows 1 to 50.
                strTtl_Fml = String.Format(strTtl_DefFml, (i + 1).ToString, .Prp_RowCnt - 1)
                .subSetFormula(e_spd_set_tani.cell, strTtl_Fml, Me.pro_TtlRowNo, i)
            Next

            ''合計行非表示
            .subSetRowVisible(Me.pro_TtlRowNo, Me.pro_TtlRowNo, False, False)
        End With

    End Sub

#Region "単位クリックイベント"
    ''****************************************************************
    ' <summary>単位クリックイベント</summary>
    ''****************************************************************
    Public Overrides Sub subHitoriTaniSelect( _
        ByVal prm_intRow As Integer, _
        ByVal prm_intCol As Integer, _
        ByVal prm_intSelValue As Integer, _
        ByVal prm_selected_tani_name As String, _
        ByVal prm_tanka As String, _
        Optional ByVal prm_focus_set As Boolean = True, _
        Optional ByVal prm_bun_set As Boolean = True)

        Dim Lock_BackColor As Color = clsShard.fncGetColor(e_color.list_lock)

        ' The unit cell's tag keeps the chosen unit number, while its text only shows the name.
        ' subSetDekiagari later reads this tag and treats "" or "0" as no unit. The column to the
        ' left holds the per-person count and the column to the right holds its grams.
        With spdList
            .subSetTag(prm_intRow, prm_intCol, prm_intSelValue)
            '1人分選択なしだった場合は個付文字セット無し　フォーカスはその場に
            If prm_intSelValue = 0 Then
                ' Selection 0 blanks the unit name, the count on its left and the value on its
                ' right, and writes no new per-person count.
                .subSetCellText(prm_intRow, prm_intCol, "", , 0, &H63, &H63, , , "", True)
                .subSetCellText(prm_intRow, prm_intCol - 1, "", , 0, &H63, &H63, , , "", True)
                .subSetCellText(prm_intRow, prm_intCol + 1, Nothing, , 0, &H63, &H63, , , "", True)
                '使用量欄に文字があったら消去
                If prm_intCol = Me.e_col_no.hitori_start + 1 Then
                    ' Only the first block's unit column (hitori_start + 1) is tied to
                    ' eiyoka_hitori, so only a change there also clears that cell.
                    .subSetCellText(prm_intRow, Me.e_col_no.eiyoka_hitori, Nothing, , 0, &H63, &H63, , , "", True)
                End If

            Else
                '単位選択したときは名称入力 個数セットなし
                .subSetCellText(prm_intRow, prm_intCol, prm_selected_tani_name, , 0, &H63, &H63, , , "", True)
                ' A real unit writes its name and blanks both neighbours before the count is
                ' derived again below.
                .subSetCellText(prm_intRow, prm_intCol - 1, Nothing, , 0, &H63, &H63, , , "", True)
                '使用量欄に文字があったら消去
                .subSetCellText(prm_intRow, prm_intCol + 1, Nothing, , 0, &H63, &H63, , , "", True)
                '使用量欄に文字があったら消去
                If prm_intCol = Me.e_col_no.hitori_start + 1 Then
                    .subSetCellText(prm_intRow, Me.e_col_no.eiyoka_hitori, Nothing, , 0, &H63, &H63, , , "", True)
                End If

                ' With prm_bun_set False, as during loading, the texts and tag change but no
                ' per-person count is written.
                If prm_bun_set = True Then

                    ' The per-person count is the value right of the unit column divided by that
                    ' unit's conversion from s_tani_kanzan, rounded by fncHasuShori in sisyagonyu
                    ' mode. Example: value 120 with conversions "1\t50\t200\t0" and unit 2 gives
                    ' 120 / 50 = 2.4. A value or conversion of 0 or less writes 0. The unit number
                    ' must be at least 1 and must not exceed the number of tab-separated entries,
                    ' or the index lookup throws.
                    Dim jskkan_vol As Decimal = CDec(.fncGetValue(prm_intRow, prm_intCol + 1, True))
                    Dim tani_kanzan As String()
                    Dim tani_kan_vol As Decimal
                    Dim tani_kanzan_nin As Decimal = 0
                    If jskkan_vol > 0 Then
                        tani_kanzan = .fncGetText(prm_intRow, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
                        tani_kan_vol = Decimal.Parse(tani_kanzan(prm_intSelValue - 1))
                        If tani_kan_vol > 0 Then
                            tani_kanzan_nin = jskkan_vol / tani_kan_vol
                            tani_kanzan_nin = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, tani_kanzan_nin)
                        End If
                    End If
                    ''一人分量セット
                    .subSetValue(prm_intRow, prm_intCol - 1, tani_kanzan_nin)
                End If

            End If

            ' After selection 0, focus moves one column right. After any other unit it moves one
            ' column left, onto the count just derived. With prm_focus_set False the active cell
            ' stays where it is.
            If prm_focus_set Then
                '1人分は前のカラムへ、その他は次カラムへ
                .subSetActiveCell(prm_intRow, (prm_intCol + If(prm_intSelValue = 0, 1, -1)), e_focus_set.fcs_none)
            End If

        End With
    End Sub

    ''****************************************************************
    ' <summary>単位クリックイベント</summary>
    ''****************************************************************
    Public Sub subJskTaniSelect( _
        ByVal prm_intRow As Integer, _
        ByVal prm_intCol As Integer, _
        ByVal prm_intSelValue As Integer, _
        ByVal prm_selected_tani_name As String)

        Dim Lock_BackColor As Color = clsShard.fncGetColor(e_color.list_lock)

        ' Only the unit tag and name change here; no amount is recalculated. Callers that need new
        ' grams or counts run that step themselves. subEvtEditModeOff, subSetHitoriInit and
        ' subSetJsk use this for actual-use, planned-use, order and delivered unit cells.
        With spdList
            .subSetTag(prm_intRow, prm_intCol, prm_intSelValue)
            .subSetText(prm_intRow, prm_intCol, prm_selected_tani_name)
        End With

    End Sub


    ''****************************************************************
    ' <summary>納品量単位クリックイベント</summary>
    ''****************************************************************
    Public Sub subNhnVolTaniSelect( _
        ByVal prm_intRow As Integer, _
        ByVal prm_intCol As Integer, _
        ByVal prm_intSelValue As Integer, _
        ByVal prm_selected_tani_name As String)

        Dim Lock_BackColor As Color = clsShard.fncGetColor(e_color.list_lock)
        Dim dec_hitori As Decimal = 0
        ' The tag of the column left of the unit cell holds the delivered grams stored by
        ' subSetUseNhnG. Those grams are the base for converting to the new unit.
        Dim dec_hitori_kan_vol As Decimal = CDec(spdList.fncGetTag(prm_intRow, prm_intCol - 1))
        Dim tani_kanzan() As String = spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
        Dim tani_tanka() As String
        Dim tani_kan_vol As Decimal = 0

        With spdList
            .subSetTag(prm_intRow, prm_intCol, prm_intSelValue)
            .subSetText(prm_intRow, prm_intCol, prm_selected_tani_name)
            ' The new delivered quantity is grams ÷ the chosen unit's conversion, rounded in
            ' sisyagonyu mode, or 0 when the conversion is 0 or less. Example: 1200 g with a
            ' conversion of 400 gives 3. The result goes to nhn_start, which is the column left of
            ' the unit cell when this is called from the delivered unit column.
            tani_kan_vol = Decimal.Parse(tani_kanzan(prm_intSelValue - 1))
            If tani_kan_vol > 0 Then
                dec_hitori = dec_hitori_kan_vol / tani_kan_vol
                dec_hitori = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_hitori)
            End If
            .subSetValue(prm_intRow, e_col_no.nhn_start, dec_hitori)

            ' The unit price at the same position in s_tani_tanka replaces tanka. The money
            ' computed next therefore uses both the new quantity and the new price; computing it
            ' earlier would mix old and new values.
            tani_tanka = .fncGetText(prm_intRow, Me.e_col_no.s_tani_tanka, True).Split(vbTab)
            .subSetValue(prm_intRow, e_col_no.tanka, tani_tanka(prm_intSelValue - 1))

            Call subCalcNhnMoney(prm_intRow)

        End With

    End Sub

#End Region

#Region "料理名称（過去条件入力）読込"

    ''****************************************************************
    ' <summary>料理名称読込</summary>
    ''****************************************************************
    Public Overrides Sub subSetRyoriMei( _
        ByVal dt As DataTable, _
            prm_read_mode As e_konmei_read_mode, _
            Optional ByVal prm_start_row As Integer = 1)

        ' Rows are grouped by dish number, and a change of number flushes the previous group's
        ' kozuke strings into row intNewNo. Grid rows are addressed as prm_start_row plus the
        ' number minus 1, so number 1 lands on prm_start_row.
        Try

            '(フラグＯＦＦ）
            Me.pub_blnEditFlg = False

            Dim intRyoNo As Integer = 0
            Dim strTani As String = ""
            Dim intUseTani As Integer = 0
            Dim intUseJskTani As Integer = 0
            Dim strUseNm As String = ""
            Dim strKodukeBtn As String = ""
            Dim strKodukeNm As String = Nothing
            Dim strKodukeBun As String = Nothing
            Dim strKodukeNaiyo As String = Nothing
            Dim strKodukeTanka As String = Nothing
            Dim strKodukeUpd As String = Nothing
            Dim strKodukeUseNm As String = Nothing
            Dim strKodukeJskUseNm As String = Nothing
            Dim strKodukeNhnNm As String = Nothing
            Dim strTrkNo As String

            ' intNewNo starts at prm_start_row, so a first row with number 1 does not count as a
            ' break.
            Dim intNewNo As Integer = prm_start_row
            Dim intKodbun As Integer = 0
            Dim intSanti As Integer = 0
            Dim intGyosya As Integer = 0
            Dim strTanka As String = ""
            Dim decHtuVol As Decimal = 0

            ' read_ryo mode takes the group number from 明細番号 and leaves the usage, delivered and
            ' order values at zero. Other modes use 料理内表示番号 and take those values from the row.
            Dim blnGetJyutenNo As Boolean = If(prm_read_mode = e_konmei_read_mode.read_ryo, True, False)

            ' Grouping compares each row only with the previous one, so rows must arrive ordered
            ' by number. A number that reappears after a different one starts a fresh group, which
            ' overwrites the same grid row's kozuke cells.
            For i As Integer = 0 To dt.Rows.Count - 1

                With dt.Rows(i)

                    ''料理内表示番号
                    intRyoNo = prm_start_row + .Item(If(blnGetJyutenNo, "明細番号", "料理内表示番号")) - 1
                    ''料理番号ブレーク
                    If intNewNo <> intRyoNo Then
                        ' A group is flushed only when at least one of its kozuke rows had 一人分量g1
                        ' above 0 and so set the button mark. Otherwise its accumulated strings
                        ' are dropped at the reset below.
                        If strKodukeBtn.Length > 0 Then
                            ' recalc False makes subSetKodukeBreak store the strings as loaded
                            ' instead of recomputing from existing tags. The group's summed order
                            ' quantity is written to htu_start right after the call.
                            Call Me.subSetKodukeBreak( _
                                False, intNewNo, intKodbun, strKodukeNm, strKodukeBun, strKodukeNaiyo, strKodukeTanka, _
                                strKodukeBtn, strKodukeUpd, strKodukeUseNm, strKodukeJskUseNm, strKodukeNhnNm)
                            ''納品量が2個以上の場合（ブレークするタイミングで）納品量（ｇ）を小付内に保持する
                            spdList.subSetValue(intNewNo, Me.e_col_no.htu_start, decHtuVol)
                        End If
                        ' The accumulators go back to Nothing rather than "" because each append
                        ' adds a tab only when its string is not Nothing. This keeps the first
                        ' item of a group free of a leading tab.
                        intNewNo = intRyoNo
                        strKodukeBtn = ""
                        strKodukeNm = Nothing
                        strKodukeBun = Nothing
                        strKodukeNaiyo = Nothing
                        strKodukeTanka = Nothing
                        strKodukeUseNm = Nothing
                        strKodukeJskUseNm = Nothing
                        strKodukeNhnNm = Nothing
                        strKodukeUpd = Nothing
                        decHtuVol = 0
                    End If

                    ' The row's 単価 is kept for the kozuke price string. On a food row in read_ryo
                    ' mode it may be replaced by the price of the chosen unit before it reaches
                    ' the tanka cell.
                    strTanka = .Item("単価")
                    ' A row with 個付番号 above 0 is a kozuke item of the current group and only adds
                    ' to the tab-joined strings. Any other row is a food row, written straight
                    ' into the grid row for its number.
                    If .Item("個付番号") > 0 Then
                        If .Item("一人分量g1") > 0 Then strKodukeBtn = "●"
                        ' Each field grows as item, tab, item: numbers 3 then 5 give "3\t5". All
                        ' strings of one group stay aligned by position.
                        strKodukeNm &= If(IsNothing(strKodukeNm), "", vbTab) & .Item("個付番号")
                        strKodukeBun &= If(IsNothing(strKodukeBun), "", vbTab) & .Item("一人分量1")
                        strKodukeNaiyo &= If(IsNothing(strKodukeNaiyo), "", vbTab) & .Item("個付内容量")
                        strKodukeTanka &= If(IsNothing(strKodukeTanka), "", vbTab) & strTanka
                        ' In read_ryo mode the usage, actual-use and delivered strings stay
                        ' Nothing, so subSetKodukeBreak skips those steps, and each update flag is
                        ' "1". Otherwise the flags are "0" and each item's 発注量 is added to
                        ' decHtuVol.
                        If Not blnGetJyutenNo Then '' 料理読込の場合は更新不要
                            strKodukeUseNm &= If(IsNothing(strKodukeUseNm), "", vbTab) & .Item("使用量1")
                            strKodukeJskUseNm &= If(IsNothing(strKodukeJskUseNm), "", vbTab) & .Item("実績使用量1")
                            strKodukeNhnNm &= If(IsNothing(strKodukeNhnNm), "", vbTab) & .Item("納品量")
                            strKodukeUpd &= If(IsNothing(strKodukeUpd), "", vbTab) & 0.ToString
                            decHtuVol += .Item("発注量")
                        Else
                            strKodukeUpd &= If(IsNothing(strKodukeUpd), "", vbTab) & 1.ToString
                        End If
                    Else
                        ' Only read_kon mode stores the row's 予定連番 in the key column's tag.
                        If prm_read_mode = e_konmei_read_mode.read_kon Then
                            spdList.subSetTag(intRyoNo, Me.e_col_no.key, .Item("予定連番"))
                        End If
                        ' The food key is built from group, code and branch joined by tabs. The
                        ' display name is prefixed with clsShard.pub_strAryMark when either
                        ' allergy flag is 1, and with two spaces otherwise. The unit names,
                        ' conversions and prices are each four tab-joined entries in unit order 1
                        ' to 4, followed by the tax class and tax-rate class as a pair.
                        Call Me.subSetShn(intRyoNo, _
                            .Item("食品群") & vbTab & .Item("食品コード") & vbTab & .Item("食品枝番"), _
                            If(.Item("アレルギーフラグ") = 1 OrElse .Item("複合食品アレルギーフラグ") = 1, clsShard.pub_strAryMark, "  ") & .Item("呼び名"), _
                            .Item("熱損耗フラグ"), _
                            .Item("廃棄率"), _
                            .Item("単位1") & vbTab & .Item("単位2") & vbTab & .Item("単位3") & vbTab & .Item("単位4"), _
                            .Item("換算1") & vbTab & .Item("換算2") & vbTab & .Item("換算3") & vbTab & .Item("換算4"), _
                            .Item("単価1") & vbTab & .Item("単価2") & vbTab & .Item("単価3") & vbTab & .Item("単価4"), _
                            .Item("課税区分") & vbTab & .Item("消費税率区分"))

                        ' The next break passes intKodbun to subSetKodukeBreak as the per-person
                        ' unit, so the break receives the value from the last food row read before
                        ' it.
                        intKodbun = .Item("一人分量単位")
                        strTrkNo = ""
                        ' strTrkNo turns block index 0, 1, … into the suffix "1", "2", … of
                        ' numbered fields such as 一人分量g1 and 使用量1. The DataTable must have those
                        ' fields for every block.
                        For index As Integer = 0 To Me.pro_TaniCnt - 1

                            strTrkNo = (index + 1).ToString

                            ''個付がなしの場合
                            If .Item("個付フラグ") = False Then
                                ''一人分量
                                spdList.subSetValue(intRyoNo, Me.pro_intHitoriColStart(index) + 2, .Item("一人分量g" & strTrkNo))
                                ' The grams go to start + 2 unconditionally, but the per-person
                                ' count is written only when positive, so a 0 leaves the count
                                ' cell untouched.
                                If .Item("一人分量" & strTrkNo) > 0 Then
                                    spdList.subSetValue(intRyoNo, Me.pro_intHitoriColStart(index), .Item("一人分量" & strTrkNo))
                                End If
                                ''一人分量単位
                                If intKodbun > 0 Then
                                    strTani = fncGetHitoriTaniName(intRyoNo, intKodbun)
                                    spdList.subSetText(intRyoNo, Me.pro_intHitoriColStart(index) + 1, strTani)
                                    spdList.subSetTag(intRyoNo, Me.pro_intHitoriColStart(index) + 1, intKodbun)
                                End If
                                ''単価取得したときだけ
                                If blnGetJyutenNo Then
                                    ' The unit price comes from the usage unit, except that usage
                                    ' unit 1 takes the order unit's price, with order unit 0
                                    ' treated as 1. Example: 使用量単位 1 and 発注単位 3 select 単価3, while
                                    ' 使用量単位 2 selects 単価2.
                                    Select Case .Item("使用量単位")
                                        Case 1
                                            strTanka = .Item("単価" & If(.Item("発注単位") = 0, 1, .Item("発注単位")).ToString)
                                        Case Else
                                            strTanka = .Item("単価" & .Item("使用量単位").ToString)
                                    End Select
                                    ' Focus and per-person recalculation are both off, so only the
                                    ' unit texts and tag change. With intKodbun 0 the call takes
                                    ' the clearing branch and strTani is not used.
                                    Call Me.subHitoriTaniSelect(intRyoNo, Me.pro_intHitoriColStart(index) + 1, intKodbun, strTani, strTanka, False, False)
                                End If
                                Select Case prm_read_mode
                                    Case e_konmei_read_mode.read_ryo
                                        '使用量
                                        intUseTani = If(intKodbun = 0, 1, intKodbun)
                                        ' In read_ryo mode both usage values start at 0. Planned
                                        ' use shows unit 1's name with a tag of intKodbun, or 1
                                        ' when that is 0. Actual use takes 使用量単位 for both its name
                                        ' and its tag.
                                        strUseNm = fncGetUseTaniName(intRyoNo, 1)
                                        spdList.subSetValue(intRyoNo, Me.pro_intUseColStart(index), 0)
                                        spdList.subSetText(intRyoNo, Me.pro_intUseColStart(index) + 1, strUseNm)
                                        spdList.subSetTag(intRyoNo, Me.pro_intUseColStart(index) + 1, intUseTani)
                                        ''実績使用量
                                        intUseJskTani = .Item("使用量単位")
                                        strUseNm = fncGetUseTaniName(intRyoNo, intUseJskTani)
                                        spdList.subSetValue(intRyoNo, Me.pro_intJskUseColStart(index), 0)
                                        spdList.subSetText(intRyoNo, Me.pro_intJskUseColStart(index) + 1, strUseNm)
                                        spdList.subSetTag(intRyoNo, Me.pro_intJskUseColStart(index) + 1, intUseJskTani)
                                    Case Else
                                        ' Other modes take the stored values. The planned-use unit
                                        ' is 使用量単位, with 0 treated as 1. Actual use has its own
                                        ' 実績使用量単位 for both name and tag.
                                        If .Item("使用量単位") = 0 Then
                                            intUseTani = 1
                                        Else
                                            intUseTani = .Item("使用量単位")
                                        End If
                                        '使用量
                                        strUseNm = fncGetUseTaniName(intRyoNo, intUseTani)
                                        spdList.subSetValue(intRyoNo, Me.pro_intUseColStart(index), .Item("使用量" & strTrkNo))
                                        spdList.subSetText(intRyoNo, Me.pro_intUseColStart(index) + 1, strUseNm)
                                        spdList.subSetTag(intRyoNo, Me.pro_intUseColStart(index) + 1, intUseTani)
                                        ''実績使用量
                                        strUseNm = fncGetUseTaniName(intRyoNo, CInt(.Item("実績使用量単位")))
                                        spdList.subSetValue(intRyoNo, Me.pro_intJskUseColStart(index), .Item("実績使用量" & strTrkNo))
                                        spdList.subSetText(intRyoNo, Me.pro_intJskUseColStart(index) + 1, strUseNm)
                                        spdList.subSetTag(intRyoNo, Me.pro_intJskUseColStart(index) + 1, .Item("実績使用量単位"))
                                End Select
                            End If
                        Next

                        ' A code of 0 is shown as empty text, for the vendor here and the origin
                        ' below.
                        intGyosya = .Item("業者コード")
                        spdList.subSetText(intRyoNo, Me.e_col_no.gyo_cd, CStr(If(intGyosya = 0, String.Empty, intGyosya)))
                        spdList.subSetText(intRyoNo, Me.e_col_no.gyo_name, CStr(.Item("業者略称")))
                        spdList.subSetText(intRyoNo, Me.e_col_no.tanka, strTanka)
                        ' The order quantity is taken from the row only outside read_ryo mode; in
                        ' read_ryo mode it is 0.
                        spdList.subSetValue(intRyoNo, Me.e_col_no.htu_start, If(Not blnGetJyutenNo, .Item("発注量"), 0))
                        ' Outside read_ryo mode the order unit is 発注量単位. In read_ryo mode it is
                        ' the usage unit, except that usage unit 1 maps to 発注単位, or 1 when that is
                        ' 0. A result of 0 then falls back to 発注単位, which may itself be 0.
                        ' Example: read_ryo with 使用量単位 1 and 発注単位 2 gives 2.
                        intUseTani = If(Not blnGetJyutenNo, .Item("発注量単位"), If(.Item("使用量単位") = 1, If(.Item("発注単位") = 0, 1, .Item("発注単位")), .Item("使用量単位")))
                        If intUseTani = 0 Then intUseTani = .Item("発注単位")
                        strUseNm = Me.fncGetUseTaniName(intRyoNo, intUseTani)
                        spdList.subSetText(intRyoNo, Me.e_col_no.htu_start + 1, strUseNm)
                        spdList.subSetTag(intRyoNo, Me.e_col_no.htu_start + 1, intUseTani)
                        spdList.subSetValue(intRyoNo, Me.e_col_no.nhn_start, If(Not blnGetJyutenNo, .Item("納品量"), 0))
                        ' The delivered unit follows the same pattern: 納品量単位 outside read_ryo
                        ' mode, otherwise the order unit just chosen. A 0 falls back to 発注単位, or
                        ' to 1 if that is also 0.
                        intUseTani = If(Not blnGetJyutenNo, .Item("納品量単位"), intUseTani)
                        If intUseTani = 0 Then intUseTani = If(.Item("発注単位") = 0, 1, .Item("発注単位"))
                        strUseNm = Me.fncGetUseTaniName(intRyoNo, intUseTani)
                        spdList.subSetText(intRyoNo, Me.e_col_no.nhn_start + 1, strUseNm)
                        spdList.subSetTag(intRyoNo, Me.e_col_no.nhn_start + 1, intUseTani)

                        intSanti = .Item("産地コード")
                        spdList.subSetText(intRyoNo, Me.e_col_no.sanchi_cd, CStr(If(intSanti = 0, String.Empty, intSanti)))
                        spdList.subSetText(intRyoNo, Me.e_col_no.sanchi_name, CStr(.Item("産地略称")))

                        ' This runs after the delivered quantity and the tanka text are in place,
                        ' because subCalcNhnMoney multiplies those two cells.
                        Call Me.subCalcNhnMoney(intRyoNo)

                        ''栄養価（個別）
                        If .Item("個付フラグ") = False Then

                            ' Rows with the kozuke flag set skip the per-person grams and nutrient
                            ' values; only plain food rows carry them.
                            spdList.subSetValue(intRyoNo, Me.e_col_no.eiyoka_hitori, .Item("一人分量g1"))

                            ''抜粋後栄養価（主食品）
                            For y As Integer = 0 To Me.pro_EiyokaCnt - 1
                                ' Each nutrient field is named 栄養価 followed by pro_eiyoka(y).no,
                                ' so the columns after eiyoka_start follow the order of
                                ' pro_eiyoka.
                                spdList.subSetValue(intRyoNo, Me.e_col_no.eiyoka_start + y, .Item("栄養価" & Me.pro_eiyoka(y).no))
                            Next

                            ''使用量(g)
                            Call Me.subSetUseNhnG(intRyoNo, Me.pro_intCalcUseColNo)
                            ' The gram tags for the calculation column and the delivered column
                            ' are filled last. subSetUseNhnG reads each value cell and the unit
                            ' tag to its right, and both are set above.
                            Call Me.subSetUseNhnG(intRyoNo, Me.e_col_no.nhn_start)

                        End If

                    End If
                End With

            Next

            ''料理番号ブレーク
            If strKodukeBtn.Length > 0 Then
                ' The last group has no following row to trigger a break, so it is flushed here
                ' under the same rules.
                Call Me.subSetKodukeBreak( _
                    False, intNewNo, intKodbun, strKodukeNm, strKodukeBun, strKodukeNaiyo, strKodukeTanka, _
                    strKodukeBtn, strKodukeUpd, strKodukeUseNm, strKodukeJskUseNm, strKodukeNhnNm)
                '納品量が2個以上の場合（ブレークするタイミングで）納品量（ｇ）を小付内に保持する
                spdList.subSetValue(intNewNo, Me.e_col_no.htu_start, decHtuVol)
            End If

        Catch ex As ThrowException
            ' A ThrowException raised below gets this class and method appended through
            ' subAddKeiro and is rethrown. Any other exception is wrapped in a new ThrowException
            ' carrying the same location. The other Try blocks of the class repeat this, so
            ' exceptions leave them as ThrowException with the call route.
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "クリア・再計算"

#Region "ひとり分初期化"
    ''****************************************************************
    ' <summary>1人分初期化</summary>
    ''****************************************************************
    Protected Overrides Sub subSetHitoriInit(ByVal prm_intRow As Integer)

        Dim intCol As Integer
        Dim strUseNm As String = If(Me.pro_UseColCnt = 0, "", Me.fncGetUseTaniName(prm_intRow, 1))
        Dim White As Color

        For i As Integer = 0 To Me.pro_TaniCnt - 1

            ' Each block's grams go to 0. The planned-use part is reset only when such columns
            ' exist, to value 0 with unit 1.
            intCol = Me.pro_intHitoriColStart(i) + 2
            Me.spdList.subSetValue(prm_intRow, intCol, 0)

            ''使用量
            If Me.pro_UseColCnt > 0 Then
                ''使用量を初期化
                strUseNm = Me.fncGetUseTaniName(prm_intRow, 1)
                intCol = Me.pro_intUseColStart(i)
                Me.spdList.subSetValue(prm_intRow, intCol, 0)
                Call subJskTaniSelect(prm_intRow, (intCol + 1), 1, strUseNm)
            End If

            strUseNm = Me.fncGetUseTaniName(prm_intRow, 1)
            ''実績使用量
            intCol = Me.pro_intJskUseColStart(i)
            ' The actual-use reset runs without checking pro_JskUseColCnt, setting value 0 and
            ' unit 1 in each block, so the layout is expected to have actual-use columns.
            Me.spdList.subSetValue(prm_intRow, intCol, 0)
            Call subJskTaniSelect(prm_intRow, (intCol + 1), 1, strUseNm)

        Next

        ' tanka is reset and unlocked only when the column exists (not -99), reversing the lock
        ' that subSetKodukeLock places on it.
        If Me.e_col_no.tanka > 0 Then
            Me.spdList.subSetValue(prm_intRow, Me.e_col_no.tanka, 0)
            spdList.subSetLock(prm_intRow, Me.e_col_no.tanka, prm_intRow, Me.e_col_no.tanka, False, White, White)
        End If

        strUseNm = Me.fncGetUseTaniName(prm_intRow, 1)
        ''発注量
        intCol = Me.e_col_no.htu_start
        ' The order, delivered and money cells go to 0, while their unit cells keep their current
        ' units.
        Me.spdList.subSetValue(prm_intRow, intCol, 0)
        ''納品量
        intCol = Me.e_col_no.nhn_start
        Me.spdList.subSetValue(prm_intRow, intCol, 0)
        ''納品金額
        Me.spdList.subSetValue(prm_intRow, Me.e_col_no.nhn_money, 0)
        ''小付クリア
        Me.spdList.subSetTag(prm_intRow, Me.e_col_no.kozuke, Nothing)
        ' This clears the kozuke button text, the kozuke tag, the k_h_bun, k_naiyo and k_tanka
        ' texts and the k_naiyo tag, all of which subSetKodukeBreak fills.
        Me.spdList.subSetCellText(prm_intRow, Me.e_col_no.kozuke, "", , 0, &H63, &H63, , , "", False)
        Me.spdList.subSetText(prm_intRow, Me.e_col_no.k_h_bun, Nothing)
        Me.spdList.subSetText(prm_intRow, Me.e_col_no.k_naiyo, Nothing)
        Me.spdList.subSetText(prm_intRow, Me.e_col_no.k_tanka, Nothing)
        Me.spdList.subSetTag(prm_intRow, Me.e_col_no.k_naiyo, Nothing)

    End Sub
#End Region

#End Region

#Region "各種イベント"

    ''****************************************************************
    ' <summary>各種イベント:[CellClick]セルのクリック処理</summary>
    ''****************************************************************
    Protected Overrides Sub subEvtCellClick( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer, _
            Optional ByRef prm_cancel As Boolean = False)

        Try

            Dim intCol As Integer = prm_intCol
            Dim e_row_kind As e_kon_row_kind = Me.fncGetRowKind(prm_intRow)
            Dim blnCancel As Boolean

            Select Case prm_intCol

                Case Me.e_col_no.shn_ico, Me.e_col_no.ryo_ico

                    ''食品アイコンクリック（フォーカス移動より前に実行）
                    Call Me.spdList_Validating(False)

            End Select

            ' The unit list is hidden on every click; only the unit-column cases below call
            ' subCellClickTani again.
            Me.spdTani.Visible = False

            Select Case intCol

                Case Me.e_col_no.shn_ico

                    ' Dish rows are ignored, and a locked gyo_cd cell stops the food search on
                    ' this row. The last argument is 0 for blank rows and 1 for others.
                    If Not (e_row_kind = e_kon_row_kind.ryo) Then
                        If Me.spdList.fncGetCellLock(prm_intRow, Me.e_col_no.gyo_cd) = True Then
                            Exit Sub
                        Else
                            blnCancel = prm_cancel
                            Call Me.subCellClickShnIco(prm_intRow, prm_intCol, blnCancel, If(e_row_kind = e_kon_row_kind.blank, 0, 1))
                            ' If blnCancel is true after the call on a non-blank row, the
                            ' numbering and both row icons are restored and the cooked amount of
                            ' the dish above is recomputed.
                            If blnCancel AndAlso Not (e_row_kind = e_kon_row_kind.blank) Then
                                ''料理番号自動採番
                                Call Me.spdList.subSetAutoNo(Me.e_col_no.no, 1)
                                ''料ボタン復帰
                                Call Me.spdList.subSetInfImage(Me.e_col_no.ryo_ico, prm_intRow, e_spd_inf_act.cell_set, "読込" & vbTab & "料", 25, , , , e_alm_hzn.center, e_alm_vcl.center, , , , , , , My.Resources.ryoserch5.ToBitmap)

                                ''食品ボタン復帰（Mode_kon）
                                Call Me.spdList.subSetInfImage(Me.e_col_no.shn_ico, prm_intRow, e_spd_inf_act.cell_set, " " & vbTab & "食", 25, , , , e_alm_hzn.center, e_alm_vcl.center, , , , , , , My.Resources.serch1.ToBitmap)
                                ''できあがり量計算
                                Call Me.subSetDekiagari(prm_intRow)
                            End If
                        End If
                    End If
                Case Me.e_col_no.gyo_name
                    ''業者クリック
                    If e_row_kind >= e_kon_row_kind.shn Then
                        If Me.spdList.fncGetCellLock(prm_intRow, Me.e_col_no.gyo_cd) = True Then
                            Exit Sub
                        Else
                            Call Me.subCellClickList(prm_intRow, prm_intCol, e_gmn_prt_no.g_gyousha)
                        End If
                    End If

                Case Me.e_col_no.sanchi_name

                    ''産地クリック
                    If e_row_kind >= e_kon_row_kind.shn Then
                        If Me.spdList.fncGetCellLock(prm_intRow, Me.e_col_no.sanchi_cd) = True Then
                            Exit Sub
                        Else
                            Call Me.subCellClickList(prm_intRow, prm_intCol, e_gmn_prt_no.g_sanchi)
                        End If
                    End If

                ' This matches the actual-use unit columns of blocks 0 and 1 only. Reading entry 1
                ' needs pro_TaniCnt of at least 2. A -99 start makes the case value -98, which no
                ' click matches.
                Case Me.pro_intJskUseColStart(0) + 1, Me.pro_intJskUseColStart(1) + 1

                    ''食品単位クリック
                    If e_row_kind = e_kon_row_kind.shn Then
                        Call Me.subCellClickTani( _
                                prm_intRow, _
                                prm_intCol, _
                                New System.Drawing.Point(Me.spdList.Location.X, Me.spdList.Location.Y), _
                                False)
                    End If

                ' The delivered unit list opens with the frozen columns released, and re-freezes
                ' at kozuke afterwards. A locked nhn_start cell stops it.
                Case Me.e_col_no.nhn_start + 1

                    ''食品単位クリック
                    If e_row_kind = e_kon_row_kind.shn Then
                        If Me.spdList.fncGetCellLock(prm_intRow, Me.e_col_no.nhn_start) = True Then
                            Exit Sub
                        Else
                            ''小付だけ固定列を外す
                            spdList.subSetFrozonCol(0)
                            Call Me.subCellClickTani( _
                                    prm_intRow, _
                                    prm_intCol, _
                                    New System.Drawing.Point(Me.spdList.Location.X, Me.spdList.Location.Y), _
                                    False)
                            spdList.subSetFrozonCol(Me.e_col_no.kozuke)

                        End If

                    End If

            End Select

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[RightCellClick]セルの右クリック処理</summary>
    ''****************************************************************
    Protected Overrides Sub subEvtRightCellClick( _
                            ByVal prm_intRow As Integer, _
                            ByVal prm_intCol As Integer)

        Try

            Dim intCol As Integer = prm_intCol
            Dim e_row_kind As e_kon_row_kind = Me.fncGetRowKind(prm_intRow)
            ' The same validation runs before the unit list is hidden. Rows of kind below shn end
            ' here without setting the edit flag.
            Select Case prm_intCol

                Case Me.e_col_no.shn_ico, Me.e_col_no.ryo_ico

                    ''食品アイコンクリック（フォーカス移動より前に実行）
                    Call Me.spdList_Validating(False)

            End Select

            Me.spdTani.Visible = False

            ''食品行以外は対象外
            If Not (e_row_kind >= e_kon_row_kind.shn) Then
                Exit Sub
            End If

            Select Case prm_intCol

                ' A right-click on a vendor or origin name clears the code in the column to its
                ' left along with the name, so each code column must sit directly before its name
                ' column. The edit flag and an undo entry are recorded for any right-click on a
                ' food row, even outside these columns.
                Case Me.e_col_no.gyo_name, Me.e_col_no.sanchi_name

                    ''値クリア
                    Me.spdList.subSetValue(prm_intRow, prm_intCol - 1, Nothing)
                    Me.spdList.subSetText(prm_intRow, prm_intCol, "")

            End Select

            ' 編集フラグON
            Me.pub_blnEditFlg = True
            ' アンドゥ用データ作成
            spdList.subAddUndoSeq(False)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[ButtonClicked]セルのボタンクリック処理</summary>
    ''****************************************************************
    Protected Overrides Sub subEvtButtonClicked( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer, _
            ByVal prm_btn_kind As e_spd_cell_type, _
            ByVal prm_on As Boolean)

        Try

            Dim intCol As Integer = prm_intCol
            Dim e_row_kind As e_kon_row_kind = Me.fncGetRowKind(prm_intRow)

            ' Rows of kind shn or higher handle the kozuke and netusonn buttons. On other rows the
            ' netusonn box is forced back to False.
            If Not (e_row_kind < e_kon_row_kind.shn) Then
                Select Case intCol
                    Case Me.e_col_no.kozuke
                        ''料理
                        Dim strKodoke As String = Me.spdList.fncGetCellText(prm_intRow, intCol, True)
                        ' The kozuke dialog opens only when the button text is non-empty, that is,
                        ' when a mark was set for the row.
                        If strKodoke.Length > 0 Then
                            Call Me.subBtnClickKoduke(prm_intRow, prm_intCol, strKodoke, Me.pro_srtPrmkey.sisetu)
                        End If
                    Case Me.e_col_no.netusonn
                        ''熱損耗フラグがONの場合
                        Dim dec_hitori As Decimal
                        ' Block 0's per-person grams are run through subSetHitori_g again with the
                        ' box's new state, targeting eiyoka_hitori.
                        dec_hitori = CDec(Me.spdList.fncGetValue(prm_intRow, Me.pro_intHitoriColStart(0) + 2, True))
                        ''1人分量調整
                        Call Me.subSetHitori_g(prm_intRow, Me.e_col_no.eiyoka_hitori, dec_hitori, prm_on, True)
                        Me.pub_blnEditFlg = True
                End Select

            Else

                Select Case intCol
                    Case Me.e_col_no.netusonn
                        Me.spdList.subSetValue(prm_intRow, intCol, False)
                End Select


            End If

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[LeaveCell]セルの移動の前処理</summary>
    ''****************************************************************
    Protected Overloads Overrides Sub subEvtLeaveCell( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer, _
            ByRef prm_intNewRow As Integer, _
            ByRef prm_intNewCol As Integer, _
            ByRef prm_cancel As Boolean)

        Try

            Dim intCol As Integer = prm_intNewCol

            ' The decision depends on the cell being entered. Moving into an actual-use unit
            ' column of block 0 or 1, or into the delivered unit column, keeps the unit list open;
            ' any other target hides it. The empty cases exclude those columns from Case Else.
            Select Case intCol

                Case Me.pro_intJskUseColStart(0) + 1, Me.pro_intJskUseColStart(1) + 1
                Case Me.e_col_no.nhn_start + 1

                Case Else
                    ''食品単位を閉じる
                    Me.spdTani.Visible = False

            End Select

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[EditModeStaring]編集開始前の桁数設定</summary>
    ''****************************************************************
    Protected Overloads Overrides Sub subEvtEditModeStarting( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer)

        Try

            Dim intCol As Integer = prm_intCol

            intCol = prm_intCol

            Select Case intCol

                ' Entry limits are set before editing: 9999.99 for actual use and delivered
                ' quantity, and 999999.99 for the cooked and leftover kg cells. zan_zanshoku_ritu
                ' gets no limit here. After an actual-use edit, subEvtEditModeOff raises the limit
                ' to 999999999999.99.
                Case Me.pro_intJskUseColStart(0), Me.pro_intJskUseColStart(1)
                    ''9999.99
                    Me.spdList.subSetKeta(prm_intRow, prm_intCol, 9999.99, 0)

                Case Me.e_col_no.nhn_start
                    ''9999.99
                    Me.spdList.subSetKeta(prm_intRow, prm_intCol, 9999.99, 0)

                Case Me.e_col_no.zan_dekiagari_kg, Me.e_col_no.zan_zansyoku_kg
                    Me.spdList.subSetKeta(prm_intRow, prm_intCol, 999999.99, 0)

            End Select

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[EditModeOff]セル編集終了後、再計算</summary>
    ''****************************************************************
    Protected Overrides Sub subEvtEditModeOff( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer, _
            ByVal prm_edit_value As Object, _
            Optional ByVal prm_name As String = "")

        Try

            Dim intCol As Integer = prm_intCol
            Dim dec_hitori As Decimal
            Dim blnHitoriCalc As Boolean
            Dim blnUseCalc As Boolean
            Dim blnRecalc As Boolean
            Dim blnOvrCalc As Boolean
            Dim strName As String

            ' Outside the three leftover columns, an edit on a row with no s_tani_kanzan text is
            ' erased and nothing else runs, not even the edit flag. The leftover columns skip this
            ' check, which lets subSetDekiagari push dish-row values through here.
            Select Case intCol
                Case Me.e_col_no.zan_dekiagari_kg, Me.e_col_no.zan_zansyoku_kg, Me.e_col_no.zan_zanshoku_ritu
                Case Else
                    If spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_kanzan, True).Trim.Length = 0 Then
                        spdList.subSetText(prm_intRow, prm_intCol, "")
                        Exit Sub
                    End If
            End Select

            ' The flags record which recalculations the edit needs. They are applied after the
            ' Select in a fixed order: per-person grams, then usage recalculation, then totals.
            dec_hitori = 0
            blnHitoriCalc = False
            blnUseCalc = False
            blnRecalc = False
            blnOvrCalc = False
            strName = ""

            Select Case intCol

                ' A unit picked for actual use only updates the unit cell here. The per-person and
                ' usage recalculations follow below through the flags, starting from block 0's
                ' current grams.
                Case Me.pro_intJskUseColStart(0) + 1, Me.pro_intJskUseColStart(1) + 1

                    ''単位選択した場合は使用量を再計算する
                    Call Me.subJskTaniSelect(prm_intRow, prm_intCol, _
                         CInt(prm_edit_value), prm_name)
                    dec_hitori = CDec(spdList.fncGetValue(prm_intRow, Me.pro_intHitoriColStart(0) + 2, True))
                    ''食品単位閉じる
                    Me.spdTani.Visible = False
                    Me.spdList.Focus()
                    ''実績使用量が変わったため、一人分量再計算
                    blnHitoriCalc = True
                    ''使用量再計算（各一人分量を再計算するため）
                    blnUseCalc = True
                    ''内訳行のみ
                    blnRecalc = True

                ' A delivered unit pick converts the stored delivered grams into the new unit and
                ' takes that unit's price, which also recomputes the money. Totals are not redone
                ' in this case.
                Case Me.e_col_no.nhn_start + 1

                    ''納品量単位を選択した場合は納品量を再計算する
                    Call Me.subNhnVolTaniSelect(prm_intRow, prm_intCol, _
                         CInt(prm_edit_value), prm_name)
                    Me.spdTani.Visible = False
                    ''食品単位閉じる
                    Me.spdList.Focus()

                ' For a typed actual-use value, subCalcHitori receives the new value with block
                ' 0's actual-use start, and a cleared cell then becomes 0. The value's gram tag
                ' and the dish's cooked amount are refreshed. Block 0's grams are read back
                ' afterwards, so the subSetHitori_g step below uses whatever subCalcHitori left
                ' there.
                Case Me.pro_intJskUseColStart(0), Me.pro_intJskUseColStart(1)

                    Me.spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)
                    Call Me.subCalcHitori( _
                        prm_intRow, _
                        CDec(spdList.fncGetValue(prm_intRow, prm_intCol, True)), _
                        Me.pro_intJskUseColStart(0))

                    If IsNothing(prm_edit_value) Then
                        Me.spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If
                    ''使用量(g)
                    Call Me.subSetUseNhnG(prm_intRow, prm_intCol)
                    ''できあがり量、残食量
                    Call Me.subSetDekiagari(prm_intRow)
                    dec_hitori = CDec(spdList.fncGetValue(prm_intRow, Me.pro_intHitoriColStart(0) + 2, True))
                    blnHitoriCalc = True

                ' The vendor code text is parsed as an integer, so non-numeric input throws and is
                ' wrapped below. The name comes from the first matching m_gyousha row, or is ""
                ' when there is none. A code of 0 clears the code cell, and an empty entry clears
                ' the name.
                Case Me.e_col_no.gyo_cd

                    If Not IsNothing(prm_edit_value) AndAlso prm_edit_value.ToString.Length > 0 Then
                        Dim strGyosya_cd As String = String.Format("業者コード={0}", Integer.Parse(CStr(prm_edit_value)).ToString)
                        Dim gyousha_dt As DataTable = Me.pro_clsDb.fncGetTblData( _
                                    e_data_kind.m_gyousha, _
                                    , _
                                    strGyosya_cd)
                        Using gyousha_dt
                            strName = If(gyousha_dt.Rows.Count > 0, gyousha_dt.Rows(0).Item("業者略称"), "")
                        End Using
                        If prm_edit_value = 0 Then
                            spdList.subSetValue(prm_intRow, prm_intCol, Nothing)
                        End If
                    End If

                    spdList.subSetText(prm_intRow, Me.e_col_no.gyo_name, strName)

                ' For delivered quantity or unit price, an empty cell becomes 0. A quantity change
                ' also refreshes its gram tag. The money is recomputed and the totals are flagged.
                Case Me.e_col_no.nhn_start, Me.e_col_no.tanka
                    ''納品量
                    If IsNothing(prm_edit_value) Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If
                    If prm_intCol = Me.e_col_no.nhn_start Then
                        ''使用量(g)
                        Call Me.subSetUseNhnG(prm_intRow, Me.e_col_no.nhn_start)
                    End If

                    Call Me.subCalcNhnMoney(prm_intRow)
                    blnOvrCalc = True

                ' The origin code follows the vendor rules, using m_sanchi and 産地略称.
                Case Me.e_col_no.sanchi_cd

                    If Not IsNothing(prm_edit_value) AndAlso prm_edit_value.ToString.Length > 0 Then
                        Dim strSanti_cd As String = String.Format("産地コード={0}", Integer.Parse(CStr(prm_edit_value)).ToString)
                        Dim santi_dt As DataTable = Me.pro_clsDb.fncGetTblData( _
                                        e_data_kind.m_sanchi, _
                                        , _
                                        strSanti_cd)
                        Using santi_dt
                            strName = If(santi_dt.Rows.Count > 0, santi_dt.Rows(0).Item("産地略称"), "")
                        End Using
                        If prm_edit_value = 0 Then
                            spdList.subSetValue(prm_intRow, prm_intCol, Nothing)
                        End If
                    End If
                    spdList.subSetText(prm_intRow, Me.e_col_no.sanchi_name, strName)

                ' A new cooked amount lowers the leftover kg to match when the leftover is larger,
                ' and then the rate is recomputed. Example: cooked 12 with leftover 15 leaves
                ' leftover 12 and rate 100.
                Case Me.e_col_no.zan_dekiagari_kg

                    Dim dec_zan_zansyoku_kg As Decimal = CDec(spdList.fncGetValue(prm_intRow, Me.e_col_no.zan_zansyoku_kg, True))
                    If dec_zan_zansyoku_kg > prm_edit_value Then
                        spdList.subSetValue(prm_intRow, Me.e_col_no.zan_zansyoku_kg, prm_edit_value)
                    End If
                    Me.subSetZansyokuRitu(prm_intRow)


                ' Leftover kg above the cooked amount is cut back to it before the rate is
                ' recomputed. Example: cooked 10 with 12 typed stores 10.
                Case Me.e_col_no.zan_zansyoku_kg

                    Dim dec_zan_zansyoku_kg As Object = prm_edit_value
                    Dim dec_zan_dekiagari_kg As Decimal = CDec(spdList.fncGetValue(prm_intRow, Me.e_col_no.zan_dekiagari_kg, True))
                    If dec_zan_zansyoku_kg > dec_zan_dekiagari_kg Then
                        dec_zan_zansyoku_kg = dec_zan_dekiagari_kg
                        spdList.subSetValue(prm_intRow, Me.e_col_no.zan_zansyoku_kg, dec_zan_zansyoku_kg)
                    End If
                    Me.subSetZansyokuRitu(prm_intRow)

                ' A typed rate becomes leftover kg = cooked × rate / 100, or 0 when nothing is
                ' cooked, rounded by fncHasuShori with 2 as its third argument. The rate cell
                ' keeps what was typed. Example: cooked 12.5 with 8 gives 1 before rounding.
                Case Me.e_col_no.zan_zanshoku_ritu

                    Dim dec_zan_dekiagari_kg As Decimal = CDec(spdList.fncGetValue(prm_intRow, Me.e_col_no.zan_dekiagari_kg, True))
                    Dim dec_zan_zansyoku_ritu As Decimal = If(dec_zan_dekiagari_kg = 0, 0, dec_zan_dekiagari_kg * prm_edit_value / 100)
                    dec_zan_zansyoku_ritu = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_zan_zansyoku_ritu, 2)
                    spdList.subSetValue(prm_intRow, Me.e_col_no.zan_zansyoku_kg, dec_zan_zansyoku_ritu)

            End Select

            ' Per-person grams are run again only when an edit value exists, but the totals are
            ' flagged either way.
            If blnHitoriCalc Then
                If Not IsNothing(prm_edit_value) Then
                    Call Me.subSetHitori_g( _
                         prm_intRow, _
                         Me.pro_intHitoriColStart(0) + 2, _
                         dec_hitori, CBool(spdList.fncGetValue(prm_intRow, Me.e_col_no.netusonn, True)), True)
                End If
                blnOvrCalc = True
            End If

            ' The usage recalculation requires planned-use columns. In a layout without them, an
            ' actual-use unit pick changes neither the per-person unit nor the count.
            If blnUseCalc And (Me.pro_UseColCnt) > 0 Then
                ''使用量(g)
                Call Me.subCalcUseRyo(prm_intRow)
                blnOvrCalc = True
                ' Unit 1 is treated as having no kozuke: the per-person unit text is blanked and
                ' its tag set to 0, which subSetDekiagari reads as no unit. Other units copy the
                ' picked name and number. subCalcHitori then reads the actual-use value from the
                ' column left of the unit cell.
                If blnRecalc Then
                    ''内訳変更時、一人分量を再計算
                    '単位名が''の場合は個付ない
                    spdList.subSetText(prm_intRow, Me.pro_intHitoriColStart(0) + 1, If(prm_edit_value = 1, "", prm_name))
                    spdList.subSetTag(prm_intRow, Me.pro_intHitoriColStart(0) + 1, If(prm_edit_value = 1, 0, prm_edit_value))
                    ''一人分再計算
                    Call Me.subCalcHitori( _
                        prm_intRow, _
                        CDec(spdList.fncGetValue(prm_intRow, prm_intCol - 1, True)), _
                        Me.pro_intJskUseColStart(0))

                    ''個付なしの場合「g」は非表示
                    If prm_edit_value = 1 Then
                        ' With unit 1, block 0's per-person count cell is blanked as well.
                        spdList.subSetText(prm_intRow, Me.pro_intHitoriColStart(0), "")
                    End If
                End If
            End If

            ' Totals are redone only for the flagged cases. The edit flag below is set for every
            ' edit that got past the empty-row check without an exception.
            If blnOvrCalc Then
                Call Me.subOvrSumMoney()
            End If

            ' 編集フラグON
            Me.pub_blnEditFlg = True

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>各種イベント:[TaniListCellClick]食品単位一覧クリック時</summary>
    ''****************************************************************
    Protected Overloads Overrides Sub subEvtTaniListCellClick( _
            ByVal prm_intRow As Integer, _
            ByVal prm_intCol As Integer)

        Try


            ''食品単位クリック(編集モードオフ）
            ''マスタ戻り値セット
            Dim intToriVal As Integer = CInt(Me.spdTani.fncGetValue(prm_intRow, 0, True)) ''単位コード
            ' spdTani column 0 holds the unit code and column 1 holds its name.
            Dim strToriName As String = Me.spdTani.fncGetValue(prm_intRow, 1, True) ''単位名

            Dim intPrm_intCol As Integer
            Dim intPrm_intRow As Integer
            ' The target is the grid's active cell, so that cell must still be the unit column the
            ' list was opened from. The pick then runs through subEvtEditModeOff as if the value
            ' had been typed there.
            intPrm_intRow = Me.spdList.fncGetActiveRowIndex
            intPrm_intCol = Me.spdList.fncGetActiveColIndex

            Call subEvtEditModeOff(intPrm_intRow, intPrm_intCol, intToriVal, strToriName)


        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
#End Region

#Region "電卓取得（業者、産地）"

    ''****************************************************************
    ' <summary>電卓取得</summary>
    ''****************************************************************
    Protected Overrides Sub subEvtDgtCallBack( _
        ByVal prmCallBack As e_callback, _
        ByVal strSelectedDate As String, _
        ByVal strEtc As String)

        Try

            Dim strWhere As String = ""
            Dim col As Integer
            Dim row As Integer

            Select Case prmCallBack

                ' Both vendor and origin results arrive under cb_gyousya. The active column and
                ' pro_srtPrmkey.gmn_prt_no together decide which code cell receives
                ' strSelectedDate. That value then runs through subEvtEditModeOff to look up the
                ' name.
                Case e_callback.cb_gyousya

                    col = Me.spdList.fncGetActiveColIndex
                    row = Me.spdList.fncGetActiveRowIndex

                    If col = Me.e_col_no.gyo_cd OrElse col = Me.e_col_no.gyo_name Then
                        If Me.pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.g_gyousha Then
                            ''業者
                            Me.spdList.subSetValue(row, Me.e_col_no.gyo_cd, strSelectedDate)
                            Me.subEvtEditModeOff(row, Me.e_col_no.gyo_cd, strSelectedDate)
                        End If

                    ElseIf col = Me.e_col_no.sanchi_cd OrElse col = Me.e_col_no.sanchi_name Then
                        If Me.pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.g_sanchi Then
                            ''産地
                            Me.spdList.subSetValue(row, Me.e_col_no.sanchi_cd, strSelectedDate)
                            Me.subEvtEditModeOff(row, Me.e_col_no.sanchi_cd, strSelectedDate)
                        End If

                    End If

                    ''編集扱い
                    Me.pub_blnEditFlg = True

                ' cb_koukai only releases pro_list.
                Case e_callback.cb_koukai

                    Me.pro_list = Nothing

            End Select

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "計算処理"
    ''****************************************************************
    ' <summary>納品金額計算処理</summary>
    ''****************************************************************
    Protected Sub subCalcNhnMoney(ByVal prm_row_no As Integer)

        Try

            Dim dec_nhn_vol As Decimal
            Dim dec_tanka As Decimal
            Dim dec_nhn_money As Decimal

            ' Money = delivered quantity × tanka, rounded in sisyagonyu mode and written to
            ' nhn_money. Example: 3.5 × 120 = 420.
            dec_nhn_vol = CDec(spdList.fncGetValue(prm_row_no, Me.e_col_no.nhn_start, True))
            dec_tanka = CDec(spdList.fncGetValue(prm_row_no, Me.e_col_no.tanka, True))
            dec_nhn_money = dec_nhn_vol * dec_tanka
            dec_nhn_money = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_nhn_money)

            spdList.subSetValue(prm_row_no, Me.e_col_no.nhn_money, dec_nhn_money)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>個付内容量(g)取得処理[納品量単位]</summary>
    ''****************************************************************
    Public Overrides Sub subSetNhnVolKoduke(ByVal prm_intRow As Integer, ByVal prm_koduke_nhn_vol As String)
        Try
            Dim strName As String = Nothing
            Dim dec_hitori As Decimal = 0
            Dim dec_nhn_vol As Decimal = 0
            Dim dec_nhn_money As Decimal = 0
            Dim use_tani_no As Integer = 0

            ''tagに内容を更新
            spdList.subSetTag(prm_intRow, e_col_no.k_tanka, prm_koduke_nhn_vol)
            ' The delivered string is stored in k_tanka's tag before the items are fetched.
            ' Quantity and money are plain sums over the items, without rounding. Example: items
            ' of 2 at 150 and 1.5 at 80 give 3.5 and 420. No items give 0 and 0.
            Dim srKoduke() As srtKoduke = Me.fncGetKodukeInf(prm_intRow, False, True)
            ''納品量・納品金額を集計
            If Not IsNothing(srKoduke) Then

                For index As Integer = 0 To srKoduke.Length - 1

                    dec_nhn_vol += srKoduke(index).nhn_vol
                    dec_nhn_money += (srKoduke(index).nhn_vol * srKoduke(index).tanka)

                Next
            End If

            spdList.subSetValue(prm_intRow, Me.e_col_no.nhn_start, dec_nhn_vol)
            spdList.subSetValue(prm_intRow, Me.e_col_no.nhn_money, dec_nhn_money)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''****************************************************************
    ' <summary>小付ロックセット</summary>
    ''****************************************************************
    Public Overrides Sub subSetKodukeLock(ByVal prm_intRow As Integer)

        Try
            ''小付行
            Dim mst_b As Integer = Me.e_col_no.gyo_cd - 1
            Dim White As System.Drawing.Color
            spdList.subSetLock(prm_intRow, Me.e_col_no.hitori_start, prm_intRow, mst_b, True, White, White)
            spdList.subSetLock(prm_intRow, Me.e_col_no.tanka, prm_intRow, Me.e_col_no.tanka, True, White, White)
            spdList.subSetLock(prm_intRow, Me.e_col_no.eiyoka_hitori, prm_intRow, Me.e_col_no.eiyoka_hitori, True, White, White)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>更新区分取得処理</summary>
    ''****************************************************************
    Public Overrides Sub subSetKodukeUpdFlg(ByVal prm_intRow As Integer, ByVal prm_upd_flg As String)

        Try

            Dim str_upd_flg As String = Nothing
            Dim saison_str As String = Nothing
            ' The update flags are rebuilt from the items: e_save_mode.ins becomes 1 and anything
            ' else 2. They are joined by tabs into the k_naiyo tag, replacing the string written
            ' at load. No items leave the tag as Nothing.
            Dim srKoduke() As srtKoduke = Me.fncGetKodukeInf(prm_intRow, False)

            ''tagに内容を更新
            If Not IsNothing(srKoduke) Then

                For index As Integer = 0 To srKoduke.Length - 1

                    str_upd_flg = CStr(If(srKoduke(index).upd_flg = e_save_mode.ins, 1, 2))
                    saison_str &= If(IsNothing(saison_str), "", vbTab) & Integer.Parse(str_upd_flg).ToString

                Next
            End If

            Me.spdList.subSetTag(prm_intRow, Me.e_col_no.k_naiyo, saison_str)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>使用量(g)・納品量(g)取得</summary>
    ''****************************************************************
    Protected Overrides Sub subSetUseNhnVol(ByVal prm_intRow As Integer, ByVal prm_koduke_use_vol As String, ByVal prm_koduke_nhn_vol As String)

        Try

            ' Actual-use grams and the cooked amount are refreshed only when the planned-use start
            ' is above 0. Delivered quantity and money are refreshed only when nhn_start exists.
            If Me.pro_intUseColStart(0) > 0 Then
                ''使用量(g)=個付内容量×使用量/1000
                Call Me.subSetUseRyoKoduke(prm_intRow, Me.pro_intJskUseColStart(0), prm_koduke_use_vol)
                ''できあがり量、残食量
                Call Me.subSetDekiagari(prm_intRow)
            End If

            If Me.e_col_no.nhn_start > 0 Then
                ''納品量(g)
                Call subSetNhnVolKoduke(prm_intRow, prm_koduke_nhn_vol)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the rows from 1 and refreshes usage. Food rows turn their gram tags back into a
    ''' quantity through subCalcUseRyo. Kozuke rows go through subSetUseRyoKoduke on actual use with
    ''' an empty string. Other row kinds are skipped.
    ''' </summary>
    Public Overrides Sub subCalcUseRyoAll()

        Try

            Dim e_row_kind As e_kon_row_kind

            For index As Integer = 1 To Me.spdList.Prp_RowCnt - 1

                e_row_kind = Me.fncGetRowKind(index)

                Select Case e_row_kind

                    Case e_kon_row_kind.shn
                        ''使用量(g)
                        Call Me.subCalcUseRyo(index)
                    Case e_kon_row_kind.ktu
                        ''使用量(g)
                        Call Me.subSetUseRyoKoduke(index, Me.pro_intJskUseColStart(0), "")
                End Select

            Next

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs per-person grams again for food rows whose actual-use value is above 0, keeping each
    ''' row's current netusonn state. Rows with 0 are left as they are.
    ''' </summary>
    Public Sub subCalcHitoriAll()

        Try

            Dim dec_use_ryo As Decimal
            Dim dec_hitori As Decimal
            Dim e_row_kind As e_kon_row_kind
            Dim blnConc As Boolean

            For index As Integer = 1 To Me.spdList.Prp_RowCnt - 1

                e_row_kind = Me.fncGetRowKind(index)

                Select Case e_row_kind

                    Case e_kon_row_kind.shn
                        '使用量が0の場合null扱い
                        ''使用量
                        dec_use_ryo = CDec(spdList.fncGetValue(index, Me.pro_intJskUseColStart(0), True))
                        If dec_use_ryo > 0 Then

                            blnConc = CBool(spdList.fncGetValue(index, Me.e_col_no.netusonn, True))
                            ''1人分量
                            dec_hitori = CDec(spdList.fncGetValue(index, Me.pro_intHitoriColStart(0) + 2, True))
                            Call subSetHitori_g(index, Me.pro_intHitoriColStart(0) + 2, dec_hitori, blnConc, True)

                        End If
                End Select

            Next

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''****************************************************************
    ' <summary>食品ブレーク処理</summary>
    ''****************************************************************
    Protected Overrides Sub subSetKodukeBreak( _
        ByVal prm_recalc As Boolean, _
        ByVal prm_bef_row_no As Integer, _
        ByVal prm_hbun_tani As Integer, _
        ByVal prm_koduke_no As String, _
        ByVal prm_koduke_bun As String, _
        ByVal prm_koduke_naiyo As String, _
        ByVal prm_koduke_tanka As String, _
        ByVal prm_koduke_btn As String, _
        ByVal prm_koduke_upd_flg As String, _
        ByVal prm_koduke_yti_use_vol As String, _
        Optional ByVal prm_koduke_jsk_use_vol As String = "", _
        Optional ByVal prm_koduke_nhn_vol As String = "")

        ''小付値をtagにセット
        Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.kozuke, prm_koduke_no)
        ''文字を表示
        Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_h_bun, prm_koduke_bun)
        ' The loaded strings go to the parent row: numbers in the kozuke tag, per-person, content
        ' and price strings as texts, the mark as button text, and update flags in the k_naiyo
        ' tag. subOvrSetKodukeParent runs last, after the usage and delivered steps.
        Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_naiyo, prm_koduke_naiyo)
        Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_tanka, prm_koduke_tanka)
        ''ボタン文字を表示
        Me.spdList.subSetCellText(prm_bef_row_no, Me.e_col_no.kozuke, prm_koduke_btn, , 0, &H63, &H63, , , "", False)
        ''更新区分
        Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_naiyo, prm_koduke_upd_flg)
        ' With prm_recalc, actual-use grams are recomputed from the existing tags. Without it,
        ' each supplied string is stored and applied. Planned and actual strings both go into the
        ' k_h_bun tag, so when both are given the actual-use string is the one that remains.
        If prm_recalc Then
            ''使用量(g)=個付内容量×使用量/1000
            Call Me.subSetUseRyoKoduke(prm_bef_row_no, Me.pro_intJskUseColStart(0), "")
        Else
            If (Not IsNothing(prm_koduke_yti_use_vol)) Then
                Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_h_bun, prm_koduke_yti_use_vol)
                Call Me.subSetUseRyoKoduke(prm_bef_row_no, Me.pro_intUseColStart(0), prm_koduke_yti_use_vol)
            End If

            If (Not IsNothing(prm_koduke_jsk_use_vol)) Then
                Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_h_bun, prm_koduke_jsk_use_vol)
                Call Me.subSetUseRyoKoduke(prm_bef_row_no, Me.pro_intJskUseColStart(0), prm_koduke_jsk_use_vol)
            End If

            If (Not IsNothing(prm_koduke_nhn_vol)) Then
                ' The delivered string is stored in k_tanka's tag and summed into quantity and
                ' money through subSetNhnVolKoduke.
                Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_tanka, prm_koduke_nhn_vol)
                Call Me.subSetNhnVolKoduke(prm_bef_row_no, prm_koduke_nhn_vol)
            End If

        End If

        ''使用量（小付反映後実行）
        Call Me.subOvrSetKodukeParent( _
            prm_bef_row_no, _
            prm_hbun_tani, _
            prm_koduke_no, _
            prm_koduke_bun, _
            prm_koduke_naiyo, _
            prm_koduke_tanka)

    End Sub

    ''****************************************************************
    ' <summary>個付単位セット処理</summary>
    ''****************************************************************
    Public Overrides Sub subSetKodukeTaniCell( _
        ByVal prm_intRow As Integer, _
        ByVal prm_tani As Integer, _
        ByVal prm_strTanka As String)

        Try

            Dim dt As DataTable
            Dim strUseNm As String
            Dim intUseTani As Integer

            ' Looks up the kozuke unit by its code. No match leaves the name empty and the code 0,
            ' and these are still written to every block.
            dt = Me.pro_clsDb.fncGetTblData( _
                                        e_data_kind.m_kozuke, _
                                        , _
                                        "個付単位コード=" & prm_tani.ToString)

            Using dt

                strUseNm = ""
                intUseTani = 0

                If dt.Rows.Count > 0 Then

                    strUseNm = dt.Rows(0).Item("個付単位名")
                    intUseTani = dt.Rows(0).Item("個付単位コード")

                End If

                ''一人分始動位置ループ
                For index As Integer = 0 To Me.pro_TaniCnt - 1
                    ''一人分量単位
                    Me.spdList.subSetText(prm_intRow, Me.pro_intHitoriColStart(index) + 1, strUseNm)
                    ' Each block's per-person unit, and its planned and actual unit where those
                    ' columns exist, take the same kozuke unit and name.
                    Me.spdList.subSetTag(prm_intRow, Me.pro_intHitoriColStart(index) + 1, intUseTani)

                    ''使用量単位
                    If Me.pro_UseColCnt > 0 Then
                        Call subYtiUseTaniSelect(prm_intRow, Me.pro_intUseColStart(index) + 1, intUseTani, strUseNm, prm_strTanka)
                    End If

                    ''実績使用量単位
                    If Me.pro_JskUseColCnt > 0 Then
                        Call subYtiUseTaniSelect(prm_intRow, Me.pro_intJskUseColStart(index) + 1, intUseTani, strUseNm, prm_strTanka)
                    End If

                Next

                ' The price unit text becomes "/" plus the unit name, so a unit named 袋 shows
                ' "/袋". The order and delivered units follow where those columns exist, and the
                ' row is then locked through subSetKodukeLock.
                If Me.e_col_no.tanka_tani > 0 Then
                    Me.spdList.subSetText(prm_intRow, Me.e_col_no.tanka_tani, "/" & strUseNm)
                End If

                ''発注量(g)
                If Me.e_col_no.htu_start > 0 Then
                    Me.spdList.subSetText(prm_intRow, Me.e_col_no.htu_start + 1, strUseNm)
                    Me.spdList.subSetTag(prm_intRow, Me.e_col_no.htu_start + 1, intUseTani)
                End If

                ''納品量(g)
                If Me.e_col_no.nhn_start > 0 Then
                    Me.spdList.subSetText(prm_intRow, Me.e_col_no.nhn_start + 1, strUseNm)
                    Me.spdList.subSetTag(prm_intRow, Me.e_col_no.nhn_start + 1, intUseTani)
                End If

            End Using

            ''小付ロック
            Call Me.subSetKodukeLock(prm_intRow)


        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>使用量（ｇ）取得処理</summary>
    ''****************************************************************
    Public Overrides Sub subCalcUseRyo(ByVal prm_intRow As Integer)

        Try

            Dim intCalcUseTani As Integer = 0
            Dim dec_use_vol As Decimal = 0
            Dim dec_use_ryo As Decimal = 0
            Dim dec_kan_vol As Decimal = 0
            Dim strTaniList() As String

            ' This reverses subSetUseNhnG. The gram tag of the calculation column, divided by the
            ' conversion of the unit tagged beside it, gives the quantity written to the cell.
            ' Example: 600 g with unit 2 at 200 gives 3. A conversion of 0 or less writes 0, and a
            ' unit tag of 0 makes the index -1 and throws.
            intCalcUseTani = CInt(spdList.fncGetTag(prm_intRow, Me.pro_intCalcUseColNo + 1))
            dec_use_vol = CDec(spdList.fncGetTag(prm_intRow, Me.pro_intCalcUseColNo))

            ''個付あり
            strTaniList = Me.spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
            dec_kan_vol = Decimal.Parse(strTaniList(intCalcUseTani - 1))
            If dec_kan_vol > 0 Then
                dec_use_ryo = dec_use_vol / dec_kan_vol
                dec_use_ryo = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_use_ryo)
            End If

            spdList.subSetValue(prm_intRow, Me.pro_intCalcUseColNo, dec_use_ryo)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>使用量(g),納品量(g)計算</summary>
    ''****************************************************************
    Protected Sub subSetUseNhnG(ByVal prm_row As Integer, ByVal prm_col As Integer)

        Try

            Dim intUseTani As Integer
            Dim dec_use_vol As Decimal
            Dim dec_inp_val As Decimal
            Dim dec_kan_vol As Decimal
            Dim strTaniList() As String

            ' Grams = typed value × the conversion of the unit in the next column's tag. The
            ' result is stored in the value cell's tag without rounding. Example: 3 × 200 = 600. A
            ' conversion of 0 or less stores 0.
            intUseTani = spdList.fncGetTag(prm_row, prm_col + 1)
            dec_inp_val = CDec(spdList.fncGetValue(prm_row, prm_col, True))
            dec_use_vol = 0

            ''個付あり
            strTaniList = Me.spdList.fncGetText(prm_row, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
            dec_kan_vol = Decimal.Parse(strTaniList(intUseTani - 1))
            If dec_kan_vol > 0 Then
                dec_use_vol = dec_inp_val * dec_kan_vol
            End If
            spdList.subSetTag(prm_row, prm_col, dec_use_vol)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>できあがり量(kg)計算</summary>
    ''****************************************************************
    Public Sub subSetDekiagari(ByVal prm_row As Integer)

        Try
            ''選択行を起点とした料理行を探す
            Dim i As Integer = 0
            Dim jidx As Integer = 0
            Dim dblZansyoku_sum As Double = 0
            Dim idxRyo As Integer = 0
            Dim intCalcUseTani As Integer = 0
            Dim dec_okiire As Decimal = 0
            Dim dec_hitori As Decimal = 0
            Dim strUseNm As String
            Dim strTaniList() As String

            ' Searches upward from the row above prm_row for the nearest dish row. If none is
            ' found, nothing is computed.
            For i = prm_row - 1 To 1 Step -1
                If fncGetRowKind(i) = e_kon_row_kind.ryo Then
                    idxRyo = i
                    Exit For
                End If
            Next

            If idxRyo = 0 Then Exit Sub

            ' Sums rows until the next dish row or the end of the grid. Rows of other kinds add 0
            ' because dec_hitori is reset on each pass.
            For idx As Integer = idxRyo + 1 To Me.spdList.Prp_RowCnt - 1

                dec_hitori = 0

                Select Case fncGetRowKind(idx)

                    Case e_kon_row_kind.ryo
                        ''次の料理行で終了
                        Exit For

                    Case e_kon_row_kind.shn

                        strUseNm = spdList.fncGetTag(idx, Me.pro_intHitoriColStart(0) + 1)
                        ' A per-person unit tag of "" or "0" means no kozuke. The grams are
                        ' multiplied by kan_nin of shs_inf(0) and rounded, then divided by 1000
                        ' and rounded again. Example: 80 g for 150 gives 12000, so 12 kg.
                        If strUseNm = "" Or strUseNm = "0" Then
                            Dim decKozuke As Decimal
                            ''個付なしの場合できあがり量(kg)は一人分量×人数/1000
                            decKozuke = CDec(spdList.fncGetValue(idx, Me.pro_intHitoriColStart(0) + 2, True))
                            dec_hitori = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, (decKozuke * Me.pro_srtPrmkey.shs_inf(0).kan_nin))
                            'kg変換
                            dec_hitori = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, (dec_hitori / 1000))

                        Else
                            ' With a unit set, block 0's actual-use value is used as it is for
                            ' unit 1. For other units it is multiplied by that unit's conversion
                            ' and divided by 1000. Example: 4 units at 500 gives 2.
                            intCalcUseTani = spdList.fncGetTag(idx, Me.pro_intJskUseColStart(0) + 1)
                            strTaniList = Me.spdList.fncGetText(idx, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
                            Dim dec_tani_kanzan As Decimal = Decimal.Parse(strTaniList(intCalcUseTani - 1))
                            ''使用量（ｋｇ）
                            dec_hitori = Me.spdList.fncGetValue(idx, Me.pro_intJskUseColStart(0), True)
                            ''個付の場合はkg変換が必要
                            If intCalcUseTani > 1 Then
                                ''使用量（ｋｇ）
                                dec_hitori = Me.spdList.fncGetValue(idx, Me.pro_intJskUseColStart(0), True)
                                ''kgに変換するため/1000
                                dec_hitori = ((dec_hitori * dec_tani_kanzan) / 1000)
                                dec_hitori = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_hitori)
                            End If

                        End If

                    Case e_kon_row_kind.ktu
                        ''小付の場合

                        Dim srKDs() As srtKoduke = Me.fncGetKodukeInf(idx, True)
                        ' Each kozuke item adds content × usage ÷ 1000, rounded per item. Example:
                        ' items 250 × 4 and 100 × 6 add 1 + 0.6 = 1.6.
                        Dim dec_kodukeNo As Decimal

                        If Not IsNothing(srKDs) Then

                            For index As Integer = 0 To srKDs.Length - 1

                                '(個付内容量×使用量)/1000
                                dec_kodukeNo = srKDs(index).naiyo * srKDs(index).use_vol
                                dec_kodukeNo = (dec_kodukeNo / 1000)
                                dec_hitori += Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_kodukeNo)

                            Next

                        End If

                End Select

                dblZansyoku_sum += Convert.ToDouble(dec_hitori)
            Next
            ' The total is written to the dish row and then pushed through subEvtEditModeOff as a
            ' cooked-amount edit. That clamps the leftover kg, recomputes the rate and sets the
            ' edit flag.
            spdList.subSetValue(idxRyo, Me.e_col_no.zan_dekiagari_kg, dblZansyoku_sum)
            subEvtEditModeOff(idxRyo, Me.e_col_no.zan_dekiagari_kg, dblZansyoku_sum)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''****************************************************************
    ' <summary>残食率計算</summary>
    ''****************************************************************
    Protected Sub subSetZansyokuRitu(ByVal prm_row As Integer)

        Try
            Dim dec_zan_dekiagari_kg As Decimal
            Dim dec_zan_zansyoku_kg As Decimal
            Dim dec_zan_zanshoku_ritu As Decimal

            ' Rate = leftover ÷ cooked × 100, or 0 when either is 0, rounded and capped at 100.
            ' Example: 1.5 of 12 kg gives 12.5.
            dec_zan_dekiagari_kg = CDec(spdList.fncGetValue(prm_row, Me.e_col_no.zan_dekiagari_kg, True))
            dec_zan_zansyoku_kg = CDec(spdList.fncGetValue(prm_row, Me.e_col_no.zan_zansyoku_kg, True))
            dec_zan_zanshoku_ritu = If(dec_zan_zansyoku_kg = 0 OrElse dec_zan_dekiagari_kg = 0, 0, _
                dec_zan_zansyoku_kg / dec_zan_dekiagari_kg * 100)
            dec_zan_zanshoku_ritu = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_zan_zanshoku_ritu)

            spdList.subSetValue(prm_row, Me.e_col_no.zan_zanshoku_ritu, If(dec_zan_zanshoku_ritu > 100, 100, dec_zan_zanshoku_ritu))

        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''****************************************************************
    ' <summary>料金の計算</summary>
    ''****************************************************************
    Protected Overrides Sub subOvrSumMoney()

        Try

            Dim dec_shn_tanka As Decimal = 0
            Dim dec_koduke_tanka As Decimal = 0
            Dim dec_koduke_tax As Decimal = 0
            Dim dec_nhn_tanka As Decimal = 0
            Dim dec_nhn_money As Decimal = 0
            Dim dec_tax_money As Decimal = 0
            Dim dec_sum_money As Decimal = 0
            Dim dec_sum_tax As Decimal = 0
            Dim e_row_kind As e_kon_row_kind
            Dim strTax() As String
            Dim e_ZeiKbn As e_tax_kbn = e_tax_kbn.soto_tax
            Dim e_ZeiRate As e_tax_rate_kbn = e_tax_rate_kbn.tax1

            ' Nothing is totalled when the total label is missing.
            If Me.lblTtlPlice Is Nothing Then Exit Sub

            For index As Integer = 1 To Me.spdList.Prp_RowCnt - 1

                e_row_kind = Me.fncGetRowKind(index)
                dec_shn_tanka = 0
                dec_tax_money = 0

                Select Case e_row_kind

                    Case e_kon_row_kind.shn, e_kon_row_kind.ktu

                        ''消費税を求める
                        strTax = Me.spdList.fncGetTag(index, Me.e_col_no.tanka).Split(vbTab)
                        ' The tanka tag carries the tax class and rate class as a tab-joined pair.
                        ' Both parts must be present on every food and kozuke row, or the parse
                        ' throws.
                        e_ZeiKbn = Integer.Parse(strTax(0))
                        e_ZeiRate = Integer.Parse(strTax(1))

                        Select Case e_row_kind
                            Case e_kon_row_kind.shn
                                ' A food row is taxed only under the outside-tax class, as money ×
                                ' the rate from sys_inf.tax_rate ÷ 100, rounded in kirisute mode.
                                ' Example: 1234 at 8 gives 98.72 before rounding. Rows with money
                                ' of 0 or less add nothing.
                                dec_nhn_money = Me.spdList.fncGetValue(index, Me.e_col_no.nhn_money, True)
                                If dec_nhn_money > 0 Then

                                    dec_shn_tanka = dec_nhn_money
                                    If e_ZeiKbn = e_tax_kbn.soto_tax Then
                                        dec_tax_money = dec_shn_tanka * (Me.pro_srtPrmkey.sys_inf.tax_rate(e_ZeiRate) / 100)
                                        dec_tax_money = Me.pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, dec_tax_money)
                                    End If
                                End If
                            Case e_kon_row_kind.ktu
                                ' A kozuke row's money comes from nhn_money, but its tax is
                                ' computed per item. Each item's tanka × delivered quantity is
                                ' rounded, then taxed and rounded in kirisute mode, and the item
                                ' taxes are summed. Item data must exist whenever the money is
                                ' positive.
                                dec_nhn_money = Me.spdList.fncGetValue(index, Me.e_col_no.nhn_money, True)
                                If dec_nhn_money > 0 Then

                                    dec_shn_tanka = dec_nhn_money
                                    ''小付の場合
                                    Dim srKDs() As srtKoduke = Me.fncGetKodukeInf(index, False, True)

                                    For k As Integer = 0 To srKDs.Length - 1

                                        dec_koduke_tanka = srKDs(k).tanka * srKDs(k).nhn_vol
                                        dec_koduke_tanka = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_koduke_tanka)

                                        If e_ZeiKbn = e_tax_kbn.soto_tax Then
                                            dec_koduke_tax = dec_koduke_tanka * (Me.pro_srtPrmkey.sys_inf.tax_rate(e_ZeiRate) / 100)
                                            dec_koduke_tax = Me.pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, dec_koduke_tax)
                                            dec_tax_money += dec_koduke_tax

                                        End If

                                    Next

                                End If

                        End Select

                        ' Each row adds money plus tax to the grand total, and its tax to the tax
                        ' total.
                        dec_sum_money += (dec_shn_tanka + dec_tax_money)
                        dec_sum_tax += dec_tax_money

                End Select

            Next

            ' The per-person price is computed only when there is a meal count with a positive jitu_nin.
            If Me.pro_srtPrmkey.shs_inf IsNot Nothing AndAlso Me.pro_srtPrmkey.shs_inf(0).jitu_nin > 0 Then
                dec_shn_tanka = dec_sum_money / Me.pro_srtPrmkey.shs_inf(0).jitu_nin
                dec_shn_tanka = Me.pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_shn_tanka)
            Else
                dec_shn_tanka = 0
            End If

            ' The labels use "###,###,##0.00", so 1234567.5 shows as 1,234,567.50 and 0 as 0.00.
            ' Example per person: 45000 with jitu_nin 150 shows 300.00.
            Me.lblTtlPlice.Text = dec_sum_money.ToString("###,###,##0.00")
            Me.lblTtlPliceTax.Text = dec_sum_tax.ToString("###,###,##0.00")
            Me.lblHitoriTanka.Text = dec_shn_tanka.ToString("###,###,##0.00")


        Catch ex As ThrowException
            ex.subAddKeiro( _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, _
                ex, _
                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region


#Region "発注単位を元に発注量単位,納品量単位をセット"
    ''****************************************************************
    ' <summary>発注量・納品量単位セット</summary>
    ''****************************************************************
    Protected Overrides Sub subSetJsk(ByVal prm_intRow As Integer, ByVal prm_hatyu_tani As Integer)

        ' The order and delivered units both take prm_hatyu_tani, with its name from s_tani_name.
        ' A name list that is too short leaves the name empty.
        Dim strTaniList() As String = Me.spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_name, True).Split(vbTab)
        Dim strTaniMei As String = ""

        If strTaniList.Length >= prm_hatyu_tani Then
            strTaniMei = strTaniList(prm_hatyu_tani - 1)
        End If

        ''発注量単位
        Call subJskTaniSelect(prm_intRow, Me.e_col_no.htu_start + 1, prm_hatyu_tani, strTaniMei)

        ''納品量単位
        Call subJskTaniSelect(prm_intRow, Me.e_col_no.nhn_start + 1, prm_hatyu_tani, strTaniMei)

        ''単価取得
        Dim strTanka As String
        ' The unit price is taken from the same position in s_tani_tanka without a length check,
        ' so prm_hatyu_tani must be between 1 and the number of price entries. Example: unit 2
        ' takes the second name and the second price.
        strTaniList = Me.spdList.fncGetText(prm_intRow, Me.e_col_no.s_tani_tanka, True).Split(vbTab)
        strTanka = strTaniList(prm_hatyu_tani - 1)
        Me.spdList.subSetText(prm_intRow, Me.e_col_no.tanka, strTanka)

    End Sub
#End Region

End Class
