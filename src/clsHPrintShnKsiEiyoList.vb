''' <summary>
''' Builds the food-composition nutrient-total list on top of clsBasePrint by overriding its
''' initialization, data-fetch, header and detail hooks. The caller first stores facility, meal
''' type, composition group and selection kind through subSetCondition. fncOvrGetDataTable then
''' reads which nutrients to show from the output-nutrient master, records their metadata in
''' pro_eiyoka and pro_EiyokaCnt, and builds a SELECT fragment for the composition view.
''' subOvrDataSet walks the returned rows, totals nutrients per composition code and formats each
''' total with that nutrient's decimal count. It then grows the sheet with subPageFormat and writes
''' through subOutputDataHead and subOutputData. The nutrient metadata filled during the fetch sizes
''' the per-nutrient arrays and column loops used afterwards, so the fetch has to run before the
''' detail output.
''' </summary>
Public Class clsHPrintShnKsiEiyoList
    Inherits clsBasePrint
    Protected pro_clsHPrintFunc As clsHPrintFunc

    '栄養価情報
    Protected pro_EiyokaCnt As Integer = 0 '栄養価項目数
    ''' <summary>
    ''' SELECT-list fragment built in fncOvrGetDataTable, one ',ROUND(...) AS [栄養価n]' line per
    ''' nutrient in master row order; each fetch appends to it.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = "" '栄養価項目用Select文
    ''' <summary>
    ''' Metadata per nutrient (number, short name, display unit, decimal count, heat-loss rate) in
    ''' master row order; index i here matches total index i in subOvrDataSet and sheet column 2 +
    ''' i.
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka


#Region "初期処理"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
#End Region

#Region "プロパティの設定"
    ''' <summary>
    ''' Every value stored here drives the later queries and headers. prm_intSelNo is used as the
    ''' composition group code in both WHERE clauses. prm_intSelKbn = 0 chooses the menu view, the
    ''' header text 献立 and assigned totals; any other value chooses the sub-group view, 構成食品 and
    ''' ratio-weighted sums.
    ''' </summary>
    Public Sub subSetCondition(prm_intShisetsuNo As Integer, prm_strShisetsuNm As String, _
                               prm_intShokushuNo As Integer, prm_strShokushuNm As String, _
                               prm_intSelNo As Integer, prm_strSelNm As String, _
                               prm_intSelKbn As Integer, prm_printkind As clsEnum.e_print_kind)

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.intSelKbn = prm_intSelKbn
        pro_srtCdtn.printKind = prm_printkind
    End Sub

    ''' <summary>
    ''' Print conditions read by the fetch, header and detail methods.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No
        Public srtShokushu As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public intSelKbn As Integer
        Public printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>ヘッダー印刷内容</summary>
    Protected Structure srtPrintHead
        Dim strTitle As String                             '帳票タイトル
    End Structure
    ''' <summary>
    ''' Filled by subSetCondition before printing starts.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
#End Region



#Region "___固定情報定数定義___"

    ''' <summary>
    ''' Header positions passed together with a running counter to the base header setters; VB lets
    ''' enum members share values, so title, shisetsu and shokushu are all 1 and are told apart only
    ''' by the counter in subOvrHeadItemSet.
    ''' </summary>
    Private Enum c_header_col
        title = 1           '0001.0001
        shisetsu = 1        '0002.0001
        shokushu = 1        '0003.0001
        Eda = 2             '0003.0010
        SelKbn = 5          '0003.0101
        print_date = 19     '0003.1010
        ouin = 16           '0003.0111
        ouin_offx = 0
        ouin_offy = 0
    End Enum

    Private Enum c_list
        row_start_header = 1
        col_start_header_m = 1

        row_start_item = 8                  'データの記載開始行
        row_max = 46                        'データの記載行数の最大値
        ''' <summary>
        ''' Rows per page that subPageFormat uses to grow the sheet in 39-row steps.
        ''' </summary>
        row_max_m = 39
        col_max = 19

        ''' <summary>
        ''' Passed to subNewPageLine as its row-count argument.
        ''' </summary>
        row_item_row_max = 39
        row_item_cnt_max = 39
    End Enum

    Private Enum c_list_col
        syokukonnm = 1

        eiyouka1 = 2

    End Enum

    ''' <summary>
    ''' One printed line: a composition name and one preformatted string per nutrient, index-aligned
    ''' with pro_eiyoka.
    ''' </summary>
    Protected Structure srtPrintMeisai
        Public strSyokuKonNm As String
        Public strEiyouKa() As String
    End Structure

    '合計用
    Protected Structure srtPrintSumMeisai
        ''' <summary>
        ''' Running totals for the composition currently being read. Assigning Nothing to this
        ''' structure clears the array reference, so dblSumEiyouKa must be ReDim'd to pro_EiyokaCnt
        ''' after each reset.
        ''' </summary>
        Public strSyokuKonNm As String
        Public dblSumEiyouKa() As Double
    End Structure


#End Region


#Region "オーバーライド関数 fncOvrInitBefore"
    ''-----------------------------------------------------------------------
    '' <summary>
    ''     各帳票の初期処理に組み込む処理を行います。(オーバーライドします。)</summary>
    '' <returns>
    ''     処理結果(True:正常,False:異常)</returns>
    '' <remarks>
    '' <para>  プロジェクト            :  [List]</para>
    '' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    '' <para>  備考                    :  </para>
    '' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Only sets the first detail row (8), so detail writes start below the header rows;
        ' returns True unless the call throws.
        Try
            ''-------------------------------------------------------------------------
            '' 任意の実装事項を記述します。
            ''-------------------------------------------------------------------------


            subSetRowStart(c_list.row_start_item)


            Return True

        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            ' Rethrowing the same ThrowException keeps the route added by subAddKeiro, so the
            ' trace lists each method it passed through. Any other exception type is wrapped in a
            ' new ThrowException that carries this method's type and name.
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              "")
        End Try

    End Function
#End Region

#Region "オーバーライド関数 fncOvrGetDataTable"
    ''-----------------------------------------------------------------------
    '' <summary>
    ''     各帳票のテーブル取得処理に組み込む処理を行います。(オーバーライドします。)</summary>
    '' <returns>
    ''     DataTable</returns>
    '' <remarks>
    '' <para>  プロジェクト            :  [List]</para>
    '' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    '' <para>  備考                    :  </para>
    '' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim intDataKind As Integer
        Dim strSql As String
        Dim strOrder As String
        Dim strJoin As String

        Try

            '-------------------------------------------------------------------------
            '栄養価情報を取得する(Sqlの作成)
            '-------------------------------------------------------------------------
            strSql = "画面帳票番号 IN ({0}) AND デフォルト区分 = {1} "
            ' Selects the nutrient rows registered for this list's screen number with default flag
            ' 1; the enum's integer value fills the IN list.
            strSql = String.Format(strSql, _
                                   CInt(clsEnum.e_gmn_prt_no.p_hShnKouseiEiyoka), _
                                   1)

            ' The Using block disposes the master table once the metadata and SELECT fragment are
            ' built; dt_eiyo is not read after it.
            Using dt_eiyo As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka _
                                                            , "" _
                                                            , strSql _
                                                            , "" _
                                                            , "" _
                                                            , "" _
                                                            , clsEnum.e_db_kind.main)

                '-------------------------------------------------------------------------
                '栄養価情報をSql用文字列に変換
                '-------------------------------------------------------------------------
                '２つのSqlとも使うので最初に条件を作っておく。
                Dim i As Integer = 0
                Dim ii As Integer = 0

                Dim strItemLast As String = ""
                Dim strItemSQL As String = ""

                Dim strItemSQL0 As String = ""
                Dim strItemLast0 As String = ""
                Dim strItemSQL1to As String = ""
                Dim strItemLast1to As String = ""

                Dim strFormatStr As String = ""

                ' Nutrient 0 is derived from nutrient 1's column multiplied by clsShard.pub_strKj,
                ' with NULL taken as 0, and is rounded to whole numbers.
                strItemSQL0 = "ROUND(CASE WHEN M_食品構成荷重平均基本マスタ.栄養価1 IS NULL THEN 0 ELSE M_食品構成荷重平均基本マスタ.栄養価1 END * {0} ,0) "
                ' Every other nutrient reads its own numbered column, with NULL taken as 0, and is
                ' rounded to that nutrient's decimal count. {0} occurs twice after the next
                ' concatenation, so the number fills both the column name and the alias.
                strItemSQL1to = "ROUND(CASE WHEN M_食品構成荷重平均基本マスタ.栄養価{0} IS NULL THEN 0 ELSE M_食品構成荷重平均基本マスタ.栄養価{0} END ,{1}) "
                ' The leading comma and trailing newline let the fragments be concatenated one
                ' after another as extra select-list items.
                strItemSQL0 = String.Concat(",", strItemSQL0, "AS [栄養価0]", System.Environment.NewLine)
                strItemSQL1to = String.Concat(",", strItemSQL1to, "AS [栄養価{0}]", System.Environment.NewLine)

                strFormatStr = ""
                strItemSQL = ""

                ' An empty master result gives zero; the ReDims below then create empty arrays
                ' with upper bound -1, and the loop does not run.
                pro_EiyokaCnt = dt_eiyo.Rows.Count

                ReDim pro_eiyoka(dt_eiyo.Rows.Count - 1)
                Dim laVal(pro_EiyokaCnt - 1) As Integer
                Dim laVal_M(pro_EiyokaCnt - 1) As Integer
                Dim ldecEiyo_renkei(pro_EiyokaCnt - 1) As Decimal

                ' Example: a master row with 栄養価番号 3 and 小数桁 1 appends ',ROUND(CASE WHEN
                ' M_食品構成荷重平均基本マスタ.栄養価3 IS NULL THEN 0 ELSE M_食品構成荷重平均基本マスタ.栄養価3 END ,1) AS [栄養価3]'
                ' plus a newline.
                For i = 0 To pro_EiyokaCnt - 1
                    With pro_eiyoka(i)
                        ' CType on a DBNull field throws, and the Catch below wraps that error.
                        ' 表示単位 goes through ToString instead, so a NULL unit becomes an empty
                        ' string.
                        .no = CType(dt_eiyo.Rows(i)("栄養価番号"), Integer)
                        .name = CType(dt_eiyo.Rows(i)("略称"), String)
                        .tani = dt_eiyo.Rows(i)("表示単位").ToString
                        .deci_keta = CType(dt_eiyo.Rows(i)("小数桁"), Integer)
                        .netu_ritu = CType(dt_eiyo.Rows(i)("熱損耗率"), Decimal)
                        strFormatStr = .deci_keta.ToString

                        ' Number 0 takes the multiplied template, which has no precision
                        ' placeholder; the decimal count only fills the other template.
                        If .no = 0 Then
                            strItemSQL = String.Format(strItemSQL0, clsShard.pub_strKj)
                        Else
                            strItemSQL = String.Format(strItemSQL1to, .no.ToString, strFormatStr)
                        End If
                        pro_EiyoSelectSql = pro_EiyoSelectSql & strItemSQL

                    End With
                Next

            End Using

            '-------------------------------------------------------------------------
            'テーブルのdecode
            '-------------------------------------------------------------------------
            '食品構成の食品構成グループと食品構成にしてみる
            If pro_srtCdtn.intSelKbn = 0 Then
                ' Menu view for selection kind 0; subOvrDataSet reads this view's nutrient values
                ' from column index 4 onward.
                intDataKind = clsEnum.e_data_kind.vw_List_ksn_eiyoka_keisan_sub_menu
            Else
                ' Sub-group view for any other kind; subOvrDataSet reads its nutrient values from
                ' column index 9 and weights them by 可食量比率.
                intDataKind = clsEnum.e_data_kind.vw_List_ksn_eiyoka_keisan_sub_subGr_menu
            End If

            strOrder = ""

            '***文書情報の指定***
            strSql = String.Format("WHERE M_食品構成.食品構成グループコード={0}", pro_srtCdtn.srtEda.intNo)
            strJoin = ""

            ' Three pieces go into the join argument, separated by tabs: the nutrient SELECT
            ' fragment, an AND condition tying the base-value table to the chosen facility and
            ' meal type, and a WHERE condition that adds the composition group. For example,
            ' facility 2, meal type 5 and group 10 give '...施設番号=2 AND ...食種区分=5 AND
            ' ...食品構成グループコード=10'.
            strJoin = String.Concat(String.Format("{0}", pro_EiyoSelectSql), vbTab, _
                                    String.Format("AND M_食品構成基準値.施設番号={0} AND M_食品構成基準値.食種区分={1}", _
                                                  pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo), vbTab, _
                                    String.Format("WHERE M_食品構成基準値.施設番号={0} AND M_食品構成基準値.食種区分={1} AND M_食品構成基準値.食品構成グループコード={2}", _
                                                  pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo))

            '***Sqlの実行***
            Return pro_clsDb.fncGetTblData(intDataKind _
                                             , "" _
                                             , strSql _
                                             , "" _
                                             , strJoin _
                                             , "" _
                                             , clsEnum.e_db_kind.main)


        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              "")
        End Try

    End Function
#End Region

#Region "オーバーライド関数 subOvrHeadItemSet"
    ''-----------------------------------------------------------------------
    '' <summary>
    ''     各帳票に係る項目設定処理に組み込む処理を行います。(オーバーライドします。)</summary>
    '' <remarks>
    '' <para>  プロジェクト            :  [List]</para>
    '' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    '' <para>  備考                    :  </para>
    '' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()
        Dim col As Integer = 0
        '-------------------------------------------------------------------------
        ' 任意の実装事項を記述します。
        '-------------------------------------------------------------------------
        Dim strTitleHead As String = ""

        Try
            '-------------------------------------------------------------------------
            ' データを設定します。
            '-------------------------------------------------------------------------

            col = 1

            'タイトル  施設
            subHeadItemSetTitle(c_header_col.title, col, "")
            ' The stamp is placed with zero offsets at the same counter value as the title.
            subHeadItemSetOuin_S(c_header_col.ouin, col, c_header_col.ouin_offx, c_header_col.ouin_offy)
            col += 1

            subHeadItemSetItem(c_header_col.shisetsu, col, pro_srtCdtn.srtShisetsu.strNm, False) '施設等
            ' After this increment the counter stays at 3, so the meal type, group name, kind
            ' label and print date all share it and differ only by their enum positions.
            col += 1

            '食種
            subHeadItemSetItem(c_header_col.shokushu, col, pro_srtCdtn.srtShokushu.strNm, False)
            'Eda
            subHeadItemSetItem(c_header_col.Eda, col, pro_srtCdtn.srtEda.strNm, False)

            ' The label follows the same selection kind that chose the view in fncOvrGetDataTable,
            ' so it names what the totals were built from.
            If pro_srtCdtn.intSelKbn = 0 Then
                strTitleHead = "献立"
            Else
                strTitleHead = "構成食品"
            End If

            subHeadItemSetItem(c_header_col.SelKbn, col, strTitleHead, False)

            'Print_date
            subHeadItemSetPrintDate(c_header_col.print_date, col)


        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "ページ数計算用"

    ''' <summary>
    ''' Grows the sheet so that the detail area holds a whole number of 39-row pages. Up to 39
    ''' lines, nothing happens; otherwise one row is inserted for each line number from 40 up to the
    ''' next multiple of 39. The IIf works out that multiple: it takes the rounded quotient times 39
    ''' and adds another 39 when rounding went down. Example: 50 lines gives 50/39 ≈ 1.28, which
    ''' rounds to 1; 39 &lt; 50, so the bound is 78 and 39 rows are inserted. For 79 lines, the
    ''' quotient rounds to 2; 78 &lt; 79 gives a bound of 117 and 78 inserts.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try
            Dim wk_Cnt As Long


            If prm_RowCnt <= c_list.row_max_m Then
            Else
                '-----最大行を超えている場合---
                For wk_Cnt = c_list.row_max_m + 1 To IIf(Math.Round(prm_RowCnt / (c_list.row_max_m), MidpointRounding.AwayFromZero) * (c_list.row_max_m) < prm_RowCnt, (Math.Round(prm_RowCnt / (c_list.row_max_m), MidpointRounding.AwayFromZero) + 1) * c_list.row_max_m, Math.Round(prm_RowCnt / (c_list.row_max_m), MidpointRounding.AwayFromZero) * (c_list.row_max_m))

                    ' Each pass makes the same insertion relative to fncGetRowStart(); the loop
                    ' counter only sets how many rows are added.
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)

                Next

            End If

        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

