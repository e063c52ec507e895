' Builds a monthly intake list report with one row per food group, one column per day of the
' month, a totals row and a rounded average. Callers first pass the selection to subSetCondition,
' which stores it in pri_srtCdtn. Every override reads that structure, so it must be filled before
' the base report runs. fncOvrInitBefore sizes the output from the day and food group counts,
' fncOvrGetDataTable fetches the rows, subOvrDataSet accumulates them per day through
' pro_clsHPrintFunc, and subSetListFooter writes the final line.
Option Strict On
Option Explicit On

Imports System.Data.SqlServerCe

Imports AdvanceSoftware.VBReport7


''' <summary>
''' 摂取量一覧帳票クラス
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintSesshuList_M
    Inherits clsPrintSesshuList_M
    ''' <summary>子帳票用関数クラス</summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' ヘッダ項目列定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' title and ouin_offx share the value 9, but ouin_offx is passed as the third argument of
        ''' subHeadItemSetOuin rather than used as a column.
        ''' </summary>
        title = 9
        ''' <summary>
        ''' shisetsu and date_YM are both column 1, but they do not collide because
        ''' subOvrHeadItemSet writes them on rows 2 and 3.
        ''' </summary>
        shisetsu = 1
        date_YM = 1
        kon_kind = 3
        shokushu = 6
        eda = 12
        ShnKsiGrp = 15
        print_date = 35
        ouin = 27
        ouin_offx = 9
    End Enum
    ''' <summary>
    ''' リスト部定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list As Integer
        row_start_header = 1        'ヘッダの開始行番号
        row_start_header_m = 5      '上部開始行番号
        row_start_item = 7          '開始行番号
        ''' <summary>
        ''' With row_start_item 7, a full page ends at row 38 (7 + 31). subSetListFooter uses this
        ''' as the lowest row for the totals line.
        ''' </summary>
        row_max = 31                '1ページ当たりの最大表示行数
        day_max = 31                '表示日数最大
    End Enum
    ''' <summary>
    ''' リスト項目列定義
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list_col As Integer
        shnksi_nm = 1  '食品群名
        day_start = 2  '各日別開始列
        ''' <summary>
        ''' Day columns start at 2, so up to 31 days fill columns 2 through 32 and the totals begin
        ''' at 33.
        ''' </summary>
        sum_start = 33 '集計開始列（平均も）
    End Enum

    ' <===============================================================================================================================

    ''' <summary>
    ''' 条件
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' 献立区分、計算種類（食品群計か食品小群計）の追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtCdtn
        ''' <summary>施設</summary>
        Public srtShisetsu As clsBasePrint.CdtnSub_No
        ''' <summary>日付（文字列）</summary>
        Public strDate As String
        ''' <summary>日付範囲</summary>
        Public srtDate As clsBasePrint.CdtnSub_RangeDt
        ''' <summary>食事区分</summary>
        Public srtShokushu As clsBasePrint.CdtnSub_No
        ''' <summary>枝番</summary>
        Public srtEda As clsBasePrint.CdtnSub_No
        ''' <summary>献立区分ID</summary>
        Public intKonKind As clsEnum.e_kon_kind
        ''' <summary>献立区分名</summary>
        Public strKonKindNm As String
        ''' <summary>食材料区分グループ</summary>
        ''' <remarks></remarks>
        Public srtShnKsiGrp As clsBasePrint.CdtnSub_No
    End Structure

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <param name="prm_form">呼び出し元フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        '基底クラス
        MyBase.New(prm_form)

        ' This one helper instance serves every override for day counting, food group lookup,
        ' WHERE clause building and intake calculation.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        'プロパティセット。Out帳票との違いを吸収する仕組み
        'ヘッダ開始行
        pro_intRowStartHeaderM = CInt(c_list.row_start_header_m)

        '開始行番号
        pro_intRowStartItem = CInt(c_list.row_start_item)
        '1ページあたりの出力最大行
        pro_intRowMax = CInt(c_list.row_max)
        '日の最大
        pro_intDayMax = CInt(c_list.day_max)
        '食品名表示先頭列番号
        pro_intCol_shnksi_nm = CInt(c_list_col.shnksi_nm)
        '日別開始先頭列番号
        pro_intCol_day_start = CInt(c_list_col.day_start)
        '集計開始先頭列番号
        pro_intCol_sum_start = CInt(c_list_col.sum_start)

        '月のみ帳票 月別項目を排除
        pro_blnMonthSum = False

    End Sub

    ''' <summary>
    ''' 条件設定
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDate">日付範囲</param>
    ''' <param name="prm_intShokushuNo">食事区分</param>
    ''' <param name="prm_strShokushuNm">食事区分名</param>
    ''' <param name="prm_intSelNo">枝番</param>
    ''' <param name="prm_strSelNm">枝番名</param>
    ''' <param name="prm_intKonKind">献立区分</param>
    ''' <param name="prm_strKonKindNm">献立区分名</param>
    ''' <param name="prm_intShnKsiGrpCd">食材料区分グループコード</param>
    ''' <param name="prm_strShnKsiGrpNm">食材料区分グループ名</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String _
                                , ByVal prm_strDate As String _
                                , ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String _
                                , ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String _
                                , ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String _
                                , ByVal prm_intShnKsiGrpCd As Integer, ByVal prm_strShnKsiGrpNm As String)

        '施設
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        '日付(文字列)
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"  '期間　開始日
        ' strS is the month text with "01" appended, so prm_strDate is expected as a year-month
        ' text such as yyyyMM, giving yyyyMM01. strE takes the month's last day from pro_clsDate
        ' in yyyyMMdd, so the range covers the whole month.
        pri_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))  '期間　終了日
        ' The raw month text is kept as well because subOvrHeadItemSet formats it for the header.
        pri_srtCdtn.strDate = prm_strDate
        '食事区分
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        '枝番
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm
        '献立区分
        pri_srtCdtn.intKonKind = prm_intKonKind
        '献立区分名
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        '食材料区分グループ
        pri_srtCdtn.srtShnKsiGrp.intNo = prm_intShnKsiGrpCd
        pri_srtCdtn.srtShnKsiGrp.strNm = prm_strShnKsiGrpNm

        '残食
        Call subSetCdtnZanshoku(clsEnum.e_zanshoku.no)
        'form
        Call subSetCdtnDate(prm_strDate)
        '食品群
        Call subSetTargetShnKsi(-1, 9999)

    End Sub

    ' <===============================================================================================================================
    'OverrideMethod

    ''' <summary>
    ''' 初期化前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        '日数

        Try

            ' Data rows start at pro_intRowStartItem, which the constructor set to row 7.
            Call subSetRowStart(pro_intRowStartItem)
            '列数設定
            Dim xx As Integer
            '残食
            xx = pro_clsHPrintFunc.fncGetKonDayCnt(pri_srtCdtn.srtShisetsu.intNo _
                                                                                          , pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE _
                                                                                          , pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, _
                                                                                          -1, pri_srtCdtn.intKonKind)

            ' The day count from fncGetKonDayCnt covers the month range, meal type, branch and
            ' menu kind, with -1 as its sixth argument. Under Option Strict it is passed through
            ' CType to clsEnum.e_zanshoku, and the conversion leaves the number unchanged.
            Call subSetOutputDayCnt(CType(xx, clsEnum.e_zanshoku))
            '品群群数
            pro_intShnKsiAllCnt = pro_clsHPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.srtShnKsiGrp.intNo _
                                                                                        , pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtShokushu.intNo _
                                                                                        , pro_ListShnKsi, pro_intShnKsiCdList, -1, 9999, -1)
            ' fncGetShnKsiInfo fills pro_ListShnKsi and pro_intShnKsiCdList for the selected group
            ' over the code range -1 to 9999, the same range given to subSetTargetShnKsi. Its
            ' returned count becomes the output row count.
            Call subSetOutputCnt(pro_intShnKsiAllCnt)
            'バッファ初期化
            Call subSetInitBuffer()

            ' Buffer initialisation runs only after both counts are recorded. Any failure goes to
            ' a Catch instead of returning False, so True is the only value returned.
            Return True
        Catch ex As clsShard.ThrowException
            ' A clsShard.ThrowException gets this class and method appended to its route and is
            ' rethrown with Throw, which keeps its stack. Any other exception is wrapped once
            ' below, so each method adds one route entry. The other methods repeat this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 帳票出力するデータ取得。
    ''' データテーブルのデータは呼び出し元のルールで編集
    ''' </summary>
    ''' <returns>帳票出力データ・データNG = Nothing</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim strTableNm As String
        Dim strSQL As String
        Dim intDataNo As clsEnum.e_data_kind
        Try
            ' IIf returns Object and evaluates both branches, hence the CType under Option Strict.
            ' jisseki selects p_Print2_jsk; every other menu kind, yotei included, selects
            ' p_Print2_yti.
            intDataNo = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print2_jsk, clsEnum.e_data_kind.p_Print2_yti), clsEnum.e_data_kind)
            'SQL-WHERE句 食品テーブル名＋食品存在フラグ
            strTableNm = "T_献立" & pro_strKonKind(CInt(pri_srtCdtn.intKonKind)) & "食品"
            ' The table name is formed from pro_strKonKind, indexed by the menu kind's integer
            ' value. It qualifies the WHERE clause built from facility, month range, meal type and
            ' branch.
            strSQL = pro_clsHPrintFunc.fncGetSqlWhere(strTableNm, pri_srtCdtn.srtShisetsu.intNo, _
                                                          pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo)
            'SQL-WHERE句.ロット番号追加
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                ' Only for yotei is the clause narrowed to rows whose ロット番号 is 0, on a new line.
                strSQL &= " AND (" & strTableNm & ".ロット番号 = 0)" & Environment.NewLine
            End If

            ' The food group code is passed as text. The returned table must carry 献立日, 一人分量g,
            ' 食品構成コード, 戻し率 and 複合食品存在フラグ, which subOvrDataSet reads.
            Return pro_clsDb.fncGetTblData(intDataNo, "", strSQL, "", CStr(pri_srtCdtn.srtShnKsiGrp.intNo), "", CType(0, clsEnum.e_db_kind))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー項目設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim intRow As Integer
        Dim strYMD As String
        Try
            '2行目
            intRow = 1
            ' Row 1 holds the title at column 9 and the ouin item at column 27, with 9 passed as
            ' the offset argument.
            Call subHeadItemSetTitle(CInt(c_header_col.title), intRow, "")
            '出力枚数
            Call subHeadItemSetOuin(CInt(c_header_col.ouin), intRow, CDbl(c_header_col.ouin_offx), 0)
            '次行
            intRow = 2
            ''対象施設
            Call subHeadItemSetItem(CInt(c_header_col.shisetsu), intRow, pri_srtCdtn.srtShisetsu.strNm, False)
            '次行
            intRow = 3
            ''日付＝年月
            strYMD = pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True)
            ' Row 3 has the fncGetYmdJp year-month in column 1, under the facility name on row 2.
            ' Menu kind, meal type, branch, food group and print date follow in columns 3, 6, 12,
            ' 15 and 35.
            Call subHeadItemSetItem(CInt(c_header_col.date_YM), intRow, strYMD, False)
            '献立区分
            Call subHeadItemSetItem(CInt(c_header_col.kon_kind), intRow, pri_srtCdtn.strKonKindNm, False)
            ''食事区分
            Call subHeadItemSetItem(CInt(c_header_col.shokushu), intRow, pri_srtCdtn.srtShokushu.strNm, False)
            ''枝番
            Call subHeadItemSetItem(CInt(c_header_col.eda), intRow, pri_srtCdtn.srtEda.strNm, False)
            ''食材料区分グループ
            Call subHeadItemSetItem(CInt(c_header_col.ShnKsiGrp), intRow, pri_srtCdtn.srtShnKsiGrp.strNm, False)
            ''印刷日
            Call subHeadItemSetPrintDate(CInt(c_header_col.print_date), intRow)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' データに応じたデータセットの並び替え
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim srt_shn_key As clsBasePrint.srtShnKey  '食品キー
        ' Holds the 献立日 text of the day being accumulated; empty means no day has started yet.
        Dim strKey As String       '献立日ブレークキー
        Dim decOnePerson As Decimal '1人分量
        Dim intSyokuNo As Integer
        Dim decModoshiRitsu As Decimal
        Dim intFukugou_flg As Integer  '複合存在フラグ
        Dim row_data As DataRow
        Dim i As Integer
        Dim strKonKind As String
        Try
            '初期キー設定
            strKey = ""

            ' Rows must arrive grouped by 献立日. A day is flushed only when the key changes, so each
            ' run of equal keys is treated as a separate day block.
            For i = 0 To prm_dt.Rows.Count - 1
                '主データ取り出し
                row_data = prm_dt.Rows(i)

                '---------------------------------------------------
                'ブレーク処理
                '項目キー
                strKonKind = row_data("献立日").ToString
                ' On a key change the previous day is flushed, except on the first row where
                ' strKey is still empty. Then every food group value is cleared so the new day
                ' starts from zero.
                If strKonKind <> strKey Then
                    '初回でない＝ブレーク
                    If strKey <> "" Then
                        '展開処理
                        Call subSaveSesshuData(Integer.Parse(strKey.Substring(6, 2)))
                    End If

                    'バッファクリア。次のキーに。
                    'すべての食品群
                    Call pro_clsPrintFunc.subClearShnKsiValue(pro_ListShnKsi)
                    ' The key is set after the clear, so the current row is accumulated into the
                    ' new day.
                    strKey = strKonKind
                End If
                '----------------------------------

                '食品キーセット
                srt_shn_key = fncCreateShnKey(row_data)
                ' Each field goes through CStr and Parse, so a DBNull or non-numeric value throws
                ' and is wrapped by the Catch. Decimal.Parse follows the current culture's number
                ' format.
                decOnePerson = Decimal.Parse(CStr(row_data("一人分量g")))
                intSyokuNo = Integer.Parse(CStr(row_data("食品構成コード")))
                decModoshiRitsu = Decimal.Parse(CStr(row_data("戻し率")))
                intFukugou_flg = Integer.Parse(CStr(row_data("複合食品存在フラグ")))
                ' Hands this row's per-person amount, 食品構成コード, 戻し率 and compound flag to
                ' subCalcSesshuRyou. That method works on pro_ListShnKsi for this food key and the
                ' selected group, and the values stay there until the next flush.
                Call pro_clsHPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, srt_shn_key, decOnePerson, intSyokuNo, decModoshiRitsu, intFukugou_flg, pri_srtCdtn.srtShnKsiGrp.intNo)

                ' A False result from the progress counter leaves at once, skipping the last flush
                ' and subOutputData, so nothing further is written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            ' The last day has no following key change, so it is flushed here; an empty strKey
            ' means the table had no rows. Substring(6, 2) parses the 7th and 8th characters as
            ' the day number, e.g. dd from a yyyyMMdd key. A shorter key throws.
            If strKey <> "" Then
                '展開処理
                Call subSaveSesshuData(Integer.Parse(strKey.Substring(6, 2)))
            End If
            'データ設定処理
            '1人分の摂取量、成分値を各日の栄養計に合算
            Call subOutputData()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 合計行設定
    ''' </summary>
    ''' <param name="prm_intColSumM">平均値列インデックス</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetListFooter(ByVal prm_intColSumM As Integer)
        Dim decAvg As Decimal
        Dim dec As Decimal
        Dim decCal As Decimal
        Dim intRow As Integer
        Dim intCol As Integer
        Dim intMax As Integer
        Try
            ' The totals row goes at row 38 (7 + 31) when the list is shorter, e.g. pro_intRowCnt
            ' 20 gives 38. Otherwise it goes at pro_intRowCnt itself, e.g. 45 gives 45.
            If Me.pro_intRowCnt < pro_intRowStartItem + Me.pro_intRowMax Then
                '行数不足ならずらします。

                intMax = pro_intRowStartItem + Me.pro_intRowMax
            Else
                '最大行超ならそのまま

                intMax = Me.pro_intRowCnt
            End If
            intCol = 1
            ' Column 1 of the totals row is centred and gets the label.
            Call subCellAlignHzn(intCol, intMax, intCol, intMax, clsEnum.e_alm_hzn.center)
            Call subDataItemSet(intCol, intMax, "合　　計", False, AdvanceSoftware.VBReport7.xlColor.xlNone, AdvanceSoftware.VBReport7.xlColor.xlNone)
            intCol = 2
            dec = 0

            ' Day totals fill one column per output day from column 2, matching day_start. dec
            ' collects their sum for the average.
            For i As Integer = 0 To Me.fncGetOutputDayCnt - 1
                decCal = pro_decListSesshuTotalDay(i)
                Call subDataItemSet(intCol, intMax, Convert.ToDouble(decCal), AdvanceSoftware.VBReport7.xlColor.xlNone)
                dec += decCal
                intCol += 1
            Next

            ' The average goes one column right of the index the caller passes.
            intCol = prm_intColSumM + 1

            ' Decimal division by the output day count; a count of 0 throws DivideByZeroException,
            ' which is wrapped below.
            decAvg = dec / Me.fncGetOutputDayCnt
            ' Rounded to two places by fncHasuShori in sisyagonyu mode, e.g. totals 10, 20 and 25
            ' over 3 days give 18.333…, shown as 18.33.
            decCal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decAvg, 2)
            Call subDataItemSet(intCol, intMax, Convert.ToDouble(decCal), AdvanceSoftware.VBReport7.xlColor.xlNone)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
