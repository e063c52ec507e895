' Maps the menu list grid's columns and converts amounts between the hitori columns and the use
' columns, for both ordinary rows and koduke rows. subSetColNo must run first: it fills e_col_no
' and the per-unit block starts (pro_intHitoriColStart, pro_intUseColStart, pro_intCalcUseColNo),
' and every later method reads them. Unit codes are stored as cell tags, with 0 meaning grams and
' 1 to 4 pointing into the tab-separated s_tani_name and s_tani_kanzan texts. The amount routines
' scale grams by the head counts in pro_srtPrmkey (kan_nin, jitu_nin), adjust for the haiki rate,
' round with fncHasuShori, and write back into spdList. Koduke rows keep tab-joined per-entry
' values in the k_h_bun and k_naiyo tags.
Partial Public Class clsKonEdit

#Region "変数"

#End Region

#Region "初期処理 使用列設定"
    ''' <summary>
    ''' Saves every column index in e_col_no and then lays out pro_TaniCnt repeated blocks, each
    ''' holding a hitori part followed by a use part. An optional column left at -99 counts as
    ''' absent, so checks such as tanka_tani &gt; 0 skip it.
    ''' </summary>
    Public Overridable Sub subSetColNo( _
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
      Optional ByVal tyouri_siji_btn As Integer = -99)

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
        End With

        '欄の所定位置
        Dim intColCnt As Integer
        ' Width of one block. Example: hitori_start 10, pro_HitoribunColCnt 3 and pro_UseColCnt 2
        ' give a width of 5, so the blocks start at 10 and 15 and their use parts at 13 and 18.
        intColCnt = pro_HitoribunColCnt + pro_UseColCnt

        Dim i_tani As Integer
        For i_tani = 0 To pro_TaniCnt - 1
            pro_intHitoriColStart(i_tani) = e_col_no.hitori_start + i_tani * intColCnt
            ' If the layout has no use columns, every use start is set to -99. Callers check
            ' pro_UseColCnt > 0 before they use these starts.
            pro_intUseColStart(i_tani) = If(pro_UseColCnt > 0, pro_intHitoriColStart(i_tani) + pro_HitoribunColCnt, -99)
        Next
        ' subCalcUseRyo reads and writes this column (the first block's use start). It is -99 when
        ' there are no use columns.
        pro_intCalcUseColNo = pro_intUseColStart(0)

    End Sub

#End Region

#Region "献立一覧初期処理"
    ''' <summary>
    ''' Rebuilds the list with prm_row_cnt rows, clears every cell, and then applies the icon
    ''' column, numbering, colours and formulas. It relies on the block starts computed by
    ''' subSetColNo.
    ''' </summary>
    Overridable Sub subListInit(ByVal prm_row_cnt As Integer)

        ' The rebuilt list starts out as not edited.
        pub_blnEditFlg = False

        Dim i_tani As Integer
        With spdList
            .subSetListDataInit(prm_row_cnt, -1, 0, 0, 0)
            ' The clear covers the whole grid, using the row and column counts read after the
            ' resize on the previous line.
            .subSetClear(0, 0, .Prp_RowCnt - 1, .Prp_ColCnt - 1, False) 'クリア
            .subSetInfImage(e_col_no.shn_ico, -1, clsEnum.e_spd_inf_act.column_set, "食品", 25.0, False, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, My.Resources.serch1.ToBitmap())

            Call .subSetAutoNo(e_col_no.no, 1) 'No自動記番対象設定

            ' In each block, offset +1 from the hitori start is the unit cell
            ' (subSetKodukeTaniCell writes there) and is painted white. A 5-column hitori part
            ' also gets offset +4 painted.
            For i_tani = 0 To pro_TaniCnt - 1
                '1人分設定色
                .subSetBackColor(0, pro_intHitoriColStart(i_tani) + 1, .Prp_RowCnt - 1, pro_intHitoriColStart(i_tani) + 1, System.Drawing.Color.White)
                '選択1人分設定色
                If pro_HitoribunColCnt = 5 Then .subSetBackColor(0, pro_intHitoriColStart(i_tani) + 4, .Prp_RowCnt - 1, pro_intHitoriColStart(i_tani) + 4, System.Drawing.Color.White)
            Next

            ' Formulas are set after the layout is complete. The total row pro_TtlRowNo is then
            ' hidden.
            subOvrSetFormulaStr() 'Formula設定
            .subSetRowVisible(pro_TtlRowNo, pro_TtlRowNo, False, False)
        End With
    End Sub