#Region "オーバーライド関数 subOvrDataSet"
    ''-----------------------------------------------------------------------
    '' <summary>
    ''     各帳票に係る明細項目設定処理に組み込む処理を行います。(オーバーライドします。)</summary>
    '' <remarks>
    '' <para>  プロジェクト            :  [List]</para>
    '' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    '' <para>  備考                    :  </para>
    '' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        '-------------------------------------------------------------------------
        ' 任意の実装事項を記述します。
        '-------------------------------------------------------------------------

        Dim intPageCnt As Integer = 0
        Dim intBefSeikyu As Integer = -1
        Dim intBefTourokuNaiyou As Integer = -1
        Dim srtOutHead As New srtPrintHead
        Dim srtListInfo As New srtPrintMeisai
        Dim srtSumRec As New srtPrintSumMeisai

        ' Collects finished srtPrintMeisai lines for the composition codes read so far; the list
        ' is written to the sheet after the row loop.
        Dim arrPrintInfo As New System.Collections.ArrayList
        Dim wk_str As String = ""

        '初期化
        Dim dblVal As Double = 0

        Dim intPrintSt As Integer = 0
        Dim intPrintEd As Integer = 0

        Try

            Dim wk_Cnt As Integer


            ' Assigning Nothing resets the structure to its defaults, leaving the name Nothing and
            ' the array unallocated, so the ReDim and zeroing have to follow. With no input rows,
            ' these defaults become the single line printed at the end.
            srtSumRec = Nothing
            ReDim srtSumRec.dblSumEiyouKa(pro_EiyokaCnt - 1)

            '-----------------------------------------------------------------------
            ' 帳票に表示するデータの合計行作成
            '-----------------------------------------------------------------------
            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                srtSumRec.dblSumEiyouKa(wk_Cnt) = 0
            Next


            ' Rows must arrive grouped by 食品構成コード. Totals are flushed whenever the code differs
            ' from the previous row's, so a code that reappears later produces a second line.
            For top_cnt As Integer = 0 To prm_dt.Rows.Count - 1
                '-----------------------------------------------------------------------
                ' データテーブルの１レコード取得
                '-----------------------------------------------------------------------
                With prm_dt.Rows(top_cnt)
                    Dim intSGkeijiCode As Integer = 0
                    Dim intKouseiCode As Integer = 0

                    '選択区分 -----------------------------------------------------------------------
                    '　＞食品構成の食品構成グループ、食品構成
                    intSGkeijiCode = Integer.Parse(.Item("食品構成グループコード"))
                    intKouseiCode = Integer.Parse(.Item("食品構成コード"))


                    '食品構成グループコードブレーク----------------------------------------
                    If intSGkeijiCode <> intBefSeikyu Then

                        If intBefSeikyu <> -1 Then

                            srtListInfo = Nothing

                            ReDim srtListInfo.strEiyouKa(pro_EiyokaCnt - 1)
                            srtListInfo.strSyokuKonNm = srtSumRec.strSyokuKonNm

                            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                                dblVal = srtSumRec.dblSumEiyouKa(wk_Cnt)

                                Select Case pro_eiyoka(wk_Cnt).deci_keta
                                    Case 0
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0")
                                    Case 1
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.0")
                                    Case 2
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.00")
                                    Case 3
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.000")
                                End Select

                            Next

                            '-----------------------------------------------------------------------
                            ' 食品構成毎の合計を配列にセット
                            '-----------------------------------------------------------------------
                            arrPrintInfo.Add(srtListInfo)
                            intPageCnt = intPageCnt + 1

                            subPageFormat(intPageCnt)

                            subOutputDataHead(srtOutHead)

                            'ページ数が大きくなるとゆがむ場合があるので、最後で入れてみる
                            subOutputData(arrPrintInfo)

                            '改ページライン描画
                            subNewPageLine(7, 19, c_list.row_item_row_max, intPageCnt, 0, False)

                            subNewPage("Sheet1")

                            'ブレーク用変数クリアー
                            intBefSeikyu = -1
                            intBefTourokuNaiyou = -1
                            intPageCnt = 0

                            'リストクリアー
                            arrPrintInfo.Clear()
                            srtSumRec = Nothing

                            ReDim srtSumRec.dblSumEiyouKa(pro_EiyokaCnt - 1)
                            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                                srtSumRec.dblSumEiyouKa(wk_Cnt) = 0
                            Next

                        End If

                    End If

                    ' A new composition code closes the previous one: its totals become a
                    ' formatted line, the line counter rises, and the sums are zeroed before the
                    ' current row is added. The -1 start value skips this for the first row, so no
                    ' empty line precedes the data.
                    If intKouseiCode <> intBefTourokuNaiyou Then

                        If intBefTourokuNaiyou <> -1 Then

                            srtListInfo = Nothing

                            ReDim srtListInfo.strEiyouKa(pro_EiyokaCnt - 1)
                            srtListInfo.strSyokuKonNm = srtSumRec.strSyokuKonNm

                            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                                dblVal = srtSumRec.dblSumEiyouKa(wk_Cnt)
                                ' The decimal count picks the pattern: for example, 12.345 with
                                ' count 1 prints '12.3', and 0.4 with count 0 prints '0'. A count
                                ' outside 0 to 3 matches no case and leaves that cell's string
                                ' Nothing.
                                Select Case pro_eiyoka(wk_Cnt).deci_keta
                                    Case 0
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0")
                                    Case 1
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.0")
                                    Case 2
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.00")
                                    Case 3
                                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.000")
                                End Select

                            Next

                            '-----------------------------------------------------------------------
                            ' 食品構成毎の合計を配列にセット
                            '-----------------------------------------------------------------------
                            arrPrintInfo.Add(srtListInfo)
                            ' intPageCnt counts the lines added to arrPrintInfo, and that count is
                            ' what subPageFormat and subNewPageLine receive.
                            intPageCnt = intPageCnt + 1

                            srtSumRec = Nothing
                            ReDim srtSumRec.dblSumEiyouKa(pro_EiyokaCnt - 1)
                            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                                srtSumRec.dblSumEiyouKa(wk_Cnt) = 0
                            Next

                        End If

                    End If

                    ' Nutrient values start at column index 4 in the menu view and at 9 in the
                    ' sub-group view. The loop reads pro_EiyokaCnt consecutive columns from there,
                    ' and the nth column read goes into total n, so the view's column order must
                    ' follow pro_eiyoka.
                    If pro_srtCdtn.intSelKbn = 0 Then
                        intPrintSt = 4
                    Else
                        intPrintSt = 4 + 5
                    End If

                    intPrintEd = 0

                    '------------------------------------------------------------------------------
                    '合計欄に記載する数値を集計
                    '----------------------------------------------------------------------------
                    srtSumRec.strSyokuKonNm = .Item("食品構成名")
                    '栄養価分
                    For wk_Cnt2 As Integer = intPrintSt To intPrintSt + pro_EiyokaCnt - 1

                        ' Kind 0 assigns, so the value from the last row of a composition is the
                        ' one printed. Other kinds add each row's value times 可食量比率 as a percent;
                        ' for example, 200 with ratio 85 adds 200 × 85 × 0.01 = 170.
                        If pro_srtCdtn.intSelKbn = 0 Then
                            dblVal = CType(.Item(wk_Cnt2), Double)
                            srtSumRec.dblSumEiyouKa(intPrintEd) = dblVal

                        Else
                            dblVal = .Item(wk_Cnt2) * .Item("可食量比率") * 0.01
                            srtSumRec.dblSumEiyouKa(intPrintEd) += dblVal

                        End If

                        ' intPrintEd walks the total array from 0, while wk_Cnt2 walks the row's
                        ' columns from the start index.
                        intPrintEd += 1

                    Next


                    'カレントを退避
                    intBefTourokuNaiyou = intKouseiCode

                    ' A False result leaves the method at once, so the lines collected so far are
                    ' neither laid out nor written.
                    If fncPrgrsBarCountUp() = False Then Exit Sub

                End With
            Next


            'ListInfoのセット-----------------------------------------------------------------------
            srtListInfo = Nothing

            ' No code change inside the loop closes the last composition, so its totals are turned
            ' into a line here. With an empty table, this still adds one line with no name and
            ' zero values.
            ReDim srtListInfo.strEiyouKa(pro_EiyokaCnt - 1)
            srtListInfo.strSyokuKonNm = srtSumRec.strSyokuKonNm

            '栄養価分セット
            For wk_Cnt = 0 To pro_EiyokaCnt - 1
                dblVal = srtSumRec.dblSumEiyouKa(wk_Cnt)

                Select Case pro_eiyoka(wk_Cnt).deci_keta
                    Case 0
                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0")
                    Case 1
                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.0")
                    Case 2
                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.00")
                    Case 3
                        srtListInfo.strEiyouKa(wk_Cnt) = Format(dblVal, "###0.000")
                End Select

            Next


            '-----------------------------------------------------------------------
            ' 食品構成毎の合計を配列にセット
            '-----------------------------------------------------------------------
            arrPrintInfo.Add(srtListInfo)
            intPageCnt = intPageCnt + 1

            ' Rows are inserted first, and then the column headers and detail lines are written
            ' onto the grown sheet.
            subPageFormat(intPageCnt)

            subOutputDataHead(srtOutHead)
            ' In the page-line call that follows, 19 equals c_list.col_max and the third argument
            ' is the 39-row page height.
            subOutputData(arrPrintInfo)

            '改ページライン描画
            subNewPageLine(7, 19, c_list.row_item_row_max, intPageCnt, 0, False)


        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
