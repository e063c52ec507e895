' Recomputes money totals, per-person values and unit data for a FarPoint Spread grid, and writes
' the results into cells and labels; each row is classified by fncGetRowKind. subOvrTtlSet is the
' refresh entry point: it can install SUM formulas on the total row, then recalculates nutrient
' totals, then calls subOvrSumMoney, which hands off to subOvrGenanTanka in genan mode. Koduke
' rows keep parallel tab-separated lists of numbers, amounts, contents and prices in cell text and
' tags. subSetKodukeBreak stores these lists, and subOvrSetKodukeParent, also called by
' subKodukeMeiReset, turns the entry that matches pro_koduke_base into per-person cells. The
' methods share the grid, the e_col_no indexes, and the tax rates and head counts in
' pro_srtPrmkey.
Imports System.Drawing
Imports FarPoint.Win.Spread
Partial Public Class clsKonEdit
    '利用量計算するかどうか
    '一人列開始位置
    '利用量列開始位置
    '利用量再計算 計算の元になるグリッド列index
    ''' <summary>
    ''' Column indexes start at -99, so a column this grid does not use stays unassigned; checks
    ''' such as tanka &gt; 0 rely on this.
    ''' </summary>
    Protected Class cls_col_no
        Public key As Integer = -99
        Public ryo_shn_inf As Integer = -99
        Public s_tani_no As Integer = -99
        Public s_tani_name As Integer = -99
        Public s_tani_kanzan As Integer = -99
        Public s_tani_tanka As Integer = -99
        Public k_h_bun As Integer = -99
        Public k_naiyo As Integer = -99
        Public k_tanka As Integer = -99
        Public no As Integer = -99
        Public shn_ico As Integer = -99
        Public ryo_ico As Integer = -99
        Public ryo_no As Integer = -99
        Public name As Integer = -99
        Public kozuke As Integer = -99
        Public netusonn As Integer = -99
        Public haiki As Integer = -99
        ''' <summary>
        ''' hitori_start begins a block of three per-person cells. The value at hitori_start is the
        ''' amount in the chosen unit. The tag at hitori_start + 1 holds that unit's 1-based
        ''' position in the s_tani lists, and 0 selects the haiki-adjusted path in subOvrGenanTanka.
        ''' The value at hitori_start + 2 is what that path converts from.
        ''' </summary>
        Public hitori_start As Integer = -99
        Public cut_cd As Integer = -99
        Public cut_name As Integer = -99
        Public gyo_cd As Integer = -99
        Public gyo_name As Integer = -99
        Public tanka As Integer = -99
        Public tanka_tani As Integer = -99
        Public tyouri_siji_txt As Integer = -99
        Public tyouri_siji_btn As Integer = -99
        Public eiyoka_hitori As Integer = -99
        Public eiyoka_start As Integer = -99
        Public htu_start As Integer = -99
        Public nhn_start As Integer = -99
        Public nhn_money As Integer = -99
        Public sanchi_cd As Integer = -99
        Public sanchi_name As Integer = -99
        Public biko As Integer = -99
        Public zan_dekiagari_kg As Integer = -99
        Public zan_zansyoku_kg As Integer = -99
        Public zan_zanshoku_ritu As Integer = -99

    End Class

    '================================================================================
    '○機能      ：一人・食数分　金額計算
    '              計算
    '                食数一人当りの本日の金額を出す
    '================================================================================
    Protected Overridable Sub subOvrSumMoney()
        ' Walks rows 1 to Prp_RowCnt - 1 and adds a price only for shn_ryo and shn_koduke rows,
        ' plus an external tax for soto_tax rows. It then shows the total with tax, the tax alone,
        ' and the total divided by jitu_nin of shs_inf(0). Each price is rounded half-up to two
        ' decimals before tax is taken, and tax is rounded separately with kirisute, so the totals
        ' are sums of rounded parts. Example: tanka 123.45 at 0.37 per person gives 45.6765,
        ' rounded to 45.68; at a rate of 8 the tax is 3.6544 before its own rounding.
        Try
            'DO:  構造化 2020/02/03 ---------------------------------------------
            '--- 変数定義 ---
            Dim intRow As Integer
            Dim heikin_ryo As Decimal = 0.0000000000

            Dim curPrice1, curPrice2 As Decimal
            Dim curOne1, curOne2 As Decimal
            Dim taxKbn As clsEnum.e_tax_kbn = clsEnum.e_tax_kbn.soto_tax
            Dim taxRate As clsEnum.e_tax_rate_kbn = clsEnum.e_tax_rate_kbn.tax1
            Dim tanka_wk As Decimal
            Dim tax As Decimal
            Dim sum_ttl_price_tax As Decimal = 0
            Dim k_tanka, nai_price, nai_tax As Decimal
            Dim rowKind As clsEnum.e_kon_row_kind

            'DO:  構造化 2020/02/03 ---------------------------------------------

            If pro_kon_edit_mode = clsEnum.e_kon_edit_mode.genan Then
                ' Genan mode skips everything below, including the lblTtlPlice guard.
                ' subOvrGenanTanka writes only lblHitoriTanka, so lblTtlPlice and lblTtlPliceTax
                ' keep their previous text.
                subOvrGenanTanka()
                Exit Sub
            End If
            ' Without the total label nothing is calculated or shown.
            If IsNothing(Me.lblTtlPlice) Then Exit Sub
            ' Row 0 is never priced because the loop starts at 1.
            For intRow = 1 To spdList.Prp_RowCnt - 1
                'DO:  構造化 2020/02/03 ---------------------------------------------
                tanka_wk = CDec(spdList.fncGetValue(intRow, Me.e_col_no.tanka, True))
                rowKind = fncGetRowKind(intRow)


                'DO:  構造化 2020/02/03 ---------------------------------------------
                curPrice1 = 0
                ' Both parts start at zero for each row, so a shn_ryo row with a tanka of zero or
                ' less adds nothing to any total.
                curPrice2 = 0
                Select Case rowKind
                    Case clsEnum.e_kon_row_kind.shn_ryo, clsEnum.e_kon_row_kind.shn_koduke

                        ' The tanka cell's tag holds the tax kind and the rate key, separated by a
                        ' tab. Integer.Parse throws on a missing or non-numeric part, and the
                        ' Catch below turns that into a ThrowException that aborts the whole
                        ' calculation.
                        Dim taxKbnRate() As String = Me.spdList.fncGetTag(intRow, Me.e_col_no.tanka).Split(vbTab)
                        taxKbn = Integer.Parse(taxKbnRate(0))
                        taxRate = Integer.Parse(taxKbnRate(1))


                        Select Case rowKind
                            'DO 食材 画面の一人当りを計算 ---------------------------------------------
                            Case clsEnum.e_kon_row_kind.shn_ryo
                                If tanka_wk > 0 Then
                                    '一人量取得
                                    heikin_ryo = CDec(Me.spdList.fncGetValue(intRow, pro_intUseColStart(0), True))
                                    curPrice1 = tanka_wk * heikin_ryo '金額

                                    '④～⑥の金額を計算し初期表示
                                    curPrice1 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, curPrice1, 2)
                                    ' Only soto_tax rows get a separate tax; for any other kind
                                    ' the price is taken as final and curPrice2 stays 0.
                                    If taxKbn = clsEnum.e_tax_kbn.soto_tax Then
                                        curPrice2 = curPrice1 * (pro_srtPrmkey.sys_inf.tax_rate(taxRate) / 100)
                                        curPrice2 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, curPrice2, 2)

                                    End If
                                Else
                                    '単価0
                                End If

                            Case clsEnum.e_kon_row_kind.shn_koduke
                                ' Each child entry in the table from fncGetKodukeInf is priced as
                                ' tanka × use_vol, then rounded and taxed one by one. So three
                                ' children of 10.004 each add up to 30.00, not 30.01. The row's
                                ' single tax kind and rate apply to every child, and there is no
                                ' tanka > 0 check on this path.
                                Dim koduke_tbl() As clsShard.srtKoduke = Me.fncGetKodukeInf(intRow, True, False)

                                For koduke_idx As Integer = 0 To koduke_tbl.Length - 1
                                    'DO 子付け　単価を登録マスタから取得　スプレッドから取得してはいけない ---------------------------------------------
                                    nai_price = koduke_tbl(koduke_idx).tanka * koduke_tbl(koduke_idx).use_vol

                                    '④～⑥の金額を計算し初期表示
                                    nai_price = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, nai_price, 2)
                                    curPrice1 += nai_price
                                    If taxKbn = clsEnum.e_tax_kbn.soto_tax Then
                                        nai_tax = nai_price * (pro_srtPrmkey.sys_inf.tax_rate(taxRate) / 100)
                                        nai_tax = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, nai_tax, 2)
                                        curPrice2 += nai_tax

                                    End If
                                Next
                        End Select

                        '消費税の総額と合計の総計
                        sum_ttl_price_tax += curPrice1 + curPrice2
                        ' tax is kept separately for lblTtlPliceTax, while sum_ttl_price_tax
                        ' already includes it.
                        tax += curPrice2
                End Select
            Next

            ' curOne1 stays 0 unless jitu_nin > 0, which avoids a division by zero; in that case
            ' the per-person label shows 0.00. Example: 12,345.67 over 40 people is 308.64175,
            ' rounded to 308.64.
            curOne1 = 0

            '一人当り
            If Me.pro_srtPrmkey.shs_inf(0).jitu_nin > 0 Then
                curOne1 = sum_ttl_price_tax / Me.pro_srtPrmkey.shs_inf(0).jitu_nin

                curOne1 = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, curOne1, 2)
            End If

            ' The format always shows two decimals with group separators, so 1234.5 shows as
            ' 1,234.50 and 0 shows as 0.00.
            Me.lblTtlPlice.Text = sum_ttl_price_tax.ToString("###,###,##0.00")
            Me.lblTtlPliceTax.Text = tax.ToString("###,###,##0.00")
            Me.lblHitoriTanka.Text = curOne1.ToString("###,###,##0.00")

            'DO:  構造化 2020/02/03 ---------------------------------------------
        Catch ex As clsShard.ThrowException
            ' An exception that was already wrapped lower down gets this class and method added
            ' through subAddKeiro and is rethrown as is. Any other exception is wrapped once
            ' below, so each level of the call path is recorded. The other Catch blocks in this
            ' class follow the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' SUM formulas are installed only when prm_formula_set is True. After that, nutrient totals
    ''' are recalculated first and the money labels second.
    ''' </summary>
    Public Overridable Sub subOvrTtlSet(Optional ByVal prm_formula_set As Boolean = False)
        Try
            If prm_formula_set Then
                subOvrSetFormulaStr()
            End If
            '各栄養素の総量
            Call subSetEiyoTtlCalc()
            '全体の金額
            Call subOvrSumMoney()
            'DO:  構造化 2020/02/03 ---------------------------------------------
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Puts one SUM formula per nutrient column into row pro_TtlRowNo. Each formula sums that
    ''' column from the row below the total row down through Prp_RowCnt - 1 rows. It uses R1C1
    ''' notation, where R[n] is relative to the total row and the column number is absolute and
    ''' 1-based, hence int_col + 1. Example: int_col 10 with 25 rows gives SUM(R[1]C11:R[24]C11).
    ''' subSetReferenceStyle is called before any formula is set.
    ''' </summary>
    Protected Overridable Sub subOvrSetFormulaStr()
        Try
            Dim sum_formula As String = "SUM(R[1]C{0}:R[{1}]C{0})"
            Dim formula As String = ""
            Me.spdList.subSetReferenceStyle()
            '栄養の総値算出式
            For int_col As Integer = Me.e_col_no.eiyoka_hitori + 1 To e_col_no.eiyoka_hitori + pro_EiyokaCnt
                formula = String.Format(sum_formula, (int_col + 1).ToString, spdList.Prp_RowCnt - 1)
                Me.spdList.subSetFormula(clsEnum.e_spd_set_tani.cell, formula, pro_TtlRowNo, int_col)
            Next
            'DO:  構造化 2020/02/03 ---------------------------------------------
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '================================================================================
    '○機能      ：おかず子付け時の子付け部への表示
    '○返り値    ：
    '○引数      ：
    '            prm_koduke_no : 子付けの値
    '            prm_koduke_bun : 分量
    '            prm_koduke_naiyo : 内容
    '            prm_koduke_tanka : 単価
    '○機能詳細  ：子付け入力規則に基づき、転記する
    '○備考      ：
    '================================================================================
    Protected Overridable Sub subOvrSetKodukeParent(ByVal prm_intRow As Integer, _
                                                    ByVal prm_koduke_tani As Integer, _
                                                    ByVal prm_Koduke_no As String, _
                                                    ByVal prm_Koduke_bun As String, _
                                                    ByVal prm_Koduke_naiyo As String, _
                                                    ByVal prm_Koduke_tanka As String, _
                                                    Optional ByRef prm_set_hitori_bun As Decimal = 0)

        ' Finds the position of pro_koduke_base in the tab-separated number list and takes the
        ' entry at the same position from the amount, content and price lists, so all four lists
        ' must be parallel. Example: numbers 3, 5 and 8 with base 5 give col_no 2, so the second
        ' entry of each list is used. A col_no of 0 means the base was not found, and all three
        ' values become 0. There is no Try here, so a Decimal.Parse failure on an empty or
        ' non-numeric entry reaches the caller unwrapped.
        Dim blnNetusonn As Boolean
        Dim k_bun, k_naiy, k_tanka As Decimal
        Dim col_no As Integer = 0
        Dim no_wk As String() = prm_Koduke_no.Split(vbTab)
        '該当の子付けNoがどの列か
        For no_idx As Integer = 0 To no_wk.Length - 1
            If no_wk(no_idx) = pro_koduke_base Then
                col_no = no_idx + 1
                Exit For
            End If
        Next

        Dim bun_wk As String() = prm_Koduke_bun.Split(vbTab)
        Dim nai_wk As String() = prm_Koduke_naiyo.Split(vbTab)
        Dim tanka_wk As String() = prm_Koduke_tanka.Split(vbTab)

        k_bun = If(col_no = 0, 0D, Decimal.Parse(bun_wk(col_no - 1)))
        k_naiy = If(col_no = 0, 0D, Decimal.Parse(nai_wk(col_no - 1)))
        k_tanka = If(col_no = 0, 0D, Decimal.Parse(tanka_wk(col_no - 1)))
        blnNetusonn = CBool(Me.spdList.fncGetValue(prm_intRow, Me.e_col_no.netusonn, True))

        ' The per-person value is amount × content rounded half-up to three decimals; for example,
        ' 0.333 × 1.5 = 0.4995 becomes 0.500. It is also returned to the caller through the ByRef
        ' argument.
        prm_set_hitori_bun = k_bun * k_naiy
        prm_set_hitori_bun = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_set_hitori_bun, 3)

        '--- 共通計算
        Call Me.spdList.subSetValue(prm_intRow, Me.pro_intHitoriColStart(0), k_bun)
        Call Me.spdList.subSetValue(prm_intRow, Me.pro_intHitoriColStart(0) + 2, prm_set_hitori_bun)
        ' subSetHitori_g receives the product together with the row's netusonn flag.
        Call Me.subSetHitori_g(prm_intRow, Me.pro_intHitoriColStart(0) + 2, prm_set_hitori_bun, blnNetusonn, False)


        ' prm_koduke_tani is used only here, together with the chosen price converted to text.
        Call Me.subSetKodukeTaniCell(prm_intRow, prm_koduke_tani, k_tanka.ToString)
        If Me.e_col_no.tanka > 0 Then
            Me.spdList.subSetValue(prm_intRow, Me.e_col_no.tanka, k_tanka)

        End If
    End Sub
    Public Overridable Sub subSetNhnVolKoduke(ByVal prm_intRow As Integer, ByVal prm_koduke_nhn_vol As String)
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    Protected Overridable Sub subSetKodukeBreak _
    (ByVal prm_recalc As Boolean _
        , ByVal prm_bef_row_no As Integer _
        , ByVal prm_hbun_tani As Integer _
        , ByVal prm_koduke_no As String _
        , ByVal prm_koduke_bun As String _
        , ByVal prm_koduke_naiyo As String _
        , ByVal prm_koduke_tanka As String _
        , ByVal prm_koduke_btn As String _
        , ByVal prm_koduke_upd_flg As String _
        , ByVal prm_koduke_yti_use_vol As String _
        , Optional ByVal prm_koduke_jsk_use_vol As String = "" _
        , Optional ByVal prm_koduke_nhn_vol As String = "")

        ' The number list goes into the kozuke tag, and the amount, content and price lists go
        ' into the text of k_h_bun, k_naiyo and k_tanka. These are the same cells
        ' subKodukeMeiReset reads later to rebuild the row. prm_koduke_upd_flg is kept in the
        ' k_naiyo tag.
        Try
            'まず親の情報をセットする
            Call Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.kozuke, prm_koduke_no)
            Call Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_h_bun, prm_koduke_bun)
            Call Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_naiyo, prm_koduke_naiyo)
            Call Me.spdList.subSetText(prm_bef_row_no, Me.e_col_no.k_tanka, prm_koduke_tanka)
            Dim dummy As Color
            ' dummy is a default Color value passed for each colour argument.
            Call Me.spdList.subSetCellText(prm_bef_row_no, Me.e_col_no.kozuke, prm_koduke_btn, dummy, 0, _
                                            99, 99, dummy, dummy, "", False, clsEnum.e_alm_hzn.none)
            Call Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_naiyo, prm_koduke_upd_flg)
            '①自動で一人内容・利用量を計算する機能
            If Me.pro_intUseColStart(0) > 0 _
            AndAlso Me.pro_blnUseRyoCalc Then
                ' Use amounts are recalculated only when the grid has a first use column and
                ' pro_blnUseRyoCalc is set. With prm_recalc the calculation receives an empty
                ' string. Otherwise prm_koduke_yti_use_vol is stored in the k_h_bun tag and also
                ' passed on.
                If prm_recalc Then
                    Call Me.subSetUseRyoKoduke(prm_bef_row_no, Me.pro_intUseColStart(0), "")
                Else
                    Call Me.spdList.subSetTag(prm_bef_row_no, Me.e_col_no.k_h_bun, prm_koduke_yti_use_vol)
                    Call Me.subSetUseRyoKoduke(prm_bef_row_no, Me.pro_intUseColStart(0), prm_koduke_yti_use_vol)
                End If
            End If
            '子付九分割が押された場所へ親の情報をセットする
            Call Me.subOvrSetKodukeParent(prm_bef_row_no, prm_hbun_tani, prm_koduke_no, prm_koduke_bun, prm_koduke_naiyo, prm_koduke_tanka)


            'DO:  構造化 2020/02/03 ---------------------------------------------
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    Protected Overridable Sub subSetJsk(ByVal prm_intRow As Integer, ByVal prm_hatyu_tani As Integer)

    End Sub
    ''' <summary>
    ''' Reloads unit names, conversion factors and unit prices from the food master for every row
    ''' from 0 on, and writes each as a four-field tab-separated list. A row with no match in the
    ''' master gets three tabs, which is four empty fields, so later Split calls still return four
    ''' entries.
    ''' </summary>
    Public Overridable Sub subUpdShnInfo()
        '栄養価計算フラグ
        Dim intEiyoFlg As Integer
        '行タイプ
        Dim rowKind As clsEnum.e_kon_row_kind

        Dim col_data As DataTable

        Dim sqlWhere, shn_name As String
        Dim tani_name As String
        Dim kansan As String
        Dim tani_tanka As String
        Dim haiki As String = "0"
        Dim taniAry(3) As String
        Dim col_data_row As DataRow
        Dim shn_inf() As String = Nothing
        sqlWhere = ""
        shn_name = ""

        tani_name = vbTab & vbTab & vbTab
        kansan = vbTab & vbTab & vbTab
        tani_tanka = vbTab & vbTab & vbTab
        intEiyoFlg = 0

        For intRow As Integer = 0 To spdList.Prp_RowCnt - 1
            rowKind = fncGetRowKind(intRow)
            ' Any kind whose enum value is at or above shn_ryo counts as a food row, so the order
            ' of e_kon_row_kind decides which rows are refreshed.
            If rowKind >= clsEnum.e_kon_row_kind.shn_ryo Then
                shn_inf = spdList.fncGetText(intRow, Me.e_col_no.ryo_shn_inf, True).Split(vbTab)
                sqlWhere = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'"
                ' ryo_shn_inf holds group, code and branch separated by tabs. Group and code go
                ' through Val, so non-numeric text becomes 0, and single quotes in the branch are
                ' doubled. Example: 1, 234 and A'B give 食品群 = 1 AND 食品コード = 234 AND 食品枝番 = 'A''B'.
                sqlWhere = String.Format(sqlWhere, Val(shn_inf(0)), Val(shn_inf(1)), shn_inf(2).Replace("'", "''"))
                col_data = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokuhin, "", sqlWhere, "", "", "", clsEnum.e_db_kind.main)
                ' Resetting the lists for each row keeps a row with no master match from
                ' inheriting the previous row's lists.
                tani_name = vbTab & vbTab & vbTab
                kansan = vbTab & vbTab & vbTab
                tani_tanka = vbTab & vbTab & vbTab
                Try
                    If col_data.Rows.Count > 0 Then
                        col_data_row = col_data.Rows(0)
                        shn_name = col_data_row("呼び名")
                        haiki = col_data_row("廃棄率")
                        ' The four unit columns of the first matching row are joined in order, so
                        ' position n in each list always refers to unit n. subOvrGenanTanka relies
                        ' on this when it indexes the conversion list.
                        tani_name = col_data_row("単位1") & vbTab & col_data_row("単位2") & vbTab & col_data_row("単位3") & vbTab & col_data_row("単位4")
                        kansan = col_data_row("換算1") & vbTab & col_data_row("換算2") & vbTab & col_data_row("換算3") & vbTab & col_data_row("換算4")
                        tani_tanka = col_data_row("単価1") & vbTab & col_data_row("単価2") & vbTab & col_data_row("単価3") & vbTab & col_data_row("単価4")
                        taniAry = tani_name.Split(vbTab)
                        col_data_row = Nothing
                    End If
                Finally
                    ' The Finally disposes the table even when reading a column throws.
                    If Not (col_data Is Nothing) Then col_data.Dispose()
                End Try

                Call spdList.subSetText(intRow, Me.e_col_no.s_tani_name, tani_name)
                Call spdList.subSetText(intRow, Me.e_col_no.s_tani_kanzan, kansan)
                Call spdList.subSetText(intRow, Me.e_col_no.s_tani_tanka, tani_tanka)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns pro_EiyoSelectSql unchanged; an override can supply a different query.
    ''' </summary>
    Public Overridable Function fncOvrGetEiyoSelectSql() As String
        Return Me.pro_EiyoSelectSql
    End Function

    '================================================================================
    '○機能      ：子付け名再構築
    '○返り値    ：なし
    '○引数      ：なし
    '○機能詳細  ：
    '               
    '○備考      ：ADD_20140228_障害一覧No61(No8)の対応
    '================================================================================
    Public Sub subKodukeMeiReset(Optional ByVal prm_row As Integer = -1)
        ' With the default of -1, or with 0, every row from 0 to Prp_RowCnt - 1 is visited; a
        ' positive prm_row limits the work to that single row. For each shn_koduke row, the unit
        ' position is read from the tag beside the first per-person column and the lists from the
        ' cells that subSetKodukeBreak fills. subOvrSetKodukeParent then recalculates the row's
        ' per-person cells.
        Dim blnChk As Boolean
        Dim kodukeNai As Decimal
        Dim start_row As Integer = If((prm_row > 0), prm_row, 0)       '開始行
        Dim end_row As Integer = If((prm_row > 0), prm_row, spdList.Prp_RowCnt - 1)        '終了行
        Dim col_no As Integer = 0              '該当の子付けNoがどの列か

        Dim koduke_no As String = Nothing      '子付番号
        Dim koduke_hbun As String = Nothing    '子付分量
        Dim koduke_naiyo As String = Nothing   '子付内容
        Dim koduke_tanka As String = Nothing   '子付単価
        kodukeNai = 0

        For if_row As Integer = start_row To end_row
            If fncGetRowKind(if_row) = clsEnum.e_kon_row_kind.shn_koduke Then

                ' CInt throws on an empty or non-numeric tag, and nothing in this method catches
                ' it.
                col_no = CInt(Me.spdList.fncGetTag(if_row, Me.pro_intHitoriColStart(0) + 1))                          '該当の子付けNoがどの列か

                koduke_no = CStr(spdList.fncGetTag(if_row, Me.e_col_no.kozuke))     '子付番号
                koduke_hbun = spdList.fncGetText(if_row, Me.e_col_no.k_h_bun, True)       '子付分量
                koduke_naiyo = spdList.fncGetText(if_row, Me.e_col_no.k_naiyo, True)      '子付内容
                koduke_tanka = spdList.fncGetText(if_row, Me.e_col_no.k_tanka, True)      '子付単価
                blnChk = CBool(Me.spdList.fncGetValue(if_row, Me.e_col_no.netusonn, True))
                Me.subOvrSetKodukeParent(if_row, col_no, koduke_no, koduke_hbun, koduke_naiyo, koduke_tanka)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Genan-mode price: for rows from 1 on, adds each food row's price plus external tax. The sum
    ''' is written to lblHitoriTanka without being divided by any head count.
    ''' </summary>
    Protected Overridable Sub subOvrGenanTanka()
        Try

            Dim rowKind As clsEnum.e_kon_row_kind
            Dim sumAll, taxTtl, tanka_sub, ttl_price, tax As Decimal
            Dim taxKbnRate() As String
            Dim taxKbn As clsEnum.e_tax_kbn = clsEnum.e_tax_kbn.soto_tax
            Dim taxRate As clsEnum.e_tax_rate_kbn = clsEnum.e_tax_rate_kbn.tax1
            Dim use_col_no, use_col_no_bef As Integer
            Dim refTani As String()
            Dim ryou, use, hitori_g, kanzan As Decimal
            ryou = 0
            sumAll = 0
            taxTtl = 0
            hitori_g = 0
            tax = CDec(0.00000)
            use_col_no = 0
            use_col_no_bef = 0
            tanka_sub = 0
            use = 0
            ttl_price = 0
            kanzan = 0

            Dim koduke_tbl() As clsShard.srtKoduke
            Dim koduke_tax As Decimal = 0
            Dim koduke_price As Decimal = 0

            If IsNothing(Me.lblHitoriTanka) Then Exit Sub
            For intRow As Integer = 1 To spdList.Prp_RowCnt - 1
                ' ryou holds the tanka column value and is used as the unit price below.
                ryou = spdList.fncGetValue(intRow, Me.e_col_no.tanka, True)
                rowKind = Me.fncGetRowKind(intRow)
                '初期化
                tanka_sub = 0
                tax = 0
                Select Case rowKind
                    Case clsEnum.e_kon_row_kind.shn_ryo, clsEnum.e_kon_row_kind.shn_koduke

                        taxKbnRate = spdList.fncGetTag(intRow, Me.e_col_no.tanka).Split(vbTab)
                        taxKbn = Integer.Parse(taxKbnRate(0))
                        taxRate = Integer.Parse(taxKbnRate(1))

                        Select Case rowKind
                            Case clsEnum.e_kon_row_kind.shn_ryo
                                If ryou > 0 Then
                                    ' use is the per-person amount in the unit whose position is
                                    ' tagged beside hitori_start.
                                    use = spdList.fncGetValue(intRow, Me.e_col_no.hitori_start, True)

                                    use_col_no = CInt(spdList.fncGetTag(intRow, Me.e_col_no.hitori_start + 1))

                                    hitori_g = CDec(spdList.fncGetValue(intRow, Me.e_col_no.hitori_start + 2, True))
                                    ' Position 0 divides the value at hitori_start + 2 by the kept
                                    ' share, (100 − haiki) / 100; for haiki 20, a value of 80
                                    ' becomes 100.00. A haiki of 100 is treated as 0, so the
                                    ' divisor is 1 instead of 0. CInt rounds a fractional rate to
                                    ' the nearest integer, with halves going to even.
                                    If use_col_no = 0 Then
                                        Dim haikiert As Integer = CInt(spdList.fncGetValue(intRow, Me.e_col_no.haiki, True))
                                        haikiert = If((haikiert = 100), 0, haikiert)
                                        hitori_g = hitori_g / ((100 - haikiert) / 100)
                                        hitori_g = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, hitori_g, 2)
                                    Else
                                        ' Otherwise the value is use times the conversion factor
                                        ' at that 1-based position. Example: factors 0, 50, 200
                                        ' and 0 with position 2 and use 1.5 give 75.00.
                                        refTani = spdList.fncGetText(intRow, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
                                        kanzan = Decimal.Parse(refTani(use_col_no - 1))
                                        hitori_g = use * kanzan
                                        hitori_g = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, hitori_g, 2)
                                    End If
                                    ' The unit position tagged beside pro_intCalcUseColNo is
                                    ' compared with the current one. If they differ, the value is
                                    ' converted back into that unit; a factor of 0 or less leaves
                                    ' use unchanged. Example: 75.00 over a factor of 200 gives
                                    ' 0.375, rounded to 0.38.
                                    use_col_no_bef = CInt(spdList.fncGetTag(intRow, Me.pro_intCalcUseColNo + 1))

                                    If use_col_no <> use_col_no_bef Then
                                        refTani = spdList.fncGetText(intRow, Me.e_col_no.s_tani_kanzan, True).Split(vbTab)
                                        kanzan = Decimal.Parse(refTani(use_col_no_bef - 1))
                                        If kanzan > 0 Then
                                            use = hitori_g / kanzan
                                            use = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, use, 2)

                                        End If
                                    End If
                                    ' The price is use × unit price rounded to two decimals, and
                                    ' soto_tax rows add tax rounded with kirisute.
                                    tanka_sub = use * ryou
                                    tanka_sub = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, tanka_sub, 2)
                                    If taxKbn = clsEnum.e_tax_kbn.soto_tax Then
                                        tax = tanka_sub * (Me.pro_srtPrmkey.sys_inf.tax_rate(taxRate) / 100)
                                        tax = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, tax, 2)

                                    End If
                                End If
                            Case clsEnum.e_kon_row_kind.shn_koduke
                                ' Only the child whose koduke_no equals pro_koduke_base is priced,
                                ' as h_bun × tanka, and the loop stops at the first match.
                                ' subOvrSumMoney instead sums every child's tanka × use_vol.
                                koduke_tbl = Me.fncGetKodukeInf(intRow, True, False)

                                For koduke_idx As Integer = 0 To koduke_tbl.Length - 1
                                    If koduke_tbl(koduke_idx).koduke_no = pro_koduke_base Then
                                        '＊小数点計算誤差解消（小数点第3位を四捨五入し、小数点2位に丸め込みを行う）ADD_20131220
                                        koduke_price = koduke_tbl(koduke_idx).h_bun * koduke_tbl(koduke_idx).tanka
                                        koduke_price = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, koduke_price, 2)

                                        tanka_sub = tanka_sub + koduke_price
                                        If taxKbn = clsEnum.e_tax_kbn.soto_tax Then
                                            koduke_tax = koduke_price * (Me.pro_srtPrmkey.sys_inf.tax_rate(taxRate) / 100)
                                            koduke_tax = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, koduke_tax, 2)
                                            tax = tax + koduke_tax

                                        End If
                                        Exit For
                                    End If
                                Next
                        End Select

                        ' tanka_sub and tax are reset for each row, so rows of other kinds and
                        ' shn_ryo rows with a unit price of zero or less add 0.
                        sumAll = sumAll + (tanka_sub + tax)
                End Select
            Next

            Me.lblHitoriTanka.Text = sumAll.ToString("###,###,##0.00")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
End Class