#End Region

#Region "単位名を取得"

    ''' <summary>
    ''' s_tani_name holds unit names separated by tabs, and prm_h_tani counts from 1. A code of 0
    ''' (grams) or a code past the end of the list gives "". Example: "A&lt;tab&gt;B" returns "B"
    ''' for 2 and "" for 3.
    ''' </summary>
    Public Overridable Function fncGetHitoriTaniName(ByVal prm_intRow As Integer, ByVal prm_h_tani As Integer) As String
        fncGetHitoriTaniName = ""
        Try
            Dim strSTaniName() As String
            strSTaniName = spdList.fncGetText(prm_intRow, e_col_no.s_tani_name, True).Split(vbTab)
            fncGetHitoriTaniName = If(prm_h_tani = 0 Or strSTaniName.Length < prm_h_tani, "", strSTaniName(prm_h_tani - 1))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Same lookup as fncGetHitoriTaniName, on the same s_tani_name column, but for the unit chosen
    ''' in a use column.
    ''' </summary>
    Public Overridable Function fncGetUseTaniName(ByVal prm_intRow As Integer, ByVal prm_use_tani As Integer) As String
        fncGetUseTaniName = ""
        Try
            Dim strSTaniName() As String
            strSTaniName = spdList.fncGetText(prm_intRow, e_col_no.s_tani_name, True).Split(vbTab)
            fncGetUseTaniName = If(prm_use_tani = 0 Or strSTaniName.Length < prm_use_tani, "", strSTaniName(prm_use_tani - 1))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

#Region "使用量Spread設定"

    ''' <summary>
    ''' Fills the spdTani picker: an optional gram row first, then exactly four unit rows. Column 0
    ''' holds the code the row stands for (0 for grams, 1 to 4 for units), matching the unit-code
    ''' tags in spdList. Columns 1 to 3 show the name, the grams per unit and the price per unit.
    ''' </summary>
    Public Overridable Sub subSetTaniList(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                              ByVal prm_s_tani_name As String, _
                                              ByVal prm_s_tani_kanzan As String, _
                                              ByVal prm_s_tani_tanka As String, _
                                              Optional ByVal prm_hitori_flg As Boolean = True _
                                              )
        Try

            Dim arrTaniNm() As String
            ' The three strings are parallel, so entry i in each one describes the same unit.
            arrTaniNm = prm_s_tani_name.Split(vbTab)
            Dim arrKanzan() As String
            arrKanzan = prm_s_tani_kanzan.Split(vbTab)
            Dim arrTanka() As String
            arrTanka = prm_s_tani_tanka.Split(vbTab)

            Dim intColWidth As Integer = 11 '列幅
            Dim inttblRowCnt As Integer = 0 '最大行数取得用
            Dim intName As Integer = 0 '名称最大行数取得用
            Dim strTani As String = "" '単位
            Dim strTanka As String = "" '単価
            Dim strKanzan As String = "" '換算

            Dim intTaniCnt As Integer = 4 '単位数

            ' Four rows, plus one more when the gram row is wanted, which gives 4 or 5.
            Dim intRowCnt As Integer = intTaniCnt + If(prm_hitori_flg, 1, 0) '行数

            '単位リストを作成（半角名称-換算-単価の展開始点、横幅を考慮）
            spdTani.subSetListDataInit(intRowCnt, -1, 0, 0, 0)

            '１人分
            If prm_hitori_flg = True Then
                '選択列
                spdTani.subSetValue(inttblRowCnt, 0, 0)
                spdTani.subSetText(inttblRowCnt, 1, " g ")
                ' The gram row always converts at 1.000 g. Its price column shows the literal
                ' "-.--" instead of a number.
                spdTani.subSetText(inttblRowCnt, 2, "1.000".PadLeft(intColWidth) & "g")
                spdTani.subSetText(inttblRowCnt, 3, "-.--".PadLeft(intColWidth))
                '他の行
                inttblRowCnt = inttblRowCnt + 1
            End If

            For intTani As Integer = 0 To intTaniCnt - 1
                If arrTaniNm.Length > intTani Then
                    ' When fncGetLenB returns 2, the name is used unchanged. Any other length gets
                    ' one leading space. A missing name still produces a row with an empty name.
                    intName = pro_clsCom.fncGetLenB(arrTaniNm(intTani))
                    strTani = If(intName = 2, "", " ") & arrTaniNm(intTani)
                Else
                    strTani = ""
                End If
                ' The conversion is shown with three decimals and the price with two, both with
                ' thousands separators, for example 1234.5 becomes "1,234.500". PadLeft to 11
                ' right-aligns both columns.
                strKanzan = Decimal.Parse(arrKanzan(intTani)).ToString("###,##0.000")
                strTanka = Decimal.Parse(arrTanka(intTani)).ToString("###,##0.00")
                ' The row value is the 1-based unit code, so the first unit row carries 1 and the
                ' gram row carries 0.
                spdTani.subSetValue(inttblRowCnt, 0, intTani + 1)
                spdTani.subSetText(inttblRowCnt, 1, strTani)
                spdTani.subSetText(inttblRowCnt, 2, strKanzan.PadLeft(intColWidth) & "g")
                spdTani.subSetText(inttblRowCnt, 3, strTanka.PadLeft(intColWidth) & "円")
                inttblRowCnt = inttblRowCnt + 1
            Next

            Dim intHeight As Integer
            ' The height works out to 20 pixels per row plus 4: 84 for four rows and 104 for five.
            Select Case intRowCnt
                Case 1
                    intHeight = 24
                Case 2
                    intHeight = 44
                Case 3
                    intHeight = 64
                Case 4
                    intHeight = 84
                Case 5
                    intHeight = 104
            End Select
            spdTani.Size = New System.Drawing.Size(231, intHeight)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' The exec flag is cleared whether the list was built or an exception left the method.
            spdTani.subSetExecFlg(False)
        End Try

    End Sub