#End Region


#Region "ヘッダー部データ設定処理"
    ''-----------------------------------------------------------------------
    ''' <summary>
    '''     ヘッダー部データ設定処理を行います。</summary>
    ''' <remarks>
    ''' <para>  プロジェクト            :  [List]</para>
    ''' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    ''' <para>  備考                    :  </para>
    ''' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)

        Dim wk_Str As String = ""
        '-------------------------------------------------------------------------
        ' 任意の実装事項を記述します。
        '-------------------------------------------------------------------------

        Dim intRow As Integer = 0

        Dim wk_Col As Integer = 0
        Dim wk_Row As Integer = 0

        Try

            '列ヘッダー
            wk_Row = 1

            ' Nutrient i gets column 2 + i, the same column subOutputData uses for its values. The
            ' short name goes on row 5 and the unit on row 7; for example, the third nutrient (i =
            ' 2) lands in column 4. Column 1 is left for the composition names.
            For intRow = 0 To pro_EiyokaCnt - 1
                wk_Col = 2 + intRow
                wk_Str = pro_eiyoka(intRow).name
                subDataItemSet(wk_Col, wk_Row + 4, wk_Str, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                wk_Col = 2 + intRow
                wk_Str = pro_eiyoka(intRow).tani
                subDataItemSet(wk_Col, wk_Row + 6, wk_Str, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            Next
            Exit Sub


        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              "")
        End Try

    End Sub
#End Region

#Region "明細データ設定処理"
    ''-----------------------------------------------------------------------
    ''' <summary>
    '''     明細データ設定処理を行います。</summary>
    ''' <remarks>
    ''' <para>  プロジェクト            :  [List]</para>
    ''' <para>  帳票名                  :  (HPRINT-02)食品構成栄養計一覧表</para>
    ''' <para>  備考                    :  </para>
    ''' <para>  </para></remarks>
    ''-----------------------------------------------------------------------
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)

        Dim wk_Str As String = ""

        Dim colIdx As Integer = 0
        Dim wk_Col As Integer = 0
        Dim wk_Row As Integer = 0

        Dim i As Integer

        Dim lngGyo As Integer = 0

        Try

            ' Starts at the first detail row set during initialization and moves down one row per
            ' line, so three lines fill that row and the next two.
            wk_Row = fncGetRowStart()

            lngGyo = prm_arrPrintInfo.Count

            For i = 1 To lngGyo
                Dim srtTyoteiInfo As srtPrintMeisai = CType(prm_arrPrintInfo(i - 1), srtPrintMeisai)


                wk_Col = 1
                wk_Str = srtTyoteiInfo.strSyokuKonNm

                subDataItemSet(wk_Col, wk_Row, wk_Str, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))


                ' Labels are compared exactly, full-width spaces included, so only these three
                ' strings are centered; other names keep the default alignment.
                If wk_Str = "合　　　計" Or wk_Str = "栄養価基準値" Or wk_Str = "充　足　率" Then
                    'センタリング
                    subCellAlignHzn(wk_Col, wk_Row, wk_Col, wk_Row, clsEnum.e_alm_hzn.center)
                End If

                'インデックス
                For colIdx = 0 To pro_EiyokaCnt - 1
                    ' Column 2 + colIdx puts each value under the nutrient header that
                    ' subOutputDataHead wrote.
                    wk_Col = 2 + colIdx
                    wk_Str = srtTyoteiInfo.strEiyouKa(colIdx)
                    subDataItemSet(wk_Col, wk_Row, wk_Str, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                Next

                wk_Row = wk_Row + 1
            Next
            Exit Sub


        Catch ex As clsShard.ThrowException
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            '-----------------------------------------------------------------------
            ' スロー情報の作成
            '-----------------------------------------------------------------------
            Throw New clsShard.ThrowException(ex.Message, _
                                              ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              "")
        End Try

    End Sub
#End Region
End Class
