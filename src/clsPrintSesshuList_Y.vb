' Builds a report of food intake per food composition code, with one column per month for up to
' twelve months, followed by total, per-person, base amount and ratio columns, and a footer row of
' converted head counts. subSetCondition must run before the overridden hooks, because each of
' them reads the stored condition structure. fncOvrInitBefore sizes the per-food arrays and fills
' the list of target months, and fncOvrGetDataTable loads planned or actual menu food rows.
' subOvrDataSet walks those rows, adding each month's amounts into the shared food hashtable, and
' at each month change copies them through subSaveSesshuData into parallel per-month lists.
' subOutputData then writes the month header, the food rows and the footer from those lists.
Imports System.Reflection

Public Class clsPrintSesshuList_Y
    Inherits clsBasePrint
#Region "列挙"
    ''' <summary>
    ''' csv出力データの開始位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list
        row_start_header = 1        '列名記載開始行
        row_start_header_m = 5      '各月記載行
        ''' <summary>
        ''' Data rows start here; fncOvrInitBefore passes this value to subSetRowStart.
        ''' </summary>
        row_start_item = 7          '集計献立開始行
        ''' <summary>
        ''' subOvrPageFormat inserts one extra template row for each output food beyond this count.
        ''' </summary>
        row_max = 32                '1頁最大行数
        ''' <summary>
        ''' Sets both the width of the month block in c_list_col and the cap of 12 iterations on the
        ''' month list built in fncOvrInitBefore.
        ''' </summary>
        month_max = 12              '表示する月数
    End Enum

    ''' <summary>
    ''' 列no
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list_col
        shnksi_nm = 1               '食品
        month_start = 2             '各月
        ''' <summary>
        ''' With month_start 2 and month_max 12 this is column 14. Data rows use offsets 0 to 3 from
        ''' it (columns 14 to 17), and the footer uses offsets 0 and 1.
        ''' </summary>
        sum_start = c_list_col.month_start + c_list.month_max       '合計
    End Enum
#End Region
#Region "構造体"
    ''' <summary>抽出用パラメータ用構造体</summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No                                   '学校
        Public srtEda As CdtnSub_No                            '群
        ''' <summary>
        ''' Holds the yyyyMM strings as passed in. They feed the header period text and act as the
        ''' upper bound of the month list.
        ''' </summary>
        Public srtDate_YM As CdtnSub_RangeDt                        '期間(年月)  
        ''' <summary>
        ''' Day-level form of the same range in yyyyMMdd, used for the SQL filter and as the seed of
        ''' the month list.
        ''' </summary>
        Public srtDate As CdtnSub_RangeDt                           '期間
        Public intKonKind As clsEnum.e_kon_kind                     '献立種別
        Public strKonKindNm As String                               '献立種別名称
        Public intZanshoku As clsEnum.e_zanshoku                    '残食率
        ''' <summary>
        ''' Inclusive bounds; subSaveSesshuData keeps only food codes between them.
        ''' </summary>
        Public srtShnKsiCd As CdtnSub_RangeNo                       '食品構成範囲
        Public intShnKsiGrpCd As Integer                            '食品グループコード
    End Structure
#End Region