#End Region

#Region "個付使用列変更時の各単位列へのコピー"
    '****************************************************

    '  機能：個付使用列変更時の各単位列へのコピー

    '****************************************************
    Public Overridable Sub subSetKodukeTaniCell(ByVal prm_intRow As Integer, _
                                                 ByVal prm_tani As Integer, _
                                                 ByVal prm_strTanka As String)


        ' Looks up the m_kozuke row whose 個付単位コード equals prm_tani. It copies that row's name and
        ' code into the unit cell of every block, as text and tag, and updates each use unit
        ' through subYtiUseTaniSelect when use columns exist. It then applies subSetKodukeLock.
        Try
            Dim dtTemp As DataTable
            dtTemp = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_kozuke, "", "個付単位コード=" & prm_tani.ToString, "", "", "", clsEnum.e_db_kind.main)

            Dim dblKanzan As Double '単位の換算
            Dim strTani As String '単位の表示
            Dim intTani As Integer '単位コード
            Dim i_tani As Integer '単位ループ用


            Try
                '※１つのみなため初期値を与え処理を１回通る
                strTani = ""
                intTani = 0 '単位コード
                ' When no row matches, the unit name is empty and the code is 0, and these values
                ' are still written to every block.
                If dtTemp.Rows.Count > 0 Then
                    strTani = CStr(dtTemp.Rows(0).Item("個付単位名"))
                    intTani = CType(dtTemp.Rows(0).Item("個付単位コード"), Integer)
                End If

                '全ての単位列に同じ値を設定する
                For i_tani = 0 To pro_TaniCnt - 1
                    spdList.subSetText(prm_intRow, pro_intHitoriColStart(i_tani) + 1, strTani)
                    spdList.subSetTag(prm_intRow, pro_intHitoriColStart(i_tani) + 1, intTani)
                    If pro_UseColCnt > 0 Then Call subYtiUseTaniSelect(prm_intRow, pro_intUseColStart(i_tani) + 1, intTani, strTani, prm_strTanka)
                    If pro_UseColCnt > 0 Then Call subYtiUseTaniSelect(prm_intRow, pro_intUseColStart(i_tani) + 1, intTani, strTani, prm_strTanka)
                    ' The i_tani = 0 check writes the "/" + name label into tanka_tani only once.
                    ' When tanka_tani is -99, the > 0 test leaves the label out.
                    If i_tani = 0 And e_col_no.tanka_tani > 0 Then
                        spdList.subSetText(prm_intRow, e_col_no.tanka_tani, "/" & strTani)
                    End If
                Next
            Finally
                ' The table is disposed in the inner Finally, so it is released even if a grid
                ' call throws.
                If dtTemp IsNot Nothing Then
                    dtTemp.Dispose()
                End If
            End Try
            ' The lock runs after all blocks hold the new unit.
            Call subSetKodukeLock(prm_intRow)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

