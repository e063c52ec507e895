' Loads dish detail rows from M_料理明細, joined with the dish, cooking-category, food and
' individual-unit masters, into the spdList grid, filtered by the two category combos and an
' optional search word. fncGetDataSql builds the query from the current control values, and
' subReadRyouri runs it and writes each row's keys, tab-joined unit, conversion and price lists,
' names and per-person amounts into the columns numbered by e_col_no. subHitoriTaniReShow and
' fncGetTaniInfo read or rebuild the same four-slot tab layout, so the slot order is shared by all
' three. subSort reorders the filled grid and toggles its direction through pri_sort_asc, which
' subReadRyouri sets to True after each load. subSetColWidth changes column widths for the display
' mode.
Partial Public Class frmBaseEditRyoMstCnv
    Inherits ComCalLib.frmBaseEditOrgTl

#Region " PUBLIC定義 "

    ' 画面項目列定義
    Private Enum e_col_no
        ''' <summary>
        ''' Members number the grid columns from 0 in declaration order, so inserting or moving a
        ''' member shifts the index of every later column used by the spdList calls below.
        ''' </summary>
        chouri_dai              '00:調理形態大分類
        chouri_sho              '01:調理形態小分類
        syokusyu                '02:食種区分
        dai_no                  '03:代替番号
        ryo_no                  '04:料理番号
        mei_no                  '05:明細番号
        koduke_no               '06:個付番号
        shn_code                '07:食品コード
        shn_tani_name           '08:単位
        shn_kanzan              '09:換算
        shn_tanka               '10:単価
        upd_key_shn             '11:料理明細更新キー名（hidden)
        upd_ryo_name            '12:料理更新キー名（hidden)
        upd_ryo_kana            '13:
        kozuke_flg              '14:
        sort_dai                '15:調理形態大分類順
        sort_sho                '16:調理形態小分類順
        sort_ryo_no             '17:料理番号順
        sort_mei_no             '18:明細番号順
        chk                     '19:チェックボックス
        chouri_dai_disp         '20:調理大表示名
        chouri_sho_disp         '21:調理小表示名
        ryo_no_disp             '22:料理番号
        ryonm                   '23:料理名
        ryokana                 '24:料理かな
        shnnm                   '25:
        chgnm                   '26:
        hitori_b                '27:一人分量
        hitori_tani             '28:一人分量単位
        hitori_g                '29:一人分量g相当
        '旧版の列名(同じ列を指す)
        selsect = chk
        ''' <summary>
        ''' From here on each member is set equal to an earlier one, so these aliases add no column
        ''' and do not shift the count; for example kanago and sort_dai both give 15.
        ''' </summary>
        kanago = sort_dai
        kanaed = sort_sho
        kanaed2 = sort_ryo_no
        kanaed3 = sort_mei_no
        ryonm_dsp = upd_ryo_name
        ryokana_dsp = upd_ryo_kana
        bunruicode = upd_key_shn
        shokurui = shn_tani_name
        shncd = shn_kanzan
        shndsp = shn_tanka
        gun = kozuke_flg
        suu = hitori_b
        tani_code = hitori_tani
        gun_jud = hitori_g
    End Enum

    ' 旧版の列名(e_col_no の同じ列を指す)
    Private Enum spd_List_Col
        ''' <summary>
        ''' Each member is the same integer as the e_col_no member it is set from, so code using
        ''' either enum addresses the same grid cell.
        ''' </summary>
        shnsz_tani = e_col_no.shn_tani_name
        shnsz_tani_kei = e_col_no.shn_kanzan
        shnsz_tani_tani = e_col_no.shn_tanka
        flagGetId = e_col_no.kozuke_flg
        flg_update = e_col_no.chk
        tani = e_col_no.chgnm
        daihyoTani = e_col_no.hitori_b
        btn_tani = e_col_no.hitori_tani
    End Enum

    ' 一人分量単位の選択値(0:単位なし)
    Private Enum enumHitoriTaniSelect
        ''' <summary>
        ''' Matches the key value 0 that subHitoriTaniReShow treats as "no unit selected", which
        ''' gives an empty unit name.
        ''' </summary>
        FlagOff = 0
    End Enum

    ' 料理明細更新キー値定義
    Private Enum e_upd_key_msi
        ''' <summary>
        ''' Positions 0 to 6 of the comma-joined key that subReadRyouri writes into upd_key_shn; the
        ''' order here must match the order of the values in that String.Format call.
        ''' </summary>
        chouri_dai      '調理形態大分類
        chouri_sho      '調理形態小分類
        syokusyu        '食種区分
        dai_no          '代替番号
        ryo_no          '料理番号
        mei_no          '明細番号
        koduke_no       '個付番号
    End Enum

    ' 料理更新キー値定義
    Private Enum e_upd_key_ryo
        ''' <summary>
        ''' Uses the same values 0 to 4 as the first five members of e_upd_key_msi, so the dish key
        ''' is the detail key without its last two parts.
        ''' </summary>
        chouri_dai      '調理形態大分類
        chouri_sho      '調理形態小分類
        syokusyu        '食種区分
        dai_no          '代替番号
        ryo_no          '料理番号
    End Enum

    Private Structure srtRyoRenameTyp
        Dim strRyoNm As String
        Dim strRyoKana As String
    End Structure

    Private Enum e_cnv_key_shn
        ''' <summary>
        ''' Positions in the comma-separated tag that subReadRyouri stores on the shnnm cell,
        ''' written in the order group, code, branch.
        ''' </summary>
        gun
        code
        eda
    End Enum

