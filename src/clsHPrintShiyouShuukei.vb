''' <summary>
''' Prints a food usage summary sheet for one facility over a date range, from either planned or
''' actual menus. The caller first stores the search conditions into pro_srtCdtn with
''' subSetCondition, and the overrides then read them. fncOvrInitBefore sets the detail start row
''' and, for planned data, runs the usage calculation for the facility's order group.
''' fncOvrGetDataTable picks the planned or actual data kind and builds its WHERE clause through
''' pro_clsHPrintFunc, subOvrHeadItemSet writes the header block, and subOvrDataSet grows the sheet
''' with subPageFormat, writes one line per food plus a total line and marks page breaks. Each
''' method adds its type and method name to a clsShard.ThrowException, or wraps any other exception
''' in one, before rethrowing.
''' </summary>
Public Class clsHPrintShiyouShuukei
    Inherits clsBasePrint

    ''' <summary>
    ''' Helper built in the constructor with this report as its argument; fncOvrGetDataTable uses it
    ''' to build the WHERE clause for the detail query.
    ''' </summary>
    Protected pro_clsHPrintFunc As ComCalLib.clsHPrintFunc
    ''' <summary>
    ''' Search conditions filled by subSetCondition; the header, the query and the usage calculation
    ''' all read from it, so subSetCondition must run before printing.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    Protected pri_strTblNmKonT As String = Nothing          '検索条件が園児なのか職員なのか
    Protected pri_strTblNmKonS As String = Nothing          '検索条件が朝昼夕夜食なのか


    ''' <summary>
    ''' Facility, job type and calendar branch each keep a number for the query and a name for the
    ''' header; srtDate keeps both ends of the period as strings.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetu As CdtnSub_No                '検索時に指定した施設番号と施設名を格納
        Dim srtShokushu As CdtnSub_No               '検索時に指定した職種番号と職種名を格納
        Dim srtEda As CdtnSub_No                    '検索時に指定したカレンダー番号と献立表名を格納
        Dim srtDate As CdtnSub_RangeDt              '検索時に指定した集計期間（開始日～終端日）
        Dim srtKonKind As clsEnum.e_kon_kind        '検索時に指定した予定or実績を格納
        Dim srtKonKindName As String                '検索時に指定した予定or実績名を格納
        Dim printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>
    ''' Values are sheet column numbers for header items; shisetsu and taisyo_date share column 1
    ''' because they sit on different header rows.
    ''' </summary>
    Private Enum c_header_col
        title = 3                                    'タイトル
        shisetsu = 1
        taisyo_date = 1
        syubetsu = 4
        shokushu = 6                                '対象の職種名(食べる人)
        sentaku = 8                                 '選択した部門
        print_date = 13
        ouin = 9                                    '承認印欄
        ouin_offx = 0                               '承認印をセルからずらす量（横）％
    End Enum

    ''' <summary>
    ''' Row layout of the sheet: details start at row 8 and one page holds 60 detail lines, the
    ''' figure subPageFormat and subOvrDataSet use for growing the sheet and breaking pages.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1                        'ヘッダのスタート行
        row_start_item = 8                          '明細項目のスタート行
        row_max = 68
        col_max = 13                                'データ部の最大列数
        row_item_max = 60                           '１ページの最大明細行数
    End Enum
    ''' <summary>
    ''' Values are the sheet columns that subOvrDataSet writes to; 9 and 11 are skipped, so the
    ''' price and amount columns sit at 8 and 10.
    ''' </summary>
    Private Enum c_list_col
        shn_code = 1                             '食品コード
        shn_name = 2                             '食品名
        kikaku = 3                               '規格
        naiyou_ryo = 4                           '内容量
        jun_shiyou = 5                           '廃棄率付き使用量
        shiyou_ryo = 6                           '正味使用量
        tani = 7                                 '単位名
        tanka = 8                                '使用量単価
        kingaku = 10                             '単位あたりの使用金額
        bikou = 12                               '備考
    End Enum


    ''' <summary>
    ''' The base class receives the calling form; the print helper is then created with this
    ''' instance.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New ComCalLib.clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' 検索条件をセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String,
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String,
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String,
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String,
                               ByVal prm_intKonKindNo As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String,
                               ByVal prm_printkind As clsEnum.e_print_kind)

        ' Only stores the values, with no checks; both dates must be 8-character yyyymmdd strings,
        ' because fncConvDateFormat cuts them at fixed positions and throws on shorter input.
        pro_srtCdtn.srtShisetu.intNo = prm_intShisetsuNo                '施設番号
        pro_srtCdtn.srtShisetu.strNm = prm_strShisetsuNm                '施設名
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo              '職種 Noは0からの連番(0～)
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm            '職種名
        pro_srtCdtn.srtEda.intNo = prm_intEdaNo                            '枝番
        pro_srtCdtn.srtEda.strNm = prm_strEdaNm                        '献立種類名
        pro_srtCdtn.srtDate.strS = prm_strDateS                        '集計期間の開始日(3月度なら20130301)
        pro_srtCdtn.srtDate.strE = prm_strDateE                           '集計期間の終端日(3月度なら20130331)
        pro_srtCdtn.srtKonKind = prm_intKonKindNo                             'その月の献立が予定なのか実績なのか1:実績,0:予定
        pro_srtCdtn.srtKonKindName = prm_strKonKindNm
        pro_srtCdtn.printKind = prm_printkind

    End Sub

    ''' <summary>
    ''' Fixes the first detail row at 8 (c_list.row_start_item); subOvrDataSet reads it back through
    ''' fncGetRowStart, so both page growth and page breaks depend on this value.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            '試食行を削除 2013.02.12
            subSetRowStart(c_list.row_start_item)
            ' Only planned (yotei) reports recompute usage here; actual (jisseki) reports go
            ' straight to the stored data.
            If (pro_srtCdtn.srtKonKind = clsEnum.e_kon_kind.yotei) Then

                Dim intHatchuUnit As Integer = 0
                ' The facility number is concatenated as an integer, so no quoting is needed in
                ' the WHERE text.
                Dim sqlWhere As String = "施設番号 = " & pro_srtCdtn.srtShisetu.intNo
                Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, , sqlWhere)
                    ' If the facility has no row, the order group number stays 0 and the
                    ' calculation still runs with 0.
                    If dt.Rows.Count > 0 Then
                        intHatchuUnit = Integer.Parse(dt.Rows(0).Item("発注グループ番号"))
                    End If
                End Using

                'subInsUseRyoCalcで使用量を算出し、テンポラリテーブルに書き込み
                Call pro_clsCom.subInsUseRyoCalc(intHatchuUnit,
                                                 pro_srtCdtn.srtDate.strS,
                                                 pro_srtCdtn.srtDate.strE,
                                                 , , True, False, True)
            End If
            ' Returns True on every path that completes; errors leave only through the exception
            ' handlers.
            Return True
        Catch exThrow As clsShard.ThrowException
            ' Appends this type and method name to the exception's route and rethrows it
            ' unchanged, so callers see the whole call path.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that starts its route at this
            ' method.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データセットオーバーライドメソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try

            '食品明細データ取得用SELECT WHERE部
            Dim sqlWhere As String = Nothing
            ' Data kind for the detail query: p_Print131_jsk for actual data, p_Print131_yti for
            ' every other kind.
            Dim e_data_kindWK As clsEnum.e_data_kind


            ' 予定実績フラグに応じた取得テーブル名称の設定。
            e_data_kindWK = IIf(pro_srtCdtn.srtKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print131_jsk, clsEnum.e_data_kind.p_Print131_yti)

            ' The table name passed to fncGetSqlWhere differs by kind ("T_献立実績食品" for actual, "UC"
            ' otherwise), while facility, period, job type and branch numbers are the same in both
            ' calls.
            If pro_srtCdtn.srtKonKind = clsEnum.e_kon_kind.jisseki Then
                sqlWhere = pro_clsHPrintFunc.fncGetSqlWhere("T_献立実績食品", pro_srtCdtn.srtShisetu.intNo, pro_srtCdtn.srtDate.strS,
                                               pro_srtCdtn.srtDate.strE, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo)
                ''予定献立マスタからの作成データ取得用の条件に追加
                If (pro_srtCdtn.srtKonKind = clsEnum.e_kon_kind.yotei) Then
                    sqlWhere += String.Format(" AND {0}.ロット番号=0", "献立実績食品")
                End If
            Else
                sqlWhere = pro_clsHPrintFunc.fncGetSqlWhere("UC", pro_srtCdtn.srtShisetu.intNo, pro_srtCdtn.srtDate.strS,
                                              pro_srtCdtn.srtDate.strE, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo)
            End If
            ' The returned DataTable goes to subOvrDataSet, which expects the columns 食品群, 食品コード,
            ' 食品枝番, 食品名, 規格, 使用量単位, 内容量, 合計使用量, 廃棄率, 使用量単価 and 使用量単位名.
            Return pro_clsDb.fncGetTblData(e_data_kindWK, , sqlWhere)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー部品をセット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' Header layout: row 1 holds the title and approval stamp, row 3 the facility name and
            ' row 4 the period, kind, job type, branch name and print date.
            Dim row As Integer = 1

            ''タイトル
            subHeadItemSetTitle(c_header_col.title, row, "")
            subHeadItemSetOuin_S(c_header_col.ouin, row)                        '承認印
            ' Skips row 2, so the facility name goes on row 3.
            row += 2

            '施設名
            subHeadItemSetItem(1, row, pro_srtCdtn.srtShisetu.strNm)
            ' The remaining items share row 4 and are placed across it only by their c_header_col
            ' columns.
            row += 1

            '集計期間
            subHeadItemSetItem(c_header_col.taisyo_date, row, fncConvDateFormat(1, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE))

            '実績or予定
            subHeadItemSetItem(c_header_col.syubetsu, row, pro_srtCdtn.srtKonKindName)

            ''対象者
            subHeadItemSetItem(c_header_col.shokushu, row, pro_srtCdtn.srtShokushu.strNm)

            ''行事献立名称
            subHeadItemSetItem(c_header_col.sentaku, row, pro_srtCdtn.srtEda.strNm)

            ''印字日付（上）
            subHeadItemSetPrintDate(c_header_col.print_date, row)


        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページ数に対する行追加
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try
            ' The template holds 60 detail lines; only larger counts need extra rows. Example: 75
            ' foods give prm_RowCnt 76, so the loop runs from 61 to 76 and inserts 16 copied rows.
            If prm_RowCnt > 60 Then
                For i As Long = 61 To prm_RowCnt
                    ' Every insert uses the rows just below the start row, so copied rows keep the
                    ' detail formatting and the rows below move down.
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If


        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データ部品をセット
    ''' </summary>
    ''' <param name="prm_dt">データソース</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)


        Try

            Dim row_index As Integer = 0        '明細行カウント

            Dim col_index As Integer = 0

            Dim items As String = ""

            '出力する数値
            Dim curAmountZokusei2 As Decimal = 0

            '廃棄率
            Dim kinyuritsu As Decimal = 0

            '合計使用量
            Dim jun_shiyou As Decimal = 0
            Dim shiyou_ryo As Decimal = 0

            Dim shiyou_ryo_sum As Decimal = 0

            Dim shiyou_tanka_sum As Decimal = 0

            Dim shiyou_ryo_BT As Decimal = 0

            Dim kikaku_tanka As Decimal = 0

            Dim diff As Integer = 0

            Dim iDivide As Integer = 0

            Dim iSurplus As Integer = 0

            ' One is added for the total line written after the loop, so the sheet grows before
            ' any value is written.
            subPageFormat(prm_dt.Rows.Count + 1)

            row_index = fncGetRowStart()

            ' Each source row becomes one detail line; row_index holds the sheet row and row holds
            ' the DataTable index.
            For row As Integer = 0 To prm_dt.Rows.Count - 1

                '**1**************************************** （食品コード）
                col_index = 1

                Dim r As DataRow = prm_dt.Rows(row)

                ' A branch number of "_" means no branch. Example: group 3, code 12 gives
                ' "03-012"; with branch "A" it gives "03-012-A".
                If r("食品枝番").ToString = "_" Then
                    items = String.Format("{0:00}-{1:000}", Integer.Parse(r("食品群")), Integer.Parse(r("食品コード")))
                Else
                    items = String.Format("{0:00}-{1:000}-{2}", Integer.Parse(r("食品群")), Integer.Parse(r("食品コード")), r("食品枝番").ToString)
                End If

                subDataItemSet(col_index, row_index, items)



                '**2**************************************** （食品名）
                col_index = 2
                items = prm_dt.Rows(row)("食品名").ToString
                subDataItemSet(col_index, row_index, items)

                '**3**************************************** （規格）
                col_index = 3
                items = prm_dt.Rows(row)("規格").ToString

                subDataItemSet(col_index, row_index, items)
                '**4*************************************** （内容量）
                col_index = 4
                ' Content quantity is printed only when the usage unit code is above 1; for unit 1
                ' the cell stays empty.
                If Integer.Parse(prm_dt.Rows(row)("使用量単位")) > 1 Then
                    curAmountZokusei2 = Decimal.Parse(prm_dt.Rows(row)("内容量"))
                    subDataItemSet(col_index, row_index, curAmountZokusei2)
                End If


                '合計使用量
                jun_shiyou = Decimal.Parse(prm_dt.Rows(row)("合計使用量"))

                '**5**************************************** （廃棄率付き使用量）
                col_index = 5

                ' 廃棄率 is stored as a percent. Example: 10 becomes 0.1.
                kinyuritsu = Decimal.Parse(prm_dt.Rows(row)("廃棄率")) / 100
                kikaku_tanka = Decimal.Parse(prm_dt.Rows(row)("使用量単価"))

                ' For unit 1, the waste share is removed and the result rounded with fncHasuShori
                ' (sisyagonyu mode, argument 2). Example: 100 with rate 10 gives 100 - 10 = 90.
                ' Other units print 合計使用量 unchanged.
                If prm_dt.Rows(row)("使用量単位") = 1 Then


                    shiyou_ryo_BT = jun_shiyou - (jun_shiyou * kinyuritsu)

                    curAmountZokusei2 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, shiyou_ryo_BT, 2)

                Else
                    curAmountZokusei2 = jun_shiyou
                End If

                subDataItemSet(col_index, row_index, curAmountZokusei2)

                '**6**************************************** （正味使用量）
                col_index = 6
                ' Column 6 always shows 合計使用量 as it comes from the data, with no waste adjustment.
                shiyou_ryo = jun_shiyou


                '数量印字
                curAmountZokusei2 = shiyou_ryo

                subDataItemSet(col_index, row_index, curAmountZokusei2)


                '**7**************************************** （単位）
                col_index = 7
                items = prm_dt.Rows(row)("使用量単位名").ToString
                subDataItemSet(col_index, row_index, items)


                '**8**************************************** （単価）
                col_index = 8
                curAmountZokusei2 = kikaku_tanka
                subDataItemSet(col_index, row_index, curAmountZokusei2)

                '**10**************************************** （金額）
                col_index = 10
                ' The amount uses 合計使用量, not the waste-adjusted figure in column 5. Example: 100
                ' at price 1.5 gives 150, rounded like column 5.
                shiyou_tanka_sum = jun_shiyou * kikaku_tanka
                curAmountZokusei2 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, shiyou_tanka_sum, 2)
                subDataItemSet(col_index, row_index, curAmountZokusei2)

                ' The total adds the already rounded line amounts, so it matches the sum of the
                ' printed cells.
                shiyou_ryo_sum = shiyou_ryo_sum + curAmountZokusei2

                row_index += 1


                ' If the progress bar call returns False the method ends here, and neither the
                ' total line nor the page breaks are written.
                If Not fncPrgrsBarCountUp() Then Exit Sub

            Next

            ' After the loop row_index points at the row below the last detail, which becomes the
            ' total line.
            col_index = 2
            subDataItemSet(col_index, row_index, "合　　計")
            subCellAlignHzn(col_index, row_index, col_index, row_index, clsEnum.e_alm_hzn.center)
            col_index = 10
            curAmountZokusei2 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, shiyou_ryo_sum, 2)
            subDataItemSet(col_index, row_index, curAmountZokusei2)

            ' With the detail start at row 8, diff counts the detail lines plus the total line.
            ' Example: 59 foods put the total on row 67, so diff is 60.
            diff = row_index - 7

            iDivide = diff \ c_list.row_item_max       '整数商
            iSurplus = diff Mod c_list.row_item_max    '余り

            ' When the count is an exact multiple of 60, one less is passed. Example: diff 60
            ' passes 59 and diff 61 passes 61; in both calls the block begins at row 7, spans 13
            ' columns and uses 60 lines per page.
            If iSurplus > 0 Then
                subNewPageLine(7, 13, c_list.row_item_max, diff, 0, False)
            Else
                subNewPageLine(7, 13, c_list.row_item_max, diff - 1, 0, False)
            End If

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '******************************************************************
    '　関数名　：fncConvDateFormat
    '　機能　　：日付の表示形式を変換する
    '　引数　　：int取得元パターン、strDate
    '　戻り値　：string 変換後Date
    '******************************************************************
    Protected Function fncConvDateFormat(ByVal prm_intFlg As Integer, ByVal prm_Date As String,
                                         Optional ByVal prm_Date2 As String = "") As String

        Try

            ' Any flag other than 1 or 2 returns an empty string.
            fncConvDateFormat = ""

            Select Case prm_intFlg
                '********************************************************
                '　yyyymmdd ～ yyyymmdd を yyyy年m月d日 ～ yyyy年m月d日 に変換
                '********************************************************
                Case 1

                    ' Flag 1 needs both dates, so calling it without prm_Date2 throws. A leading
                    ' zero in month or day becomes a space to keep the width: "20130301" and
                    ' "20130331" give "2013年 3月 1日 ～ 2013年 3月31日".
                    fncConvDateFormat = String.Format("{0}年{1}月{2}日 ～ {3}年{4}月{5}日",
                                            prm_Date.Substring(0, 4),
                                            IIf(prm_Date.Substring(4, 1) = "0", " ", prm_Date.Substring(4, 1)) & prm_Date.Substring(5, 1),
                                            IIf(prm_Date.Substring(6, 1) = "0", " ", prm_Date.Substring(6, 1)) & prm_Date.Substring(7, 1),
                                            prm_Date2.Substring(0, 4),
                                            IIf(prm_Date2.Substring(4, 1) = "0", " ", prm_Date2.Substring(4, 1)) & prm_Date2.Substring(5, 1),
                                            IIf(prm_Date2.Substring(6, 1) = "0", " ", prm_Date2.Substring(6, 1)) & prm_Date2.Substring(7, 1))

                Case 2
                    ' Flag 2 drops leading zeros through Integer.Parse. Example: "20130301" gives
                    ' "3/1".
                    fncConvDateFormat = String.Format("{0}/{1}", Integer.Parse(prm_Date.Substring(4, 2)), Integer.Parse(prm_Date.Substring(6, 2)))

            End Select

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

End Class