#Region "フィールド"
    ''' <summary>
    ''' Number of food codes in the selected range. It sizes pri_srtListShnKsi,
    ''' pri_decListSesshuTotal and every monthly array, and equals the number of data rows written.
    ''' </summary>
    Private pri_intOutputCnt As Integer                   '出力列数
    ''' <summary>
    ''' Filled by fncGetShnKsiInfo. Among rows with the individual flag set, subOvrDataSet
    ''' accumulates only those carrying this number.
    ''' </summary>
    Private pri_intBaseKozukeNo As Integer                      '基準個付番号
    ''' <summary>
    ''' Number of entries in pri_intShnKsiCdList that subSaveSesshuData scans.
    ''' </summary>
    Private pri_intShnKsiAllCnt As Integer                      '全食品数
    Private pri_srtCdtn As srtCdtn                              '設定された抽出条件
    ''' <summary>
    ''' Food composition codes in the order that fixes output rows; only the first
    ''' pri_intShnKsiAllCnt entries are read.
    ''' </summary>
    Private pri_intShnKsiCdList() As Integer                      'データ行出力用食品コードリスト
    ''' <summary>
    ''' Keyed by food composition code. subCalcSesshuRyou works on it and subClearShnKsiValue resets
    ''' it at each month change, so it holds only the current month's amounts.
    ''' </summary>
    Private pri_ListShnKsi As New Hashtable                     '食品変数リスト
    ''' <summary>
    ''' pri_ListKonYM, pri_ListKonCnt, pri_ListKansanNin and pri_ListSessyuRyou are appended
    ''' together once per saved month, so one index means the same month in all four. Readers find
    ''' that index with IndexOf on pri_ListKonYM.
    ''' </summary>
    Private pri_ListKonYM As New ArrayList                      '集計献立月リスト
    Private pri_ListKonCnt As New ArrayList                     '集計献立回数リスト
    Private pri_ListKansanNin As New ArrayList                  '換算人数リスト
    Private pri_ListSessyuRyou As New ArrayList                 '摂取量リスト
    ''' <summary>
    ''' Running sum over all saved months of each output row's amount, indexed like
    ''' pri_srtListShnKsi.
    ''' </summary>
    Private pri_decListSesshuTotal() As Decimal                 '摂取量総和用リスト
    ''' <summary>
    ''' Food structures in output row order, captured on the first subSaveSesshuData call; they
    ''' supply each row's name and base amount.
    ''' </summary>
    Private pri_srtListShnKsi() As srtShnKsi                    '食品マスタ構造体リスト
    ''' <summary>
    ''' Every month of the requested period, at most 12, including months without menu data; this
    ''' list drives column placement.
    ''' </summary>
    Private pri_strListYM As New ArrayList                      '対象期間年月
    ''' <summary>
    ''' Sum of the menu counts of all saved months. It is the divisor for both the per-person amount
    ''' and the average converted persons.
    ''' </summary>
    Private pri_intAllKonCnt As Integer                         '献立回数合計 
#End Region