#End Region

#Region " PRIVATE定義 "

    Private Enum pri_menu_id
        e_henkan = 198
        e_shn_read = 1000
        e_ryoKana_show = 1001
    End Enum

    'しばらく例外 食品を一括読込した時

    'ソート


#End Region

#Region " PRIVATEメソッド "


    ''' <summary>
    ''' Rebuilds the per-person unit cell of one row from two inputs: the 1-based unit index kept in
    ''' that cell's tag, and the four tab-joined unit names kept on the shn_tani_name column.
    ''' </summary>
    Private Sub subHitoriTaniReShow(ByVal prm_intRow As Integer)
        Dim intKey As Integer
        Dim intKeyMax As Integer
        Dim strTaniNm As String
        Dim strTaniNms() As String

        Try
            ' 初期処理
            intKey = 0
            ReDim strTaniNms(3)
            strTaniNm = ""

            ' The tag holds 0 for no unit or 1 to 4 for 単位1 to 単位4; CInt throws if the tag is not
            ' numeric, and the Catch below wraps that error.
            intKey = CInt(spdList.fncGetTag(prm_intRow, e_col_no.hitori_tani))
            ' Split replaces the array sized just above, so its length now depends on how many
            ' tabs the text holds; for example "個" & vbTab & "g" & vbTab & "" & vbTab & "" splits
            ' into four entries.
            strTaniNms = spdList.fncGetText(prm_intRow, e_col_no.shn_tani_name, True).Split(vbTab)

            intKeyMax = UBound(strTaniNms)
            ' Pads the array to exactly four entries so that any index from 1 to 4 can be read;
            ' for the text "個" UBound is 0, and slots 1 to 3 are added as "".
            For ii As Integer = intKeyMax + 1 To 3
                ReDim Preserve strTaniNms(ii)
                strTaniNms(ii) = ""
            Next
            ' Index 0 maps to an empty name and index n maps to entry n-1; for example key 3
            ' selects the third unit name.
            If intKey = 0 Then
                strTaniNm = ""
            Else
                strTaniNm = strTaniNms(intKey - 1)
            End If

            subHitoriTaniSelect(prm_intRow, e_col_no.hitori_tani, intKey, strTaniNm, False, True)

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw
        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' Index 0 sizes the food, changed-name and dish-name columns with pri_conShnReadMatome and the
    ''' kana column with 121; any other index uses fixed widths of 278, 240 or 278, and 159.
    ''' </summary>
    Private Sub subSetColWidth(ByVal prm_HyoujiChgIdx As Integer)
        Dim dblHeaderWidth As Double
        Try

            dblHeaderWidth = If(prm_HyoujiChgIdx = 0, pri_conShnReadMatome, 278)
            spdList.subSetColWidth(e_col_no.shnnm, e_col_no.shnnm, dblHeaderWidth)
            spdList.subSetColWidth(e_col_no.chgnm, e_col_no.chgnm, dblHeaderWidth)

            ' When the kana column is shown and the index is not 0, the dish name is narrowed to
            ' 240 to leave room for it; otherwise it takes the same width as the food column.
            If pri_blnRyoKanaShow Then
                ' ひらがな列を表示する場合
                spdList.subSetColWidth(e_col_no.ryonm, e_col_no.ryonm, If(prm_HyoujiChgIdx = 0, pri_conShnReadMatome, 240))

            Else
                ' ひらがな列を表示しない場合
                spdList.subSetColWidth(e_col_no.ryonm, e_col_no.ryonm, dblHeaderWidth)

            End If
            spdList.subSetColWidth(e_col_no.ryokana, e_col_no.ryokana, If(prm_HyoujiChgIdx = 0, 121, 159))

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw

        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 料理マスターデータを読込する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subReadRyouri()
        Dim strShokuhinKey As String    '検索用

        ' spd状態変化用
        Dim clrBackColor As Color

        Try
            ' Four tab-separated slots; every unit, conversion and price list written below uses
            ' this layout, and subHitoriTaniReShow and fncGetTaniInfo rely on it.
            strShokuhinKey = "{0}" & vbTab & "{1}" & vbTab & "{2}" & vbTab & "{3}"

            'クリア
            Dim strShokuhinCode As String = "" '食品コード
            Dim strRyoCode As String = "" '料理コード

            ' The SQL reflects the search and category controls as they are at call time, and its
            ' rows arrive ordered by category display order, then dish, detail and individual
            ' number.
            Dim strSql As String = fncGetDataSql()

            Dim intGroupIndexChouriDai As Integer = -1
            Dim intGroupIndexChouriSho As Integer = -1
            Dim intGroupIndexNo As Integer = -1

            Dim intGroupTitleCellIndexChouriDai As Integer = -1
            Dim intGroupTitleCellIndexChouriSho As Integer = -1
            Dim intGroupTitleCellIndexNo As Integer = -1

            Dim strUpdKeyShokuhinMeisai As String       '食品明細更新キー

            Dim dt As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.main)
            Try
                '一覧に設定
                spdList.subSetListDataInit(dt.Rows.Count, -1, 0, 0, 0)
                With dt
                    For ii As Integer = 0 To dt.Rows.Count - 1
                        Dim rowx As DataRow = dt.Rows(ii)

                        spdList.subSetValue(ii, e_col_no.chouri_dai, rowx("調理形態大分類"))
                        spdList.subSetValue(ii, e_col_no.chouri_sho, rowx("調理形態小分類"))
                        spdList.subSetValue(ii, e_col_no.syokusyu, rowx("食種区分"))
                        spdList.subSetValue(ii, e_col_no.dai_no, rowx("代替番号"))
                        spdList.subSetValue(ii, e_col_no.ryo_no, rowx("料理番号"))
                        spdList.subSetValue(ii, e_col_no.mei_no, rowx("明細番号"))
                        spdList.subSetValue(ii, e_col_no.koduke_no, rowx("個付番号"))

                        '食品コード
                        strShokuhinCode = String.Format("{0}-{1}-{2}", rowx("食品群").ToString.PadLeft(3), rowx("食品コード").ToString.PadLeft(3), rowx("食品枝番"))
                        ' The code above pads group and code to three characters with spaces, so
                        ' group 1, code 23, branch 5 displays as "  1- 23-5".
                        spdList.subSetText(ii, e_col_no.shn_code, strShokuhinCode)

                        '単位1～4をタブで連結
                        spdList.subSetText(ii, e_col_no.shn_tani_name, String.Format(strShokuhinKey _
                                                                                    , rowx("単位1") _
                                                                                    , rowx("単位2") _
                                                                                    , rowx("単位3") _
                                                                                    , rowx("単位4")))
                        '単位1～4をタブで連結してGRID-TAGに設定
                        spdList.subSetTag(ii, e_col_no.shn_tani_name, String.Format(strShokuhinKey _
                                                                                    , rowx("単位1") _
                                                                                    , rowx("単位2") _
                                                                                    , rowx("単位3") _
                                                                                    , rowx("単位4")))

                        '換算
                        spdList.subSetText(ii, e_col_no.shn_kanzan, String.Format(strShokuhinKey _
                                                                                    , rowx("換算1") _
                                                                                    , rowx("換算2") _
                                                                                    , rowx("換算3") _
                                                                                    , rowx("換算4")))
                        ' Each list is written both as the cell text and as the cell tag, so the
                        ' tag keeps the raw tab-joined value even if the displayed text changes.
                        spdList.subSetTag(ii, e_col_no.shn_kanzan, String.Format(strShokuhinKey _
                                                                                    , rowx("換算1") _
                                                                                    , rowx("換算2") _
                                                                                    , rowx("換算3") _
                                                                                    , rowx("換算4")))
                        '単価
                        spdList.subSetText(ii, e_col_no.shn_tanka, String.Format(strShokuhinKey _
                                                                                    , rowx("単価1") _
                                                                                    , rowx("単価2") _
                                                                                    , rowx("単価3") _
                                                                                    , rowx("単価4")))

                        spdList.subSetTag(ii, e_col_no.shn_tanka, String.Format(strShokuhinKey _
                                                                                    , rowx("単価1") _
                                                                                    , rowx("単価2") _
                                                                                    , rowx("単価3") _
                                                                                    , rowx("単価4")))

                        ' チェックボックス
                        spdList.subSetValue(ii, e_col_no.chk, False)

                        ' 調理大,小分類、料理番号、明細番号
                        spdList.subSetValue(ii, e_col_no.chouri_dai_disp, rowx("大分類"))
                        spdList.subSetValue(ii, e_col_no.chouri_sho_disp, rowx("小分類"))
                        ' The dish number also goes into sort_ryo_no below, so display and sorting
                        ' read the same value from separate columns.
                        spdList.subSetValue(ii, e_col_no.ryo_no_disp, rowx("料理番号"))


                        ' 料理名を表示
                        spdList.subSetText(ii, e_col_no.ryonm, rowx("料理名"))
                        ' 料理かなを表示
                        spdList.subSetText(ii, e_col_no.ryokana, If(rowx("料理名かな").ToString.Length = 0, "　", rowx("料理名かな")))
                        ' The text shows a full-width space when the kana is empty, while the tag
                        ' keeps the raw value, empty or not.
                        spdList.subSetTag(ii, e_col_no.ryokana, rowx("料理名かな"))

                        ' 食品名を表示
                        spdList.subSetText(ii, e_col_no.shnnm, IIf(rowx("呼び名") = "", "　", rowx("呼び名")))
                        ' The tag holds group, code and branch joined by commas, in the order of
                        ' e_cnv_key_shn; 呼び名 is compared with "" because the SQL turns NULL into
                        ' ''.
                        spdList.subSetTag(ii, e_col_no.shnnm, String.Format("{0},{1},{2}", rowx("食品群"), rowx("食品コード"), rowx("食品枝番")))
                        ' The changed-name column starts as a full-width space on every row.
                        spdList.subSetText(ii, e_col_no.chgnm, "　")

                        ' 一人分量
                        spdList.subSetText(ii, e_col_no.hitori_b, rowx("一人分量1"))

                        ' Individually attached rows show the individual unit name from M_個付単位
                        ' instead of a unit picked from the food's four units.
                        If rowx("個付フラグ") = True Then

                            '個付単位を全幅表示。他の列をマージし、その他の列はロックする
                            spdList.subSetValue(ii, e_col_no.kozuke_flg, 1)             '個付フラグ

                            '単位リストをGridにセット
                            spdList.subSetText(ii, e_col_no.hitori_tani, rowx("個付単位名"))

                            ' Locks every column of the row, from 0 to Prp_ColCnt - 1, and greys
                            ' it out so that none of its cells can be edited in the grid.
                            spdList.subSetLock(ii, 0, ii, spdList.Prp_ColCnt - 1, True, clrBackColor, Color.LightGray)

                        Else
                            ' Non-individual rows pass the unit index to subHitoriTaniSelect along
                            ' with the unit name from column "単位n"; for example 一人分量単位 = 2 reads
                            ' rowx("単位2"), and 0 passes "".
                            spdList.subSetValue(ii, e_col_no.kozuke_flg, 0)             '個付フラグ

                            '一人分量単位リストをGridにセット
                            subHitoriTaniSelect(ii, e_col_no.hitori_tani, CInt(rowx("一人分量単位")), If(rowx("一人分量単位") <> 0, rowx("単位" & rowx("一人分量単位")), ""), False, False)

                        End If

                        ' When a unit is set, the per-person amount is written again as a value
                        ' after the earlier text write; rows with unit 0 keep only the text.
                        If rowx("一人分量単位") > 0 Then
                            '一人分量
                            spdList.subSetValue(ii, e_col_no.hitori_b, rowx("一人分量1"))
                        End If

                        ' 一人分量g相当
                        spdList.subSetValue(ii, e_col_no.hitori_g, rowx("一人分量g1"))

                        ' 料理明細更新キー名(hidden)
                        strUpdKeyShokuhinMeisai = String.Format("{0},{1},{2},{3},{4},{5},{6}", _
                                                   rowx("調理形態大分類"), _
                                                   rowx("調理形態小分類"), _
                                                   rowx("食種区分"), _
                                                   rowx("代替番号"), _
                                                   rowx("料理番号"), _
                                                   rowx("明細番号"), _
                                                   rowx("個付番号"))

                        ' Seven values in e_upd_key_msi order; for example a row with keys 1, 2,
                        ' 0, 0, 15, 3, 0 stores "1,2,0,0,15,3,0".
                        spdList.subSetText(ii, e_col_no.upd_key_shn, strUpdKeyShokuhinMeisai)
                        '------- ＳＴＡＲＴ データソース（料理名表示順変換用） 2014/08/19 --------
                        ' 料理１～５,明細の表示順
                        spdList.subSetValue(ii, e_col_no.sort_dai, rowx("大分類表示順"))
                        ' These hidden sort columns carry the SQL display orders, where 999 stands
                        ' in for a missing category, so subSort's tie-breaks put uncategorised
                        ' rows last.
                        spdList.subSetValue(ii, e_col_no.sort_sho, rowx("小分類表示順"))
                        spdList.subSetValue(ii, e_col_no.sort_ryo_no, rowx("料理番号"))
                        spdList.subSetValue(ii, e_col_no.sort_mei_no, rowx("明細番号"))
                        '------- ＥＮＤ データソース（料理名表示順変換用） 2014/08/19 ----------

                    Next ii

                End With

            Finally
                ' Runs even if filling a row throws, so the DataTable is disposed on both paths.
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

            '料理名順、明細No順 で初期ソート(料理1、料理2～5、明細)
            pri_sort_asc = True

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw
        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 料理取得SQL
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function fncGetDataSql() As String
        fncGetDataSql = ""
        Try
            ' A category combo at index 0 adds ">0" to the WHERE clause, which matches any
            ' category above zero; any other index adds "=" plus the selected value, for example
            ' "RM.調理形態大分類 =3 AND RM.調理形態小分類 >0".
            Dim strWhere As String = ""
            Dim strSerch As String = ""
            ' The search word is taken from lblSerch when selection button 0 is active and from
            ' uscSerchText otherwise; after fncStzSql, half-width % and _ are turned into
            ' full-width characters, so a typed % or _ cannot act as a LIKE wildcard and both 呼び名
            ' and ひらがな are matched with %word%.
            Dim strSql As String = ""

            '検索条件取得
            strSerch = If(uscSelectSitei.Prp_BtnSelectedIdx = 0, lblSerch.Text, uscSerchText.Prp_Text)

            'SQL用文字列にする
            strSerch = pro_clsDb.fncStzSql(strSerch.Trim).Replace("%", "％").Replace("_", "＿")


            '調理形態条件
            strWhere = "RM.調理形態大分類 {0} AND RM.調理形態小分類 {1} "

            '調理を指定
            strWhere = String.Format(strWhere, If(uscCmbChouriDai.Prp_SelectedIndex > 0, "=" & uscCmbChouriDai.Prp_SelectedValue, ">0"), _
                                     If(uscCmbChouriSho.Prp_SelectedIndex > 0, "=" & uscCmbChouriSho.Prp_SelectedValue, ">0"))

            '検索ワードを指定
            If strSerch.Length > 0 Then
                'Like句 エスケープすること(半角は%に変換になっているため　全角に戻す)
                strWhere = strWhere & String.Format("AND (SH.呼び名 + ' ' LIKE '%{0}%' OR SH.ひらがな + ' ' LIKE '%{0}%') ", strSerch)
            End If

            'sql生成
            strSql = "SELECT RM.*, RY.料理名, RY.料理名かな " & Environment.NewLine
            ' Categories with no row in M_調理形態 get an empty name and a display order of 999.
            strSql = strSql & "	   , CASE WHEN CKD.調理形態名 IS NULL THEN '' ELSE CKD.調理形態名 END [大分類] " & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN CKD.表示順 IS NULL THEN 999 ELSE CKD.表示順 END [大分類表示順] " & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN CKS.調理形態表示名 IS NULL THEN '' ELSE CKS.調理形態表示名 END [小分類] " & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN CKS.表示順 IS NULL THEN 999 ELSE CKS.表示順 END [小分類表示順] " & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & Environment.NewLine
            ' Details whose food is not found in M_食品 get '' units and 0 conversions and prices,
            ' so the tab-joined lists never contain DBNull.
            strSql = strSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]" & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & Environment.NewLine
            strSql = strSql & "	   , CASE WHEN KOT.個付単位名 IS NULL THEN '' ELSE KOT.個付単位名 END [個付単位名] " & Environment.NewLine

            ' The inner join on five keys lists only details that have a parent row in M_料理, which
            ' supplies 料理名 and 料理名かな.
            strSql = strSql & "FROM M_料理明細 AS RM " & Environment.NewLine
            strSql = strSql & "INNER JOIN M_料理 RY " & Environment.NewLine
            strSql = strSql & "ON RM.調理形態大分類 = RY.調理形態大分類 " & Environment.NewLine
            strSql = strSql & "AND RM.調理形態小分類 = RY.調理形態小分類 " & Environment.NewLine
            strSql = strSql & "AND RM.食種区分 = RY.食種区分 " & Environment.NewLine
            strSql = strSql & "AND RM.代替番号 = RY.代替番号 " & Environment.NewLine
            strSql = strSql & "AND RM.料理番号 = RY.料理番号 " & Environment.NewLine
            ' CKD takes the row with 小分類 0 as the major-category entry, and CKS takes the exact
            ' major and minor pair.
            strSql = strSql & "LEFT JOIN M_調理形態 CKD ON RM.調理形態大分類 = CKD.調理形態大分類 AND CKD.調理形態小分類 = 0 " & Environment.NewLine
            strSql = strSql & "LEFT JOIN M_調理形態 CKS ON RM.調理形態大分類 = CKS.調理形態大分類 AND RM.調理形態小分類 = CKS.調理形態小分類 " & Environment.NewLine
            strSql = strSql & "LEFT JOIN M_食品 SH ON RM.食品群 = SH.食品群 AND RM.食品コード = SH.食品コード AND RM.食品枝番 = SH.食品枝番 " & Environment.NewLine
            ' The detail's 一人分量単位 doubles as 個付単位コード here; that is the name subReadRyouri shows
            ' for individually attached rows.
            strSql = strSql & "LEFT JOIN M_個付単位 KOT ON KOT.個付単位コード=RM.一人分量単位 " & Environment.NewLine

            ' {0} is filled from strWhere only at the end, so strWhere can still be extended
            ' below; the whole SQL text is used as a format string, so it must contain no other
            ' braces.
            strSql = strSql & "WHERE {0} " & Environment.NewLine

            '個付の0番目でない物
            strWhere = strWhere & " AND NOT (RM.個付フラグ=1 AND RM.個付番号=0) " & Environment.NewLine
            'ソート
            strSql = strSql & "ORDER BY" & Environment.NewLine
            ' The ORDER BY repeats the same 999 defaults, so rows from missing categories come
            ' after the known ones.
            strSql = strSql & "         CASE WHEN CKD.表示順 IS NULL THEN 999 ELSE CKD.表示順 END" & Environment.NewLine
            strSql = strSql & "       , CASE WHEN CKS.表示順 IS NULL THEN 999 ELSE CKS.表示順 END" & Environment.NewLine
            strSql = strSql & "       , RM.料理番号,  RM.明細番号, RM.個付番号 " & Environment.NewLine

            'sql完成
            strSql = String.Format(strSql, strWhere)

            Return strSql

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw
        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function


    ''' <summary>
    ''' 単位情報を取得する(名称、換算、単価)
    ''' </summary>
    ''' <param name="prm_intGun">群</param>
    ''' <param name="prm_intCode">コード</param>
    ''' <param name="prm_strEda">枝</param>
    ''' <returns>単位情報</returns>
    ''' <remarks></remarks>
    Private Function fncGetTaniInfo(ByVal prm_intGun As Integer, ByVal prm_intCode As Integer, ByVal prm_strEda As String) As String()
        Dim intIdx As Integer
        Dim dttData As DataTable
        Dim rowx As DataRow
        Dim strShokuhinKey As String
        Dim strFilter As String

        ' 返り値初期化
        fncGetTaniInfo = New String(3) {}
        ' strRet refers to the same array as the return value, so filling strRet fills the result:
        ' slot 1 gets units, slot 2 conversions, slot 3 prices, and slot 0 stays Nothing.
        Dim strRet As String() = fncGetTaniInfo

        Try
            ' 初期処理
            strShokuhinKey = "{0}" & vbTab & "{1}" & vbTab & "{2}" & vbTab & "{3}"


            ' Slots 1 to 3 start as "", so a food that is not found returns empty strings.
            For move_to As Integer = 1 To 3
                strRet(move_to) = ""
            Next

            ' 食品群・食品コード・食品枝番から食品情報を取得する

            strFilter = String.Format("食品群={0} AND 食品コード={1} AND 食品枝番='{2}'", prm_intGun, prm_intCode, prm_strEda)

            ' Group and code go into the filter as numbers and the branch as a quoted string.
            dttData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokuhin, "", strFilter, "", "", "", clsEnum.e_db_kind.main)
            Try
                ' 食品情報取得
                For intIdx = 0 To dttData.Rows.Count - 1
                    ' If several rows match, the last one wins; each list uses the same four-slot
                    ' tab layout as the grid tags.
                    rowx = dttData.Rows(intIdx)

                    strRet(1) = String.Format(strShokuhinKey _
                                            , rowx("単位1") _
                                            , rowx("単位2") _
                                            , rowx("単位3") _
                                            , rowx("単位4"))

                    strRet(2) = String.Format(strShokuhinKey _
                                            , rowx("換算1") _
                                            , rowx("換算2") _
                                            , rowx("換算3") _
                                            , rowx("換算4"))

                    strRet(3) = String.Format(strShokuhinKey _
                                            , rowx("単価1") _
                                            , rowx("単価2") _
                                            , rowx("単価3") _
                                            , rowx("単価4"))

                Next

            Finally
                ' Disposes the table whether or not reading it threw.
                If dttData IsNot Nothing Then
                    dttData.Dispose()
                End If
            End Try

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw
        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function


    ''' <summary>
    ''' Sorts the grid rows by a clicked column, with an optional second key, and toggles the
    ''' direction on each call; display orders, dish, detail and individual numbers serve as
    ''' ascending tie-breaks.
    ''' </summary>
    Private Sub subSort(ByVal prm_intCol As Integer, Optional ByVal prm_intCol2 As Integer = -1)

        ' マウスカーソルをビジー状態にする
        Try
            Dim blnSortAsc As Boolean
            Dim blnSortAsc2 As Boolean
            Dim intSortCol As Integer

            Dim intSortColArry() As Integer
            Dim blnAscArray() As Boolean

            ' The direction is the opposite of pri_sort_asc; subReadRyouri sets that flag to True,
            ' so the first sort after a load is descending.
            blnSortAsc = IIf(Not pri_sort_asc, True, False)
            blnSortAsc2 = blnSortAsc

            ' When no second column is given, the first column is repeated as the second key with
            ' the same direction.
            intSortCol = If(prm_intCol2 < 0, prm_intCol, prm_intCol2)

            ' ソートキー
            intSortColArry = {prm_intCol, intSortCol, Int32.Parse(e_col_no.sort_dai), Int32.Parse(e_col_no.sort_sho), Int32.Parse(e_col_no.sort_ryo_no), Int32.Parse(e_col_no.sort_mei_no), Int32.Parse(e_col_no.koduke_no)}

            ' ソート順(昇順、降順)
            blnAscArray = {blnSortAsc, blnSortAsc2, True, True, True, True, True}

            '料理番号がダブる場合があるから
            For ii As Integer = 2 To intSortColArry.Length - 1
                '既選択と同じだったら変更値は使わない
                If intSortColArry(ii) = prm_intCol Then
                    ' Drops the first tie-break equal to the clicked column so that it is not
                    ' re-sorted ascending; for a click on sort_dai (15), the keys
                    ' {15,15,15,16,17,18,6} become {15,15,16,17,18,6}.
                    ArrayRemove(intSortColArry, ii)
                    ArrayRemove(blnAscArray, ii)
                    ' Only the first match from index 2 on is removed; the repeat at index 1
                    ' stays.
                    Exit For
                End If
            Next

            ' デフォルト時の昇順降順を記憶
            pri_sort_asc = blnAscArray(0)

            ' ソートを実行
            Cursor = Cursors.WaitCursor
            ' The key and direction arrays are parallel and have the same length because both
            ' ArrayRemove calls use the same index.
            spdList.subSortRow(intSortColArry, blnAscArray)

        Catch ex As clsShard.ThrowException
            ' 捕捉した例外をそのままスロー
            Throw
        Catch ex As Exception
            ' 未分類の例外発生時はThrowExceptionに移し変えてスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

            ' マウスカーソルを元に戻す
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' int配列から指定された要素を削除する
    ''' </summary>
    ''' <param name="TargetArray">出力</param>
    ''' <param name="deleteIndex">配列から削除</param>
    ''' <remarks></remarks>
    Private Sub ArrayRemove(ByRef TargetArray() As Integer, ByVal deleteIndex As Integer)
        ' Shifts the elements after deleteIndex one place left, then shrinks the array by one; for
        ' example {a,b,c,d} with index 1 becomes {a,c,d,d} and then {a,c,d}. The parameter is
        ' ByRef because ReDim Preserve assigns a new array, and deleteIndex must lie within the
        ' array's bounds.
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1)
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub

    ''' <summary>
    ''' boolean配列から指定された要素を削除する
    ''' </summary>
    ''' <param name="TargetArray">出力</param>
    ''' <param name="deleteIndex">配列から削除</param>
    ''' <remarks></remarks>
    Private Sub ArrayRemove(ByRef TargetArray() As Boolean, ByVal deleteIndex As Integer)
        ' Same shift-and-shrink as the Integer overload, so a Boolean direction array can stay
        ' aligned with its key array when both are called with one index.
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1)
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub

#End Region

End Class