#Region "個付使用量変更時の栄養価欄セット（単位-g相互変換）"
    '****************************************************

    '  機能：個付使用量変更時の栄養価欄セット（単位-g相互変換）

    '****************************************************
    Public Overridable Sub subSetHitori_g(ByVal prm_intRow As Integer, _
                                    ByVal prm_intCol As Integer, _
                                    ByVal prm_Hitori_g As Decimal, _
                                    ByVal prm_netu As Boolean, _
                                    Optional ByVal prm_ttl_calc As Boolean = False)
        ' Works according to prm_intCol. For the hitori gram column (hitori_start + 2), it stores
        ' the grams in eiyoka_hitori and calls itself for that column with prm_ttl_calc False, so
        ' totals are worked out only by the outer call. For eiyoka_hitori, it computes and writes
        ' the nutrient values. Other columns set nothing, but subSetEiyoTtlCalc still runs
        ' afterwards if prm_ttl_calc is True.
        Try
            Select Case prm_intCol
                '1人分（g）⇒栄養価
                Case e_col_no.hitori_start + 2

                    'セルに1人分量を格納
                    spdList.subSetValue(prm_intRow, e_col_no.eiyoka_hitori, prm_Hitori_g)

                    '栄養価値をセット

                    subSetHitori_g(prm_intRow, e_col_no.eiyoka_hitori, prm_Hitori_g, prm_netu, False)

                    '１人分栄養価
                Case e_col_no.eiyoka_hitori
                    ' ryo_shn_inf must hold at least three tab-separated fields, because fields 0
                    ' to 2 are passed to fncGetEiyoka.
                    Dim strData() As String = spdList.fncGetText(prm_intRow, e_col_no.ryo_shn_inf, True).Split(vbTab)
                    Dim strEiyoka() As Double
                    Dim i_eiyo As Integer
                    '１人分栄養分（計算）
                    strEiyoka = pro_clsCom.fncGetEiyoka(pro_eiyoka, strData(0), _
                                                     strData(1), strData(2), _
                                                     prm_Hitori_g, _
                                                     prm_netu, _
                                                     pro_srtPrmkey.sys_inf.netu, "")
                    '１人分栄養分（設定）
                    For i_eiyo = 0 To pro_EiyokaCnt - 1
                        ' The result is written across pro_EiyokaCnt consecutive columns from
                        ' eiyoka_start. The returned array must hold at least that many values.
                        spdList.subSetValue(prm_intRow, e_col_no.eiyoka_start + i_eiyo, strEiyoka(i_eiyo))
                    Next

            End Select

            '-------------------------------------------------------------------------------------
            '   栄養価合計計算を行う
            '-------------------------------------------------------------------------------------
            If prm_ttl_calc = True Then Call subSetEiyoTtlCalc()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "使用量データより１人分量計算（全行）"

    ''' <summary>
    ''' Recalculates the use amount of every row after row 0, chosen by fncGetRowKind. Compose rows
    ''' go through subCalcUseRyo. Koduke rows rebuild their total from h_bun times each koduke
    ''' jitu_nin, in the first use column. Other row kinds are left alone.
    ''' </summary>
    Public Overridable Sub subCalcUseRyoAll()
        Try
            '１行ずつチェック
            Dim row As Integer, rowKind As clsEnum.e_kon_row_kind
            For row = 1 To spdList.Prp_RowCnt - 1
                rowKind = fncGetRowKind(row)
                Select Case rowKind
                    Case clsEnum.e_kon_row_kind.compose
                        Call subCalcUseRyo(row)
                        ' The no-column tag is set to "1" here even when subCalcUseRyo found
                        ' nothing to change.
                        spdList.subSetTag(row, e_col_no.no, "1")
                    Case clsEnum.e_kon_row_kind.koduke
                        Call subSetUseRyoKoduke(row, pro_intUseColStart(0), "")
                        spdList.subSetTag(row, e_col_no.no, "1")
                End Select
            Next

            ' Money is summed once, after every row has been recalculated.
            Call subOvrSumMoney()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "使用量データより１人分量計算(1行)"

    ''' <summary>
    ''' Turns the hitori amount into the use amount in pro_intCalcUseColNo. It first finds the
    ''' hitori grams, either by undoing the haiki rate for a gram unit or by multiplying the amount
    ''' by the unit's conversion. It then scales by head count and converts into the use unit.
    ''' </summary>
    Public Overridable Sub subCalcUseRyo(ByVal prm_intRow As Integer)
        Try

            '-------------------------------------------------------------------------------------
            '   各量取得
            '-------------------------------------------------------------------------------------
            '現在の単位
            Dim intHitoriTani As Integer = 0
            '1人分量（g・字率含む）
            Dim decHitoriHaiki As Decimal = 0
            '1人分量（g）
            Dim decHitoriGram As Decimal = 0
            '使用の単位
            Dim intUseTani As Integer = 0
            '使用量（g・字率含む）
            Dim decUseHaiki As Decimal = 0
            '使用量（計算結果）
            Dim decUseTanka As Decimal = 0
            '使用（単位の換算）
            Dim decUseKanzan As Decimal = 0
            '使用量（ｇ）
            Dim decUseGram As Decimal = 0

            decUseGram = spdList.fncGetValue(prm_intRow, pro_intCalcUseColNo, True)
            intHitoriTani = spdList.fncGetTag(prm_intRow, e_col_no.hitori_start + 1)
            decHitoriGram = spdList.fncGetValue(prm_intRow, e_col_no.hitori_start + 2, True)

            ' Gram unit: the grams are divided by the kept share. Example: 80 g at haiki 20 gives
            ' 80 / 0.8 = 100.00 g.
            If intHitoriTani = 0 Then
                'g計算の場合…字率を使用

                Dim intHaikiRate As Integer
                intHaikiRate = CInt(spdList.fncGetValue(prm_intRow, e_col_no.haiki, True))
                ' A 100 percent rate is treated as 0, so the divisor (100 - rate) / 100 never
                ' becomes zero.
                If intHaikiRate = 100 Then
                    intHaikiRate = 0
                End If

                decHitoriGram = decHitoriGram / ((100 - intHaikiRate) / 100)
                decHitoriGram = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitoriGram, 2)
            Else
                '単位計算の場合
                Dim strTaniKanzan() As String
                strTaniKanzan = spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(vbTab)
                ' The unit code counts from 1, so code 2 reads the second tab field of
                ' s_tani_kanzan.
                decUseKanzan = Decimal.Parse(strTaniKanzan(intHitoriTani - 1))

                decHitoriHaiki = spdList.fncGetValue(prm_intRow, e_col_no.hitori_start, True)
                ' Example: an amount of 2 at 50 g per unit gives 100.00 g.
                decHitoriGram = decHitoriHaiki * decUseKanzan
                decHitoriGram = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitoriGram, 2)
            End If

            '使用の単位取得
            intUseTani = spdList.fncGetTag(prm_intRow, pro_intCalcUseColNo + 1)

            '単位が同じ場合
            If intHitoriTani = intUseTani Then
                ' Same unit on both sides: the use amount is the hitori_start amount times
                ' jitu_nin. Example: 2 × 30 = 60.00.
                decUseTanka = decHitoriHaiki * pro_srtPrmkey.shs_inf(0).jitu_nin
                decUseTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decUseTanka, 2)
            Else

                '単位の１人分基準換算取得
                Dim strTaniKanzan() As String
                ' Grams are scaled by kan_nin for a gram hitori unit, otherwise by jitu_nin, then
                ' divided by the use unit's conversion. Example: 100 g × 30 = 3000, and 3000 / 50
                ' = 60.00. A conversion of 0 or less leaves the result at 0.
                decUseHaiki = decHitoriGram * (If(intHitoriTani = 0, pro_srtPrmkey.shs_inf(0).kan_nin, pro_srtPrmkey.shs_inf(0).jitu_nin))  '1人分量（g）

                strTaniKanzan = spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(vbTab)
                decUseKanzan = Decimal.Parse(strTaniKanzan(intUseTani - 1))  '単位の換算

                If decUseKanzan > 0 Then
                    decUseTanka = decUseHaiki / decUseKanzan
                    '小数点以下2位で四捨五入
                    decUseTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decUseTanka, 2)
                End If
            End If

            '前値と異なる場合のみ値を設定
            If decUseGram <> decUseTanka Then
                ' The value and the "1" tag are written only when the result differs, so rows that
                ' did not change stay unmarked.
                spdList.subSetValue(prm_intRow, pro_intCalcUseColNo, decUseTanka)
                spdList.subSetTag(prm_intRow, e_col_no.no, "1")
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

