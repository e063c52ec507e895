' Builds a printed list of each resident's monthly weight or height over twelve months, counted
' from the chosen start year-month, through the clsBasePrint hooks this class overrides.
' subSetCondition stores the facility, period, building, room, resident codes, print kind and
' output kind in pro_srtCdtn, which every later step reads. fncOvrInitBefore fills pri_hstYMtoIdx
' and pri_MeisaiHeaderitem, which give each of the twelve months a column number from 1 to 12.
' fncOvrGetDataTable and subOvrHeadItemSet both read those tables, so the conditions must be set
' and initialisation run first. fncOvrGetDataTable turns resident and measurement rows into one
' row per resident, with twelve weight and twelve height columns. subOvrDataSet writes either the
' weight set or the height set into sheet columns 5 to 16, adding rows and dashed page lines when
' more than 30 residents print.
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintSokuteiList
    Inherits clsBasePrint

    ''' <summary>
    ''' 印刷用関数クラス
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' 給食_給食フラグ＝有り
    ''' </summary>
    Const pri_KyusyokuFlg_Ari As Integer = 1
    ''' <summary>
    ''' 給食_給食フラグ＝無し
    ''' </summary>
    Const pri_KyusyokuFlg_Nashi As Integer = 0

    ''' <summary>
    ''' 印刷種別
    ''' </summary>
    Private pri_PrintKind() As String = {"体重(kg)", "身長(cm)"}

    ''' <summary>
    ''' Conditions for one print run, filled only by subSetCondition; as a Structure field its
    ''' numbers start at zero and its strings and array start as Nothing until that call.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' 入力された年月と列Indexのハッシュテーブル
    ''' </summary>
    Private pri_hstYMtoIdx As New Hashtable


    ''' <summary>
    ''' 明細見出し
    ''' </summary>
    Private pri_MeisaiHeaderitem(12) As String


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>詳細はMyBase参照</remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' 条件をセットする処理
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設No</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDateS">年月S</param>
    ''' <param name="prm_strDateE">年月E</param>
    ''' <param name="prm_intKojinCd">個人コード</param>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String,
                             ByVal prm_strDateS As String, ByVal prm_strDateE As String,
                             ByVal prm_intTouNo As Integer, ByVal prm_intHeyaNo As Integer, _
                             ByVal prm_intKojinCd() As Integer, ByVal prm_intPrintKind As Integer,
                             ByVal prm_eprintKind As clsEnum.e_print_kind)
        ' Values are stored as given, with no checks; strS and strE must be six-character yyyyMM
        ' text, because subSetHashTable parses their year and month and fncGetKojinSokutei
        ' compares them with the first six characters of 年月日.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intTouNo = prm_intTouNo
        pro_srtCdtn.intHeyaNo = prm_intHeyaNo
        pro_srtCdtn.intKojinCd = prm_intKojinCd
        pro_srtCdtn.intPrintKind = prm_intPrintKind
        pro_srtCdtn.eprintKind = prm_eprintKind

    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <returns>True:成功 false:失敗</returns>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Detail rows begin at sheet row 7, the same value as c_list.row_start_item.
            Call subSetRowStart(7)

            ' Must run before the data table and the headers are built, since both read the
            ' month-to-column table and the month captions filled here.
            Call subSetHashTable()

            Return True

        Catch ex As clsShard.ThrowException
            ' Adds this class and method to the exception's call path and rethrows; any other
            ' exception is wrapped in a ThrowException with the same details, the pattern every
            ' method here repeats.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Function


    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Dim dt As New DataTable
            Dim dtr As DataRow = Nothing
            Dim flg_TouHeya As Boolean = False
            Dim dt_Kojin As New DataTable
            Dim YMD_S As String
            Dim YMD_E As String

            ' The period is widened to whole days: start 202311 gives 20231101, and the end
            ' becomes the last day of the end month in yyyyMMdd form.
            YMD_S = pro_srtCdtn.srtDate.strS & "01"
            YMD_E = pro_clsDate.fncGetMonthLastDay(pro_srtCdtn.srtDate.strE, clsEnum.e_date_type.text, "yyyyMMdd")


            ' Only the first entry of the resident-code array is passed, so the array must hold at
            ' least one element.
            dt_Kojin = pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo, _
                                           YMD_S, False, True, True, -1, pro_srtCdtn.intKojinCd(0), "", "", 0, 0, 0, 0, 1, YMD_E, False, False)

            ' With no residents, the table is returned with no columns and no rows.
            If dt_Kojin.Rows.Count > 0 Then

                dt.Columns.Add("氏名", GetType(String))
                dt.Columns.Add("個人情報_個人ID", GetType(String))
                dt.Columns.Add("棟名", GetType(String))
                dt.Columns.Add("部屋名", GetType(String))


                Dim cnt_Kojin As Integer
                Dim cnt_Sokutei As Integer

                ' The suffixes 1 to 12 are positions in the period counted from the start month,
                ' as stored in pri_hstYMtoIdx, not calendar months.
                For n_M As Integer = 1 To 12
                    dt.Columns.Add("体重" & n_M.ToString, GetType(Decimal))
                    dt.Columns.Add("身長" & n_M.ToString, GetType(Decimal))
                Next

                For cnt_Kojin = 0 To dt_Kojin.Rows.Count - 1

                    Dim dt_Sokutei As New DataTable

                    ' A resident with no measurements in the period runs no inner loop and so gets
                    ' no row.
                    dt_Sokutei = fncGetKojinSokutei(dt_Kojin.Rows(cnt_Kojin)("施設番号"), _
                                            dt_Kojin.Rows(cnt_Kojin)("個人情報_個人コード"))

                    For cnt_Sokutei = 0 To dt_Sokutei.Rows.Count - 1

                        ' The first measurement row sets up the resident: it decides whether the
                        ' resident passes the building and room filter and, if so, creates a fresh
                        ' row.
                        If cnt_Sokutei = 0 Then

                            '現在の棟部屋を調べる
                            Dim int_Tou As Integer = 0
                            Dim int_Heya As Integer = 0
                            Dim str_TouNm As String = String.Empty
                            Dim str_HeyaNm As String = String.Empty
                            ' Building and room are looked up as of today, not for the measurement
                            ' period; with no current record, both numbers stay 0 and both names
                            ' stay empty.
                            Dim strYMD As String = Now.ToString("yyyyMMdd")
                            ' Integer.Parse throws if the code is not numeric text, and the
                            ' handler below wraps that error.
                            Dim intKojinCd As Integer = Integer.Parse(CStr(dt_Kojin.Rows(cnt_Kojin)("個人情報_個人コード")))

                            Using dt_genzai As DataTable = pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo, _
                                        strYMD, False, True, True, -1, intKojinCd, "", "", 0, 0, 0, 0, 1, "", False, False)

                                If dt_genzai.Rows.Count > 0 Then

                                    int_Tou = dt_genzai.Rows(0)("棟番号")
                                    int_Heya = dt_genzai.Rows(0)("部屋番号")
                                    str_TouNm = dt_genzai.Rows(0)("棟名")
                                    str_HeyaNm = dt_genzai.Rows(0)("部屋名")
                                End If
                            End Using

                            ' Reset for each resident so that the previous resident's result never
                            ' carries over.
                            flg_TouHeya = False

                            '画面で棟部屋が指定されているか
                            If pro_srtCdtn.intTouNo > 0 OrElse pro_srtCdtn.intHeyaNo > 0 Then

                                ' A resident passes when every given building and room matches.
                                ' With neither given, every resident passes.
                                flg_TouHeya = True
                                If pro_srtCdtn.intTouNo > 0 And int_Tou <> pro_srtCdtn.intTouNo Then
                                    flg_TouHeya = False
                                End If

                                If pro_srtCdtn.intHeyaNo > 0 And int_Heya <> pro_srtCdtn.intHeyaNo Then
                                    flg_TouHeya = False
                                End If
                            Else
                                flg_TouHeya = True
                            End If

                            If flg_TouHeya Then

                                ' dtr is shared across residents; a resident who fails the filter
                                ' leaves it holding the previous row, but flg_TouHeya stays False,
                                ' so nothing is written to it.
                                dtr = dt.NewRow

                                dtr("氏名") = dt_Kojin.Rows(cnt_Kojin)("氏名")
                                dtr("個人情報_個人ID") = dt_Kojin.Rows(cnt_Kojin)("個人情報_個人ID")
                                dtr("棟名") = str_TouNm
                                dtr("部屋名") = str_HeyaNm

                                For n_M As Integer = 1 To 12
                                    ' Zero marks a month with no measurement; subOvrDataSet prints
                                    ' only values above zero, so these cells stay blank.
                                    dtr("体重" & n_M.ToString) = 0R
                                    dtr("身長" & n_M.ToString) = 0R
                                Next

                            End If
                        End If

                        If flg_TouHeya Then
                            ' The first six characters of 年月日 give yyyyMM, e.g. 20240115 gives
                            ' 202401, and pri_hstYMtoIdx turns that into a column number; every
                            ' month in the period must be one of the twelve keys built from the
                            ' start month.
                            Dim strYM_now As String = dt_Sokutei.Rows(cnt_Sokutei)("年月日").ToString.Substring(0, 6)

                            ' Several measurements in the same month write the same cells, so the
                            ' last one read stays; which one that is depends on the row order
                            ' fncGetKojinSokutei returns.
                            dtr("体重" & pri_hstYMtoIdx(strYM_now).ToString) = CDec(dt_Sokutei.Rows(cnt_Sokutei)("体重"))
                            dtr("身長" & pri_hstYMtoIdx(strYM_now).ToString) = CDec(dt_Sokutei.Rows(cnt_Sokutei)("身長"))

                            ' The row is added once, after the resident's last measurement, so
                            ' each resident who passes the filter gives exactly one row.
                            If cnt_Sokutei = dt_Sokutei.Rows.Count - 1 Then
                                dt.Rows.Add(dtr)
                            End If

                        End If
                    Next

                Next

            End If


            Return dt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Function

    ''' <summary>
    ''' 見出し項目をセットする。
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            '見出し項目を全てセットする。

            '列番号の初期設定
            Dim col As Integer = clsHPrintSokuteiList.c_header_col.shisetsu + 1
            ' wrk_idx starts at 4 and is raised before each use, so the month captions go to 5 to
            ' 16, matching the data columns in subOvrDataSet.
            Dim wrk_idx As Integer = c_list.col_start_item_sokutei - 1

            ' col starts at 2 (shisetsu + 1) and is passed as the second argument: 2 for the title
            ' and facility, 3 for the period, print kind and print date, and 5 for the month
            ' captions; the seal area uses col - 1, which is 1.
            subHeadItemSetTitle(c_header_col.title, col, "")
            subHeadItemSetOuin_S(c_header_col.ouin, col - 1, c_header_col.ouin_offset_x, 0)

            '施設名
            subHeadItemSetItem(c_header_col.shisetsu, col, pro_srtCdtn.srtShisetsu.strNm, False)

            col = col + 1
            '対象期間(年月)
            Dim text_nengetu As String
            ' Both ends of the period come from fncGetYmdJp and are joined with a wave dash.
            text_nengetu = String.Format("{0} ～ {1}", pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True), pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, False, True))

            subHeadItemSetItem(c_header_col.date_YM, col, text_nengetu, False)

            ' intPrintKind indexes pri_PrintKind directly: 0 gives the weight caption and 1 the
            ' height caption, while any other value throws an IndexOutOfRangeException, which is
            ' wrapped below.
            subHeadItemSetItem(c_header_col.print_kind, col, pri_PrintKind(pro_srtCdtn.intPrintKind), False)
            subHeadItemSetPrintDate(c_header_col.print_date, col)

            col = col + 2

            For i As Integer = 1 To 12
                wrk_idx = wrk_idx + 1
                ' Index 0 of pri_MeisaiHeaderitem is never filled; indexes 1 to 12 hold the
                ' captions set in subSetHashTable.
                subHeadItemSetItem(wrk_idx, col, pri_MeisaiHeaderitem(i), False)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 印刷項目を設定
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try

            Dim col As Integer = 0
            Dim int_Page As Integer = 0
            Dim dbl_wk As Double = 0
            Dim sng_ptn As Integer = 0

            ' The template is extended first, so a row exists for every resident before any cell
            ' is written.
            Call subPageFormat(prm_dt.Rows.Count)

            For syutuReki_cnt As Integer = 0 To prm_dt.Rows.Count - 1

                ' Each row has a fixed layout: column 1 name, 2 ID, 3 building, 4 room, then 5 to
                ' 16 for the twelve months.
                col = 1

                '氏名
                subDataItemSet(col, pro_intRowCnt, prm_dt.Rows(syutuReki_cnt)("氏名").ToString, False, , )
                col = col + 1
                '個人情報_個人ID
                subDataItemSet(col, pro_intRowCnt, prm_dt.Rows(syutuReki_cnt)("個人情報_個人ID").ToString, False, , )
                col = col + 1
                subDataItemSet(col, pro_intRowCnt, prm_dt.Rows(syutuReki_cnt)("棟名").ToString, False, , )
                col = col + 1
                subDataItemSet(col, pro_intRowCnt, prm_dt.Rows(syutuReki_cnt)("部屋名").ToString, False, , )

                For i As Integer = 1 To 12

                    ' A print kind of 0 (taijyu) prints weights; any other value prints heights.
                    If pro_srtCdtn.intPrintKind = c_Print_Kind.taijyu Then

                        dbl_wk = CDbl(prm_dt.Rows(syutuReki_cnt)("体重" & i.ToString))

                    Else

                        dbl_wk = CDbl(prm_dt.Rows(syutuReki_cnt)("身長" & i.ToString))

                    End If

                    col = col + 1

                    ' Only positive values are printed, so the zeros placed for months without a
                    ' measurement appear blank.
                    If dbl_wk > 0 Then
                        subDataItemSet(col, pro_intRowCnt, dbl_wk)
                    End If


                Next

                pro_intRowCnt = pro_intRowCnt + 1

                ' int_Page counts the resident rows printed; the page count below is worked out
                ' from it.
                int_Page = int_Page + 1

                ' A False result ends printing early, and the page lines below are then skipped.
                If Not (fncPrgrsBarCountUp()) Then
                    Exit Sub
                End If

            Next

            ' With 45 rows, 45 \ 30 = 1, so this block runs; the 15 left over raise the page count
            ' to 2, less 1 gives 1, int_Page becomes 31, and one dashed line is drawn at row 36.
            ' With exactly 30 rows the count ends at 0, so subNewPageLine still runs but no line
            ' is drawn.
            If int_Page \ c_list.row_max >= 1 Then
                '２ページ目以降の最終行の余白とページ毎の罫線
                Dim int_pages As Double
                Dim int_Jyoyo As Double
                Dim int_loop As Integer
                int_pages = int_Page \ c_list.row_max
                int_Jyoyo = int_Page Mod c_list.row_max
                If int_Jyoyo > 0 Then
                    int_pages = int_pages + 1
                End If
                int_pages = int_pages - 1

                int_Page = CInt(int_pages * c_list.row_max) + 1
                Call subNewPageLine(6, c_list.col_Max, c_list.row_max, int_Page, 0, False)

                For int_loop = 1 To int_pages

                    ' Line rows differ by output: preview uses multiples of 36 (36, 72, ...),
                    ' while other output uses 36 and then steps of 30 (36, 66, ...).
                    If pro_srtCdtn.eprintKind = clsEnum.e_print_kind.preview Then
                        sng_ptn = int_loop * c_list.row_max_all
                    Else
                        sng_ptn = c_list.row_max_all + c_list.row_max * (int_loop - 1)
                    End If

                    Call subSetLineBottom(c_header_col.shisetsu, c_list.col_Max, sng_ptn, BorderStyle.Dash, xlColor.xlBlack, False)

                Next int_loop

            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' 測定記録用のハッシュテーブルをセット
    ''' </summary>
    Private Sub subSetHashTable()
        Try


            ' strS must have a numeric four-digit year and a two-digit month, or Substring or
            ' Parse throws and the error is wrapped.
            Dim YY As Integer = Integer.Parse(pro_srtCdtn.srtDate.strS.Substring(0, 4))
            Dim MM As Integer = Integer.Parse(pro_srtCdtn.srtDate.strS.Substring(4, 2))
            Dim wrk_hash As String
            For i As Integer = 1 To 12
                ' Keys are yyyyMM with a two-digit month, matching the text taken from 年月日; e.g.
                ' start 202311 gives 202311→1, 202312→2, 202401→3 and so on up to 202410→12, with
                ' the captions 11月, 12月, 1月 and so on.
                wrk_hash = YY.ToString & MM.ToString("0#")
                ' Setting by key replaces any existing entry for the same month instead of
                ' throwing, as Add would.
                pri_hstYMtoIdx(wrk_hash) = i
                pri_MeisaiHeaderitem(i) = String.Format("{0}月", MM.ToString)

                MM = MM + 1
                ' Rolls December over to January of the next year.
                If MM = 13 Then
                    MM = 1
                    YY = YY + 1
                End If
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 選択された期間内の測定データを取得
    ''' </summary>
    ''' <param name="prm_intShisetuNo">施設No</param>
    ''' <param name="prm_intKojinCd">個人コード</param>
    ''' <returns>変換後の表データ</returns>
    Private Function fncGetKojinSokutei(ByVal prm_intShisetuNo As Integer, _
                                        ByVal prm_intKojinCd As Integer) As DataTable



        Dim RtDt As New DataTable

        Try

            'p_Print136
            '測定データを行毎に取得（今のところは体重・身長のみ）

            Dim strWhere As String = ""

            ' Filters on facility and resident, and on the yyyyMM part of 年月日 between the start
            ' and end months, compared as text; single quotes in the dates are doubled so that
            ' they stay inside the SQL literals.
            strWhere = "A.施設番号 = {0} AND A.個人コード = {1} "
            strWhere = String.Format(strWhere, prm_intShisetuNo, prm_intKojinCd.ToString)
            strWhere = strWhere & " AND "
            strWhere = strWhere & "SUBSTRING(年月日, 1, 6) BETWEEN '{0}' AND '{1}' "
            strWhere = String.Format(strWhere, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"))
            ' The rows returned must carry 年月日, 体重 and 身長, which fncOvrGetDataTable reads.
            RtDt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print136, "", _
                                           strWhere, "", "", "", 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        Return RtDt

    End Function

    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        Dim cntRow As Long

        Try


            ' The template holds 30 detail rows (row_max), so no rows are added for 30 residents
            ' or fewer.
            If prm_RowCnt <= c_list.row_max Then

                Exit Sub

            End If


            ' One copied row is inserted for each resident beyond 30; e.g. 45 residents run the
            ' loop from 31 to 45 and add 15 rows.
            For cntRow = 31 To prm_RowCnt
                Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


#Region "列挙体"

    Private Enum c_Print_Kind
        taijyu
        shinchou
    End Enum

    ''' <summary>
    ''' Several members share a value (shisetsu and date_YM are both 1); VB allows this, and each
    ''' member is used as a number passed to the header and line helpers.
    ''' </summary>
    Private Enum c_header_col
        title = 4
        shisetsu = 1        '施設名
        date_YM = 1         '期間
        print_kind = 3      '印刷タイトル
        print_date = 16     '印刷日時
        ouin = 13           '押印欄
        ouin_offset_x = 5

    End Enum


    ''' <summary>
    ''' row_max is the number of rows per page, used for paging and row insertion; row_max_all is
    ''' the row of the first dashed page line and the step between lines in preview; col_Max 16 is
    ''' the 4 text columns plus the 12 month columns.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 2                '行開始行インデックス
        row_start_header_meisai = 5
        row_start_item = 7                  '行開始行インデックス
        row_max = 30                        'アイテムの行最大数
        row_max_all = 36                        'アイテムの行最大数
        col_start_item = 1                  '見出し＆アイテムの開始列インデックス
        col_start_item_sokutei = 5
        col_Max = 16                        '１ページあたりの最大列数
    End Enum

#End Region

#Region "構造体"

    ''' <summary>
    ''' 条件をセットする
    ''' </summary>
    Protected Structure srtCdtn


        ''' <summary>
        ''' 施設　[.intNo]　[.strNm]
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No

        ''' <summary>
        ''' 測定期間　[.strS] [.strE]
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt

        ''' <summary>
        ''' 棟
        ''' </summary>
        Dim intTouNo As Integer

        ''' <summary>
        ''' 部屋
        ''' </summary>
        Dim intHeyaNo As Integer

        ''' <summary>
        ''' 対象個人
        ''' </summary>
        Dim intKojinCd() As Integer


        ''' <summary>
        ''' 印刷種別 0:体重 1:身長
        ''' </summary>
        Dim intPrintKind As Integer

        ''' <summary>
        ''' Compared with e_print_kind.preview in subOvrDataSet to choose the rows where the dashed
        ''' page lines go.
        ''' </summary>
        Dim eprintKind As clsEnum.e_print_kind

    End Structure

#End Region

End Class