#Region " 印刷処理 "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        'マスタチェック･帳票出力クラスのコンストラクタ処理
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' パラメータセット
    ''' </summary>
    ''' <param name="prm_intSchoolNo">学校コード</param>
    ''' <param name="prm_strSchoolNm">学校名称</param>
    ''' <param name="prm_intEdaNo">群コード</param>
    ''' <param name="prm_strEdaNm">群名称</param>
    ''' <param name="prm_strDateS">対象期間開始</param>
    ''' <param name="prm_strDateE">対象期間終端</param>
    ''' <param name="prm_intKonKind">献立種別(e_kon_kind)</param>
    ''' <param name="prm_strKonKindNm">献立種別名称</param>
    ''' <param name="prm_intZanshoku">残食率</param>
    ''' <param name="prm_intShnKsiCdS">食品構成範囲開始</param>
    ''' <param name="prm_intShnKsiCdE">食品構成範囲終端</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String _
                        , ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String _
                        , ByVal prm_strDateS As String, ByVal prm_strDateE As String _
                        , ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String _
                        , ByVal prm_intZanshoku As clsEnum.e_zanshoku _
                        , ByVal prm_intShnKsiCdS As Integer, ByVal prm_intShnKsiCdE As Integer _
                        , Optional ByVal prm_intShnKsiGrpCd As Integer = 0)
        '学校
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm

        '群 
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm

        '期間(年月)    
        pri_srtCdtn.srtDate_YM.strS = prm_strDateS
        ' Both bounds are expected as yyyyMM. This form is compared as text against the generated
        ' months.
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE

        '期間    
        pri_srtCdtn.srtDate.strS = prm_strDateS + "01"
        ' The end month becomes a yyyyMMdd day through fncGetMonthLastDay. The start above became
        ' the first of its month by appending 01, so 202404 gives 20240401, which fncOvrInitBefore
        ' parses with ParseExact and which throws if the start was not yyyyMM.
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDateE, clsEnum.e_date_type.text, "yyyyMMdd")

        '献立種別
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        '残食率
        pri_srtCdtn.intZanshoku = prm_intZanshoku

        '食品構成コード
        pri_srtCdtn.srtShnKsiCd.intS = prm_intShnKsiCdS
        ' Order is not checked; if the start code exceeds the end code, no food code passes the
        ' filter in subSaveSesshuData.
        pri_srtCdtn.srtShnKsiCd.intE = prm_intShnKsiCdE

        '食品グループ
        pri_srtCdtn.intShnKsiGrpCd = prm_intShnKsiGrpCd
    End Sub

    ''' <summary>
    ''' 印刷前処理
    ''' </summary>
    ''' <returns>画面項目チェック結果</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Returns True once set-up finishes. Errors are never turned into False; they are rethrown
        ' with this method added to the route through subAddKeiro.
        Try
            '開始行数セット
            subSetRowStart(c_list.row_start_item)

            '****************************************************************************
            '全食品数と対象食品構成を取得
            '****************************************************************************
            '全食品数を求める
            pri_intShnKsiAllCnt = pro_clsPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.intShnKsiGrpCd _
                                                                    , pri_srtCdtn.srtSchool.intNo _
                                                                    , pri_ListShnKsi _
                                                                    , pri_intShnKsiCdList _
                                                                    , pri_intBaseKozukeNo)

            '全食品数から出力列数を求める
            pri_intOutputCnt = pro_clsPrintFunc.funGetShnKsiCdCount(pri_srtCdtn.intShnKsiGrpCd _
                                                          , pri_srtCdtn.srtShnKsiCd.intS _
                                                          , pri_srtCdtn.srtShnKsiCd.intE)

            '総量の範囲内の食品構成コード一覧を作成
            ReDim pri_srtListShnKsi(pri_intOutputCnt - 1)
            ' Both arrays get one slot per output row. A range with zero codes makes ReDim use an
            ' upper bound of -1, which gives an empty array.
            ReDim pri_decListSesshuTotal(pri_intOutputCnt - 1)

            '****************************************************************************
            '各セッションで使用する共通日付リストを作成
            '****************************************************************************
            Dim dtDate As DateTime
            Dim intCount As Integer
            Dim strTargetYM As String

            ' Generation starts from the first day of the month, so AddMonths keeps the day at 1
            ' and never clips to a shorter month end.
            dtDate = DateTime.ParseExact(pri_srtCdtn.srtDate.strS, "yyyyMMdd", Nothing)

            ' At most 12 months are listed, matching the 12 month columns; months after the
            ' twelfth are dropped even if the end is later. Example: 202404 to 202406 gives
            ' 202404, 202405 and 202406.
            For intCount = 0 To 11
                strTargetYM = dtDate.ToString("yyyyMM")
                '対象年月が終端を超えたらBreak
                If strTargetYM > pri_srtCdtn.srtDate_YM.strE Then
                    Exit For
                End If
                pri_strListYM.Add(strTargetYM)
                dtDate = dtDate.AddMonths(1)
            Next

            Return True
        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            ' Throw without an argument rethrows the same exception object, keeping its stack
            ' trace and the route entries added so far.
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 印刷データを取得
    ''' </summary>
    ''' <returns>印刷データテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try
            Dim intDataKind As clsEnum.e_data_kind
            Dim strWhere As String
            Dim strTableNm As String

            ' The table name chosen below qualifies both the base filter from fncGetSqlWhere and
            ' the appended clause. That clause keeps rows without the individual flag, plus
            ' flagged rows whose number is non-zero. It starts directly with AND, so it depends on
            ' the base filter ending in whitespace.
            strWhere = ""
            strTableNm = ""
            '献立種別に応じた出力データ取得に切り替え
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' Actual menus read the actual-food table and data kind; any other menu kind uses
                ' the planned ones.
                intDataKind = clsEnum.e_data_kind.p_Print2_jsk
                strTableNm = "T_献立実績食品"
            Else
                intDataKind = clsEnum.e_data_kind.p_Print2_yti
                strTableNm = "T_献立予定食品"
            End If

            'Where文を作成
            strWhere = pro_clsPrintFunc.fncGetSqlWhere(strTableNm _
                                                   , pri_srtCdtn.srtSchool.intNo _
                                                   , pri_srtCdtn.srtEda.intNo _
                                                   , pri_srtCdtn.srtDate.strS _
                                                   , pri_srtCdtn.srtDate.strE)

            '個付フラグによる追加Where
            strWhere = strWhere & "AND (" & strTableNm & ".個付フラグ = 0 OR (" & _
                                           strTableNm & ".個付フラグ = 1 AND " & _
                                           strTableNm & ".個付番号 <> 0))" & _
                                           System.Environment.NewLine

            '印刷用に成形したデータ取得
            Return pro_clsDb.fncGetTblData(intDataKind, "", strWhere)

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ヘッダーのセット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intColNoTitle As Integer    'タイトル(列No)
            Dim intColNo As Integer         'データ(列No)
            Dim strBuff As String           '編集データ

            '----------------------------------
            '「タイトル」行部品セット
            '----------------------------------
            intColNoTitle = 1   'タイトル開始列
            subHeadItemSetTitle(8, intColNoTitle)

            '----------------------------------
            '「データ」行部品セット
            '----------------------------------
            intColNo = 3        'データ開始列

            '期間
            strBuff = fncGetYmdJp(pri_srtCdtn.srtDate_YM, False, False)
            ' The period text is built from the yyyyMM range, not from the day range.
            subHeadItemSetItem(1, intColNo, strBuff)

            '献立種別
            subHeadItemSetItem(4, intColNo, pri_srtCdtn.strKonKindNm)

            '群名称
            subHeadItemSetItem(6, intColNo, pri_srtCdtn.srtEda.strNm)

            '残食有無
            If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                ' The leftover label is written only when leftover adjustment is on; otherwise the
                ' cell stays blank.
                subHeadItemSetItem(8, intColNo, pro_conZanshoku)
            End If

            '学校名称
            subHeadItemSetItem(15, intColNo, pri_srtCdtn.srtSchool.strNm)

            '作成日時
            subHeadItemSetPrintDate(17, intColNo)

            '頁＊頁setting
            subHeadItemSetOuin(14, 1)   '＊枚目

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページフォーマットをセット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrPageFormat()

        Try

            Dim i As Integer

            ' The template holds row_max (32) food rows. For 40 output foods the loop runs 8
            ' times, each time inserting a copied row positioned relative to fncGetRowStart.
            If pri_intOutputCnt > c_list.row_max Then
                '項目数が最大行数を超える場合にページ拡張する
                For i = c_list.row_max + 1 To pri_intOutputCnt
                    subRowInsertCopied(1 + fncGetRowStart, _
                                       2 + fncGetRowStart)
                Next
            End If

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データセット処理
    ''' </summary>
    ''' <param name="prm_dt">印刷データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            ' strPreKonondo tracks the last menu date seen, and strKonondo holds the yyyyMM of the
            ' month being accumulated. Empty strings mean no row has been read yet.
            Dim strPreKonondo As String = ""
            Dim strKonondo As String = ""
            ' Menu count and converted-person sum of the current month, both reset at each month
            ' change.
            Dim intKonBef_kaisu As Integer
            Dim decKonBef_kansan_nin As Decimal
            Dim decKonAft_kansan_nin As Decimal
            Dim strFoodKey As srtShnKey
            Dim srtTargetShs() As clsShard.srtShs
            Dim decHitsuryou As Decimal
            Dim intKousei As Integer

            pri_intAllKonCnt = 0

            ' Rows are expected grouped by date: a date change counts one menu, and a month change
            ' flushes the finished month. Example: dates 20240401, 20240401, 20240405, 20240502
            ' give April two menus. At 20240502 April is saved, the hashtable is cleared and May
            ' starts at one.
            For intCntDt As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(intCntDt)

                ' 献立日 is read as text and its first six characters are taken as yyyyMM, so the
                ' value must be at least six characters long, in yyyyMMdd form.
                Dim strKonondoTarget As String = dr.Item("献立日").ToString
                Dim strKonondoNen As String = strKonondoTarget.Substring(0, 6)

                '献立日が変わったら
                If strKonondoTarget <> strPreKonondo Then

                    '献立年月が変わったら
                    If strKonondoNen <> strKonondo Then
                        '対象年月が変わった時データセット
                        If Not strKonondo = "" Then
                            ' Nothing is saved on the first row, because no month has been
                            ' accumulated yet.
                            Call subSaveSesshuData(strKonondo, intKonBef_kaisu, decKonBef_kansan_nin)
                        End If

                        ' Clearing must follow the save, because subSaveSesshuData reads the
                        ' hashtable amounts of the month that just ended.
                        Call pro_clsPrintFunc.subClearShnKsiValue(pri_ListShnKsi)
                        intKonBef_kaisu = 0
                        decKonBef_kansan_nin = 0
                        strKonondo = strKonondoNen

                    End If

                    '献立回数を数える
                    intKonBef_kaisu += 1
                    '予定人数・実績人数をセットする 
                    srtTargetShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo _
                                         , pro_timeKbn _
                                         , pro_shokushuKbn _
                                         , pri_srtCdtn.srtEda.intNo _
                                         , strKonondoTarget _
                                         , pri_srtCdtn.intKonKind)
                    ' Only the first returned element is used; an empty or missing result raises
                    ' an exception here, which the catch wraps.
                    decKonAft_kansan_nin = srtTargetShs(0).kan_nin
                    ' Converted persons are summed once per menu date, not once per food row.
                    decKonBef_kansan_nin += decKonAft_kansan_nin

                    strPreKonondo = strKonondoTarget
                End If


                ' Rows without the individual flag are always taken; flagged rows only when their
                ' number equals the base number from fncGetShnKsiInfo. Menu counting above has
                ' already happened, so a date whose rows are all skipped still counts as a menu.
                If dr.Item("個付フラグ") = False Or (dr.Item("個付フラグ") = True And Int32.Parse(dr.Item("個付番号")) = pri_intBaseKozukeNo) Then
                    '食品レコード作成
                    strFoodKey = fncCreateShnKey(dr)

                    ' 一人分量g is the row's per-person grams. With leftover adjustment on, it is
                    ' replaced by what fncGetZanshoku returns for it and the row's 残食率.
                    decHitsuryou = Decimal.Parse(dr.Item("一人分量g"))
                    '残食を考慮する場合
                    If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                        decHitsuryou = Decimal.Parse(pro_clsPrintFunc.fncGetZanshoku(Double.Parse(decHitsuryou), Decimal.Parse(dr.Item("残食率"))))
                    End If

                    '構成と戻し率・複合フラグを取得
                    intKousei = Int32.Parse(dr.Item("食品構成コード"))
                    Dim decModRatio As Decimal = Decimal.Parse(dr.Item("戻し率"))

                    Dim intFugoFlg As Integer = Int32.Parse(dr.Item("複合食品存在フラグ"))
                    ' Passes the amount, composition code, 戻し率 and compound flag to
                    ' subCalcSesshuRyou, which works on the current month's hashtable.
                    ' subSaveSesshuData later reads each entry's decTotal from it.
                    pro_clsPrintFunc.subCalcSesshuRyou(pri_ListShnKsi, strFoodKey, decHitsuryou, intKousei, decModRatio, intFugoFlg)
                End If

                ' When fncPrgrsBarCountUp returns False the method returns at once, so nothing
                ' more is saved or written.
                If fncPrgrsBarCountUp() = False Then Return
            Next

            '対象期間最終データセット
            If Not strPreKonondo = "" Then
                ' The loop saves a month only when the next one begins, so the final month is
                ' saved here. With no rows at all nothing is saved and every list stays empty.
                Call subSaveSesshuData(strKonondo, intKonBef_kaisu, decKonBef_kansan_nin)
            End If

            'データを出力する
            Call subOutputData()

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 対象期間内のデータを保存する
    ''' </summary>
    ''' <param name="prm_strKonYM">対象期間内の年月(YYYYMM)</param>
    ''' <param name="prm_intKonCnt">献立回数</param>
    ''' <param name="prm_decKansanNinSum">換算人数合計</param>
    ''' <remarks></remarks>
    Private Sub subSaveSesshuData(ByVal prm_strKonYM As String,
                                  ByVal prm_intKonCnt As Integer, ByVal prm_decKansanNinSum As Decimal)
        Try
            Dim decSesshuTotal() As Decimal
            ' A new array is made per month, because the list keeps this reference and later
            ' months must not overwrite it.
            ReDim decSesshuTotal(pri_intOutputCnt - 1)
            Dim intRow As Integer = 0

            'マスタ食品量
            For intLoopKsi As Integer = 0 To pri_intShnKsiAllCnt - 1
                ' Codes are walked in pri_intShnKsiCdList order and those in range are kept, so
                ' intRow gives the same code the same row every month. The number of codes in
                ' range must not exceed pri_intOutputCnt, or the array writes fail.
                Dim intKey As Integer = pri_intShnKsiCdList(intLoopKsi)
                If intKey >= pri_srtCdtn.srtShnKsiCd.intS And intKey <= pri_srtCdtn.srtShnKsiCd.intE Then
                    Dim srtShnKsiTarget As srtShnKsi
                    srtShnKsiTarget = pri_ListShnKsi(intKey)
                    ' Row structures (name, base amount) are captured only while no month has been
                    ' saved yet, that is, on the first call.
                    If pri_ListSessyuRyou.Count = 0 Then
                        pri_srtListShnKsi(intRow) = srtShnKsiTarget
                    End If

                    '摂取量セット
                    decSesshuTotal(intRow) = srtShnKsiTarget.decTotal
                    ' Also adds to the period total, so subSetListData does not have to sum the
                    ' months again. Example: 120 in April and 180 in May give a row total of 300.
                    pri_decListSesshuTotal(intRow) += srtShnKsiTarget.decTotal
                    intRow += 1
                End If
            Next


            ' Appended in the same order to all four lists, which keeps their indexes aligned.
            pri_ListSessyuRyou.Add(decSesshuTotal)
            pri_ListKonYM.Add(prm_strKonYM)
            pri_ListKonCnt.Add(prm_intKonCnt)
            pri_ListKansanNin.Add(prm_decKansanNinSum)
            pri_intAllKonCnt += prm_intKonCnt
        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' データの出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subOutputData()
        ' subSetListData advances pro_intRowCnt, and subSetListFooter places its row from that
        ' value, so the footer has to be written after the data rows.
        Try
            '********************
            'リストヘッダー部の出力
            '********************
            Call subSetListHeader()

            '****************************************
            'データ一覧
            '****************************************
            Call subSetListData()

            '****************************************
            '集計献立数・換算人数行の出力(１頁分)
            '****************************************
            Call subSetListFooter()

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 年月リストの出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetListHeader()
        Try
            Dim intExcel As Integer
            Dim intCount As Integer
            Dim intKonCnt As Integer
            Dim strTargetYM As String

            ' Columns follow pri_strListYM, so a month without menus still gets its own column.
            intExcel = c_list_col.month_start
            For Each strTargetYM In pri_strListYM
                intKonCnt = 0
                ' A month in the period but absent from the saved lists shows (0回).
                If pri_ListKonYM.Contains(strTargetYM) Then
                    intCount = pri_ListKonYM.IndexOf(strTargetYM)
                    intKonCnt = CInt(pri_ListKonCnt(intCount))
                End If
                ' Substring(4, 2) takes the month digits and Integer.Parse drops the leading zero.
                ' So 202404 gives 4月 on row 5, with its menu count on row 6.
                subDataItemSet(intExcel, c_list.row_start_header_m, Integer.Parse(strTargetYM.Substring(4, 2)) & "月")
                subDataItemSet(intExcel, c_list.row_start_header_m + 1, "(" & intKonCnt & "回)")
                intExcel += 1
            Next

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetListData()

        Try
            Dim intExcel As Integer
            Dim decValue As Decimal

            intExcel = c_list_col.sum_start

            ' One sheet row per output food, written at pro_intRowCnt, which is advanced after
            ' each row.
            For intCnt As Integer = 0 To pri_intOutputCnt - 1
                Dim srtShnKsiTarget As srtShnKsi
                srtShnKsiTarget = pri_srtListShnKsi(intCnt)

                '****************************************
                '食品名
                '****************************************
                'Excel行列指定
                intExcel = 1

                subDataItemSet(intExcel, pro_intRowCnt, srtShnKsiTarget.strNm)

                '****************************************
                '各献立摂取量
                '****************************************
                'Excel行列指定
                intExcel = 2
                ' The month column advances for every listed month. A month without saved data
                ' leaves its cell unwritten rather than writing zero.
                For Each strTargetYM As String In pri_strListYM
                    If pri_ListKonYM.Contains(strTargetYM) Then
                        Dim intCount As Integer = pri_ListKonYM.IndexOf(strTargetYM)
                        Dim decSesshuRyou() As Decimal
                        ' The monthly array and pri_srtListShnKsi share row indexes from
                        ' subSaveSesshuData, so intCnt selects the same food in both.
                        decSesshuRyou = pri_ListSessyuRyou(intCount)
                        decValue = decSesshuRyou(intCnt)
                        subDataItemSet(intExcel, pro_intRowCnt, decValue)
                    End If
                    intExcel += 1
                Next

                '****************************************
                '摂取量
                '****************************************
                'Excel行列指定
                intExcel = c_list_col.sum_start + 0
                Dim decSesshuTotal As Decimal = pri_decListSesshuTotal(intCnt)
                subDataItemSet(intExcel, pro_intRowCnt, decSesshuTotal)

                '****************************************
                '一人分使用量
                '****************************************
                'Excel行列指定
                intExcel = c_list_col.sum_start + 1
                ' The divisor is the menu count of the whole period, not the number of months.
                ' Example: a total of 300 over 4 menus gives 75.00. With no menus saved the
                ' divisor is 0, Decimal division throws, and the catch wraps the error.
                Dim decHitsuryou As Decimal = decSesshuTotal / pri_intAllKonCnt
                decValue = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitsuryou, 2)
                subDataItemSet(intExcel, pro_intRowCnt, decValue)

                '****************************************
                '基本食品量
                '****************************************
                decHitsuryou = decValue
                'Excel行列指定
                intExcel = c_list_col.sum_start + 2
                ' The rounded per-person value, not the raw quotient, is the basis for the ratio
                ' below.
                subDataItemSet(intExcel, pro_intRowCnt, srtShnKsiTarget.decBase)

                '****************************************
                '基準比
                '****************************************
                'Excel行列指定
                intExcel = c_list_col.sum_start + 3
                decValue = 0
                ' A base of zero or less leaves the ratio at 0 instead of dividing. Example:
                ' per-person 75.00 against a base of 50 gives 150.0 after rounding to one place.
                If srtShnKsiTarget.decBase > 0 Then
                    decValue = decHitsuryou / srtShnKsiTarget.decBase * 100
                End If
                decValue = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decValue, 1)
                subDataItemSet(intExcel, pro_intRowCnt, decValue)

                pro_intRowCnt += 1
            Next

        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 換算人数の出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetListFooter()
        Try
            Dim intExcel, intKansanNinRow As Integer
            Dim decKansan_nin_total As Decimal = 0
            Dim decKansan_nin_ave As Decimal = 0

            '終了行より手前にある場合は終了行にセット
            If pro_intRowCnt < 39 Then
                ' The footer goes on row 39 when the data rows end above it; otherwise it goes on
                ' the row right after the last data row.
                intKansanNinRow = 39
            Else
                intKansanNinRow = pro_intRowCnt
            End If

            '換算人数
            intExcel = c_list_col.shnksi_nm
            subCellAlignHzn(intExcel, intKansanNinRow, c_list_col.shnksi_nm, pro_intRowCnt, clsEnum.e_alm_hzn.center)
            subDataItemSet(intExcel, intKansanNinRow, "換　算　人")

            intExcel = c_list_col.month_start
            ' Same column walk as the header. Months without saved data leave blank cells and add
            ' nothing to the total.
            For Each strTargetYM As String In pri_strListYM
                If pri_ListKonYM.Contains(strTargetYM) Then
                    Dim intCount As Integer = pri_ListKonYM.IndexOf(strTargetYM)
                    Dim decKonYMKansan_nin As Decimal = pri_ListKansanNin(intCount)
                    subDataItemSet(intExcel, intKansanNinRow, decKonYMKansan_nin)

                    decKansan_nin_total += decKonYMKansan_nin
                End If
                intExcel += 1
            Next

            '換算人数 - 合計
            intExcel = c_list_col.sum_start
            subDataItemSet(intExcel, intKansanNinRow, decKansan_nin_total)

            '換算人数 - 平均人数
            intExcel = c_list_col.sum_start + 1
            ' The average divides by the period's menu count, not by the month count, so it is per
            ' menu. Example: 1,200 converted persons over 4 menus gives 300.00; a menu count of
            ' zero makes the division throw.
            decKansan_nin_ave = decKansan_nin_total / pri_intAllKonCnt
            decKansan_nin_ave = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKansan_nin_ave, 2)
            subDataItemSet(intExcel, intKansanNinRow, decKansan_nin_ave)


        Catch ex As clsShard.ThrowException
            'スタックトレース追加
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'スタックトレース追加
            Throw New clsShard.ThrowException(ex.Message, ex _
            , MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region
End Class