#Region "使用量より１人分計算(1行)"
    '引数で行番号、使用量を受ける
    Public Overridable Sub subCalcHitori(ByVal prm_intRow As Integer, _
                                         ByVal prm_use_vol As Decimal, _
                                         ByVal prm_use_col_no As Decimal)
        ' Works in the opposite direction to subCalcUseRyo. The use amount is turned into grams
        ' with the conversion of the use unit, divided by head count, and written back to the
        ' first block's hitori cells. The use unit tag must be between 1 and the number of
        ' conversion fields.
        Try

            '-------------------------------------------------------------------------------------
            '   各量取得
            '-------------------------------------------------------------------------------------
            '現在の単位
            Dim intHitoriTani As Integer = 0
            '1人分量（g・字率含む）
            Dim decHitoriHaiki As Decimal = 0
            '1人分量（g）
            Dim decHitoriGram As Decimal = 0
            '使用の単位
            Dim intUseTani As Integer = 0
            '使用量（g・字率含む）
            Dim decUseGram As Decimal = 0

            intHitoriTani = spdList.fncGetTag(prm_intRow, e_col_no.hitori_start + 1)
            intUseTani = spdList.fncGetTag(prm_intRow, prm_use_col_no + 1)

            Dim strTaniKanzan() As String
            strTaniKanzan = spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(vbTab)
            '使用の単位の１人分基準換算取得
            Dim decUseKanzan As Decimal '単位の換算
            decUseKanzan = Decimal.Parse(strTaniKanzan(intUseTani - 1))

            '使用量（g）取得
            decUseGram = prm_use_vol * decUseKanzan

            '1人分の単位により計算
            If intHitoriTani = 0 Then
                'g計算の場合…字率を使用
                If pro_srtPrmkey.shs_inf(0).kan_nin > 0 Then
                    ' When kan_nin is 0 or less, the division is skipped and the hitori value
                    ' stays 0.
                    decHitoriHaiki = decUseGram / pro_srtPrmkey.shs_inf(0).kan_nin
                End If

                '廃棄率を加味
                Dim intHaikiRate As Integer '字率
                intHaikiRate = CInt(spdList.fncGetValue(prm_intRow, e_col_no.haiki, True))
                If intHaikiRate = 100 Then
                    intHaikiRate = 0
                End If

                ' The kept share is applied with the same 100-as-0 rule. Example: 3000 g / 30 =
                ' 100, and at haiki 20 this gives 80.00.
                decHitoriHaiki = decHitoriHaiki * ((100 - intHaikiRate) / 100)
                decHitoriHaiki = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitoriHaiki, 2)

                ' In the gram case, only the gram cell (offset +2) is written.
                spdList.subSetValue(prm_intRow, pro_intHitoriColStart(0) + 2, decHitoriHaiki)

            Else
                ' When jitu_nin is 0 or less, both hitori cells are written as 0.
                If pro_srtPrmkey.shs_inf(0).jitu_nin > 0 Then
                    '単位計算の場合
                    Dim strTaniKanzan2() As String
                    strTaniKanzan2 = spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(vbTab)

                    'g換算
                    decHitoriGram = fncGetGtoB(decUseGram, prm_intRow, e_col_no.hitori_start)
                    '1人分に換算
                    decHitoriGram = decHitoriGram / pro_srtPrmkey.shs_inf(0).jitu_nin
                    decHitoriGram = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitoriGram, 2)

                    decHitoriHaiki = fncGetBtoG(decHitoriGram, prm_intRow, e_col_no.hitori_start)
                End If

                ' The unit amount goes in the block start and the grams in offset +2, both in the
                ' first block only.
                spdList.subSetValue(prm_intRow, pro_intHitoriColStart(0), decHitoriGram)
                spdList.subSetValue(prm_intRow, pro_intHitoriColStart(0) + 2, decHitoriHaiki)
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "直接値設定＋使用量を戻す"

    ''' <summary>
    ''' Writes a koduke row's use total into prm_intCol. If prm_koduke_use_vol is given, it is
    ''' stored in the k_h_bun tag and the use_vol values from fncGetKodukeInf are summed. Otherwise
    ''' each entry's h_bun times the jitu_nin of its koduke_no is tab-joined into that tag and
    ''' summed.
    ''' </summary>
    Public Overridable Sub subSetUseRyoKoduke(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                          Optional ByVal prm_koduke_use_vol As String = "")
        Try
            '個付使用量を格納しておく
            Dim strKodukeUseVal As String
            ' Starting from Nothing means the first value gets no leading tab. Example: products
            ' 30 and 20 are stored as the two tab-separated fields and give a total of 50.
            strKodukeUseVal = Nothing
            Dim decKodukeUse As Decimal
            decKodukeUse = 0
            Dim decKodukeUseTtl As Decimal
            decKodukeUseTtl = 0
            Dim intKodukeNo As Integer = 0

            If prm_koduke_use_vol.Length > 0 Then
                spdList.subSetTag(prm_intRow, e_col_no.k_h_bun, prm_koduke_use_vol)
                Dim uCustKdk() As clsShard.srtKoduke
                uCustKdk = fncGetKodukeInf(prm_intRow, True, True)
                If Not IsNothing(uCustKdk) Then
                    For i As Integer = 0 To uCustKdk.Length - 1
                        decKodukeUseTtl = decKodukeUseTtl + uCustKdk(i).use_vol
                    Next
                End If
            Else
                Dim uCustKdk() As clsShard.srtKoduke
                uCustKdk = fncGetKodukeInf(prm_intRow, False, False)
                If Not IsNothing(uCustKdk) Then
                    For i As Integer = 0 To uCustKdk.Length - 1
                        intKodukeNo = uCustKdk(i).koduke_no
                        decKodukeUse = uCustKdk(i).h_bun * pro_srtPrmkey.shs_koduke_inf(intKodukeNo).jitu_nin
                        strKodukeUseVal = strKodukeUseVal & If(IsNothing(strKodukeUseVal), "", vbTab) & decKodukeUse.ToString
                        decKodukeUseTtl = decKodukeUseTtl + decKodukeUse
                    Next
                End If
                '個付け所定位置に個付量記録
                spdList.subSetTag(prm_intRow, e_col_no.k_h_bun, strKodukeUseVal)

            End If
            ' The total goes through an overridable hook, so a derived class can change where or
            ' how it is shown.
            Call subSetOvrKodukeUseSum(prm_intRow, prm_intCol, decKodukeUseTtl)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' The base version writes the total into the given cell as it is.
    ''' </summary>
    Protected Overridable Sub subSetOvrKodukeUseSum(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_koduke_use_vol As Decimal)
        Try

            spdList.subSetValue(prm_intRow, prm_intCol, prm_koduke_use_vol)
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' prm_upd_flg is in the k_naiyo tag while fncGetKodukeInf runs. The tag then ends up holding
    ''' one edit status per koduke entry, tab-joined, or Nothing when there are no entries.
    ''' </summary>
    Public Overridable Sub subSetKodukeUpdFlg(ByVal prm_intRow As Integer, ByVal prm_upd_flg As String)
        Try

            spdList.subSetTag(prm_intRow, e_col_no.k_naiyo, prm_upd_flg)
            Dim strUpdFlg As String
            strUpdFlg = Nothing
            Dim uCustKdk() As clsShard.srtKoduke
            uCustKdk = fncGetKodukeInf(prm_intRow, False, False)
            If Not IsNothing(uCustKdk) Then
                For i As Integer = 0 To uCustKdk.Length - 1
                    Dim intUpdFlg As clsEnum.e_konshn_sts
                    intUpdFlg = clsEnum.e_konshn_sts.edit
                    ' CStr on the enum gives its numeric value, which is parsed and reformatted.
                    ' Each field therefore holds the number of e_konshn_sts.edit.
                    strUpdFlg = strUpdFlg & If(IsNothing(strUpdFlg), "", vbTab) & Integer.Parse(CStr(intUpdFlg)).ToString
                Next
            End If
            spdList.subSetTag(prm_intRow, e_col_no.k_naiyo, strUpdFlg)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

End Class
