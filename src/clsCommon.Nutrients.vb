' Sums nutrient values for planned or actual daily menus, draft menus and food-group reports,
' reads the reference values, and provides a few small lookup helpers. Each summing function
' builds a nutrient SELECT fragment with clsDbMain.fncGetEiyokaSelectSql and a WHERE string, and
' passes both to fncGetTblData with a tab-joined pair of dish and food table names. It then walks
' the returned rows, passes each 栄養価<no> column through fncHasuShori using that nutrient's
' deci_keta, and adds the result into an array indexed like prm_eiyoka_inf. The optional ByRef
' prm_hitoriBunG receives the per-person gram total. Option Strict Off lets DataRow objects be
' assigned straight to Decimal, Double and String throughout.
Option Strict Off

Partial Public Class clsCommon
#Region "部分クラス clsCommon で使用している宣言等"
#End Region
#Region "栄養価集計処理（全体）"
#Region "実績データ"
    ''' <summary>
    ''' 食事献立（実績）の選択項目別の栄養価を取得する処理
    ''' </summary>
    ''' <param name="prm_eiyoka_inf">栄養価情報配列</param>
    ''' <param name="prm_schoolNo">施設番号</param>
    ''' <param name="prm_timeKbn">時間区分</param>
    ''' <param name="prm_shokushuKbn">食種区分</param>
    ''' <param name="prm_edaNo">献立枝番</param>
    ''' <param name="prm_konday">献立日</param>
    ''' <param name="prm_ryoriNo">料理番号</param>
    ''' <param name="prm_sys_netu_umu">給食区分設定フラグ「熱損」</param>
    ''' <param name="prm_hitoriBunG">呼び出し元で使用する(存在すれば)項目の１つとして一人分量のg数</param>
    ''' <param name="prm_konkind">献立種別 引数にて指定の場合「実績」扱い</param>
    ''' <param name="prm_Zanshoku_flg">残食率を考慮の有無</param>
    ''' <returns>食事献立（実績）のnutrition elementを構成する栄養要素の合計値</returns>
    ''' <remarks>「予定」献立扱い用としても使用</remarks>
    ''' <history>
    ''' 20130507        作成
    ''' </history>
    Public Function fncGetKonEiyoka(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_schoolNo As Integer _
                                    , ByVal prm_timeKbn As Integer, ByVal prm_shokushuKbn As Integer, ByVal prm_edaNo As Integer _
                                    , ByVal prm_konday As String, Optional ByVal prm_ryoriNo As Integer = -1 _
                                    , Optional ByVal prm_sys_netu_umu As Boolean = False, Optional ByRef prm_hitoriBunG As Double = 0 _
                                    , Optional ByRef prm_konkind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                                    , Optional ByVal prm_Zanshoku_flg As clsEnum.e_zanshoku = clsEnum.e_zanshoku.no, Optional ByVal prm_strTblNm_Pre As String = "") As Double()
        Dim work As New clsDbMain '独自instance作成
        Dim e_data_Kbn As clsEnum.e_data_kind
        Dim H As Integer = 0
        Dim values() As Double
        Dim eiyoka_sql As String = ""
        Dim work_sql As String = ""
        Dim where_sql As String = ""
        Dim tuika_sql As String = ""

        '食事献立（実績　栄養価）を選択
        Dim dt_konRyo As DataTable

        ' Only jisseki reads the actual tables (k_jsk2) and can apply leftover rates. Every other
        ' kind falls to the planned branch. In both branches the heat-loss column name is handed
        ' to the SELECT builder.
        If prm_konkind = clsEnum.e_kon_kind.jisseki Then
            '実績：食事献立料理(実績)・食事献立食品(実績)から栄養価を配列に取得
            e_data_Kbn = clsEnum.e_data_kind.k_jsk2
            '熱損が対象になっている場合（フラグがTrueの場合）使用式に残食率が指定された場合、式を変更
            '残食考慮＝引数prm_Zanshoku_flgがTRUE
            tuika_sql = "熱損耗フラグ"
            ' With leftovers considered, each food's quantity is reduced by its leftover rate
            ' before nutrients are computed. For example, 一人分量g1 = 80 and 残食率 = 25 give ROUND(80 -
            ' 80*25*0.01, 2) = 60.
            If prm_Zanshoku_flg = clsEnum.e_zanshoku.yes Then
                '残食率考慮
                '（一人分量g1 - (一人分量g1 * 残食率 * 0.01)）
                work_sql = "ROUND(一人分量g1 - (一人分量g1 * 残食率 * 0.01),2) "

            Else
                '残食率無視＝一人分量g1そのもの
                work_sql = "一人分量g1"
            End If
        Else
            '予定：食事献立料理(予定)・食事献立食品(予定)から栄養価を配列に取得
            e_data_Kbn = clsEnum.e_data_kind.k_kon2
            '20160425 熱損耗考慮を追加
            tuika_sql = "熱損耗フラグ"
            ' Planned menus always use the raw quantity, so prm_Zanshoku_flg has no effect here.
            work_sql = "一人分量g1"
        End If

        '栄養価情報配列から設定されている栄養価だけ、集計用SQL作成
        If Not IsNothing(prm_eiyoka_inf) Then
            ' H fixes both the size of the result array and how many 栄養価 columns each row is read
            ' for. With no nutrient list, H stays 0 and the result is an empty array.
            H = prm_eiyoka_inf.Length
            '集計SQL作成の際、食品指定されている栄養価に対しセンター配布食品ならば別量計算値を返すような仕組と変更 Start 2015/05/28
            eiyoka_sql = work.fncGetEiyokaSelectSql(prm_eiyoka_inf, work_sql, tuika_sql, prm_sys_netu_umu, True)
            'センター配布食品ならば別量計算値を返すような仕組と変更 End 2015/05/28
        End If

        '（一人分量g1 - (一人分量g1 * 残食率 * 0.01))の値をg1として扱うか
        eiyoka_sql = eiyoka_sql & ",SUM(" & work_sql & ") [一人分量g] "

        'int配列大きさ分、FOR NEXTでSUMしたい   
        ReDim values(H - 1)
        '呼び出し元引数に一人分量（合計）算出用のバッファが指定されていれば0で初期化
        If Not IsNothing(prm_hitoriBunG) Then
            ' prm_hitoriBunG is a Double, so IsNothing is False for it and the caller's buffer is
            ' always reset before rows are added.
            prm_hitoriBunG = 0
        End If
        'SQL
        where_sql = "T_献立{5}料理.施設番号 = {0} " & Environment.NewLine
        ' {5} is a table-name fragment from pri_strKonKind, so the same WHERE text serves both the
        ' planned and actual dish tables.
        where_sql = where_sql & "AND T_献立{5}料理.時間区分 = {1} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立{5}料理.食種区分 = {2} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立{5}料理.献立枝番 = {3} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立{5}料理.献立日 = '{4}' " & Environment.NewLine
        ' The date is quoted, so single quotes in it are doubled. The numeric keys are inserted as
        ' formatted integers.
        where_sql = String.Format(where_sql, prm_schoolNo, prm_timeKbn, prm_shokushuKbn, prm_edaNo, Replace(prm_konday, "'", "''"), pri_strKonKind(prm_konkind))
        ' Only a positive dish number narrows the query. The default -1, or 0, totals every dish
        ' of the meal.
        If prm_ryoriNo > 0 Then
            where_sql = where_sql & "AND T_献立{1}料理.料理番号 = {0} " & Environment.NewLine
            ' This second Format runs after the first has consumed its placeholders, so {0} and
            ' {1} here refer only to the dish number and the table fragment.
            where_sql = String.Format(where_sql, prm_ryoriNo, pri_strKonKind(prm_konkind))
        End If
        '<tuneup>
        dt_konRyo = work.fncGetTblData(e_data_Kbn, eiyoka_sql, where_sql, prm_strTblNm_Pre & "T_献立" & _
                                       pri_strKonKind(prm_konkind) & "料理" & vbTab & prm_strTblNm_Pre & "T_献立" & pri_strKonKind(prm_konkind) & "食品")
        ' The Finally disposes the table even if a column is missing or a conversion in the loop
        ' throws.
        Try
            Dim row_Cnt As Integer = 0
            '食事献立<実績>（料理、食品)は、料理枝番毎に並んだ場で取得できる（栄養要素単位にSUMする）
            For row_Cnt = 0 To dt_konRyo.Rows.Count - 1
                '序盤に指定された一人分量（合計量）の算出（もしデータがあれば）
                If Not IsNothing(prm_hitoriBunG) Then
                    ' Rows may be one per dish. The gram total is therefore accumulated across all
                    ' rows, not taken from a single row.
                    prm_hitoriBunG += dt_konRyo.Rows(row_Cnt)("一人分量g")
                End If
                'それぞれの栄養価値の総計を求める
                Dim idx As Integer
                Dim deciKeta As Integer
                Dim decVal As Decimal
                For idx = 0 To H - 1
                    ' Each row's value is processed with its own digit count before being added.
                    ' The result is a sum of per-row processed values, not a processed sum.
                    deciKeta = prm_eiyoka_inf(idx).deci_keta
                    decVal = dt_konRyo.Rows(row_Cnt)("栄養価" & prm_eiyoka_inf(idx).no.ToString)
                    values(idx) += Double.Parse(fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal, deciKeta))
                Next
            Next
        Finally
            If Not IsNothing(dt_konRyo) Then
                dt_konRyo.Dispose()
            End If
        End Try
        '
        Return values
        '</tuneup>

    End Function
#End Region
#Region "原案データ"
    ''' <summary>
    ''' Draft-menu version of fncGetKonEiyoka. It is keyed by draft number, month and menu number,
    ''' never applies leftover rates, and also passes the portion number and conversion factor to
    ''' the query.
    ''' </summary>
    Public Function fncGetGenEiyoka(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka _
                                     , ByVal prm_genNo As Integer, ByVal prm_konMonth As String, ByVal prm_timeKbn As Integer _
                                     , ByVal prm_shokushuKbn As Integer, ByVal prm_edaNo As Integer, ByVal prm_konNo As Integer _
                                     , Optional ByVal prm_ryoriNo As Integer = -1, Optional ByVal prm_sys_netu_umu As Boolean = False _
                                     , Optional ByRef prm_hitoriBunG As Double = 0 _
                                     , Optional ByVal prm_strTblNm_Pre As String = "" _
                                     , Optional ByVal prm_kozukeNo As Integer = 0 _
                                     , Optional ByVal prm_kanzan As Double = 1) As Double()
        Dim work As New clsDbMain '独自instance作成
        Dim H As Integer = 0
        Dim values() As Double
        Dim eiyoka_sql As String = ""
        Dim where_sql As String = ""
        '食事献立（予定　栄養価）を選択
        Dim dt_kon As DataTable
        Dim dt_ryo As DataTable
        Dim kozuke_no As Integer = 0

        ' A portion number of 0 means using the 個付番号 from the first row of the base portion table.
        ' An empty table makes Rows(0) throw after the Finally has disposed it.
        If prm_kozukeNo = 0 Then
            dt_ryo = work.fncGetTblData(clsEnum.e_data_kind.m_koduke_base)
            Try
                kozuke_no = dt_ryo.Rows(0)("個付番号")
            Finally
                If Not IsNothing(dt_ryo) Then
                    dt_ryo.Dispose()
                End If
            End Try
        Else
            kozuke_no = prm_kozukeNo
        End If

        '栄養価情報配列から設定されている栄養価だけ、集計用SQL作成
        If Not IsNothing(prm_eiyoka_inf) Then
            H = prm_eiyoka_inf.Length
            ' Draft data always uses the raw per-person quantity together with the heat-loss
            ' column.
            eiyoka_sql = work.fncGetEiyokaSelectSql(prm_eiyoka_inf, "一人分量g1", "熱損耗フラグ", prm_sys_netu_umu, True)
        End If

        eiyoka_sql = eiyoka_sql & ",SUM(一人分量g1) [一人分量g] "

        'int配列大きさ分、FOR NEXTでSUMしたい   
        ReDim values(H - 1)
        '呼び出し元引数に一人分量（合計）算出用のバッファが指定されていれば0で初期化
        If Not IsNothing(prm_hitoriBunG) Then
            ' As in the other sums, the ByRef gram buffer is always zeroed here, so values passed
            ' in are discarded.
            prm_hitoriBunG = 0
        End If
        'SQL
        '20130728 食事献立料理（原案）の共通キーチェックを後ろに移し変更
        where_sql = "T_献立基本料理.献立原案番号 =  {0} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立基本料理.献立年月 = '{1}' " & Environment.NewLine
        where_sql = where_sql & "AND T_献立基本料理.時間区分 = {2} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立基本料理.食種区分 = {3} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立基本料理.献立枝番 = {4} " & Environment.NewLine
        where_sql = where_sql & "AND T_献立基本料理.献立番号 = {5} " & Environment.NewLine
        ' Only the month is quoted text and has its quotes doubled. The five other keys are
        ' integers.
        where_sql = String.Format(where_sql, prm_genNo, Replace(prm_konMonth, "'", "''"), prm_timeKbn, prm_shokushuKbn, prm_edaNo, prm_konNo)
        If prm_ryoriNo > 0 Then
            where_sql = where_sql & "AND T_献立基本料理.料理番号 = {0} " & Environment.NewLine
            ' The dish filter is appended after the first Format, so its {0} cannot clash with the
            ' earlier placeholders.
            where_sql = String.Format(where_sql, prm_ryoriNo)
        End If

        '<tuneup>
        dt_kon = work.fncGetTblData(clsEnum.e_data_kind.k_gen2, eiyoka_sql, where_sql, _
                                    prm_strTblNm_Pre & "T_献立基本料理" & vbTab & _
                                    prm_strTblNm_Pre & "T_献立基本食品", _
                                    kozuke_no & vbTab & prm_kanzan)

        ' The portion number and prm_kanzan travel to fncGetTblData as one tab-joined string in
        ' its fifth argument. The rows read here already reflect whatever that call does with
        ' them.
        Try
            Dim row_Cnt As Integer = 0
            For row_Cnt = 0 To dt_kon.Rows.Count - 1
                '序盤に指定された一人分量（合計量）の算出（もしデータがあれば）
                If Not IsNothing(prm_hitoriBunG) Then
                    ' The gram total accumulates over all returned rows, matching the planned and
                    ' actual version.
                    prm_hitoriBunG += dt_kon.Rows(row_Cnt)("一人分量g")
                End If
                'それぞれの栄養価値の総計を求める
                Dim idx As Integer
                Dim deciKeta As Integer
                Dim decVal As Decimal
                For idx = 0 To H - 1
                    deciKeta = prm_eiyoka_inf(idx).deci_keta
                    decVal = dt_kon.Rows(row_Cnt)("栄養価" & prm_eiyoka_inf(idx).no.ToString)
                    values(idx) += Double.Parse(fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal, deciKeta))
                Next
            Next
        Finally
            If Not IsNothing(dt_kon) Then
                dt_kon.Dispose()
            End If
        End Try
        '
        Return values
        '</tuneup>

    End Function

#End Region
#Region "食品群別集計"
    ''' <summary>
    ''' Food-group report sum for planned or actual menus. It differs from fncGetKonEiyoka in three
    ''' ways: it uses the print data kinds, it accepts a whole month as well as a single day, and it
    ''' can span all meal times. It does not return a gram total.
    ''' </summary>
    Public Function fncGetKokuruiEiyoka(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_schoolNo As Integer _
                                    , ByVal prm_timeKbn As Integer, ByVal prm_shokushuKbn As Integer, ByVal prm_edaNo As Integer _
                                    , ByVal prm_konday As String, Optional ByVal prm_ryoriNo As Integer = -1 _
                                    , Optional ByVal prm_sys_netu_umu As Boolean = False _
                                    , Optional ByRef prm_konkind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                                    , Optional ByVal prm_Zanshoku_flg As clsEnum.e_zanshoku = clsEnum.e_zanshoku.no) As Double()

        Dim work As New clsDbMain '独自instance作成
        Dim e_data_Kbn As clsEnum.e_data_kind
        Dim count As Integer = 0
        Dim values() As Double
        Dim work_sql As String = ""
        '<tune-up>
        Dim eiyoka_sql As String = ""
        '</tune-up>
        Dim tbl_name As String = ""
        Dim tbl_name_shokuhin As String = ""
        Dim where_sql As String = ""
        Dim konday_from As clsDate
        Dim konday_to As String
        Dim konday_from2 As String
        Dim dt_konRyo As DataTable



        ' Table names are spelled out here rather than built with pri_strKonKind, because they are
        ' also used as column prefixes in the WHERE text.
        If prm_konkind = clsEnum.e_kon_kind.jisseki Then
            '実績：食事献立料理(実績)・食事献立食品(実績)から栄養価を配列に取得
            e_data_Kbn = clsEnum.e_data_kind.p_Print5_jsk
            tbl_name = "T_献立実績料理"
            tbl_name_shokuhin = "T_献立実績食品"
            '残食考慮＝引数prm_Zanshoku_flgがTRUE
            If prm_Zanshoku_flg = clsEnum.e_zanshoku.yes Then
                '残食率考慮
                '（一人分量g1 - (一人分量g1 * 残食率 * 0.01)）
                work_sql = "ROUND(一人分量g1 - (一人分量g1 * 残食率 * 0.01),2) "
            Else
                '残食率無視＝一人分量g1そのもの
                work_sql = "一人分量g1"
            End If
        Else
            '予定：食事献立料理(予定)・食事献立食品(予定)から栄養価を配列に取得
            e_data_Kbn = clsEnum.e_data_kind.p_Print5_yti
            tbl_name = "T_献立予定料理"
            tbl_name_shokuhin = "T_献立予定食品"
            ' Planned data ignores leftover rates even when prm_Zanshoku_flg is yes.
            work_sql = "一人分量g1"
        End If

        '栄養価情報配列から設定されている栄養価だけ、集計用SQL作成
        If Not IsNothing(prm_eiyoka_inf) Then
            '<tune-up>
            '20160425 熱損耗考慮を追加
            count = prm_eiyoka_inf.Length
            ' Heat loss is applied the same way for both kinds. The leftover choice only changes
            ' work_sql.
            eiyoka_sql = work.fncGetEiyokaSelectSql(prm_eiyoka_inf, work_sql, "熱損耗フラグ", prm_sys_netu_umu, True)
            '</tune-up>
        End If

        'int配列大きさ分、FOR NEXTでSUMしたい   
        ReDim values(count - 1)

        'SQL
        where_sql = tbl_name & ".施設番号 = {0} " & Environment.NewLine
        ' A time code of 0 selects every meal time above 0 instead of one. For example, 0 yields
        ' "時間区分 > 0". The unused {1} argument is then simply ignored by Format.
        where_sql = where_sql & "AND " & tbl_name & ".時間区分 " & _
                                If(prm_timeKbn = 0, "> 0 ", "= {1} ") & Environment.NewLine
        where_sql = where_sql & "AND " & tbl_name & ".食種区分 = {2} " & Environment.NewLine
        where_sql = where_sql & "AND " & tbl_name & ".献立枝番 = {3} " & Environment.NewLine
        ' This Format runs before any date text is added, so the later {0} and {1} for dates and
        ' dish are still free.
        where_sql = String.Format(where_sql, prm_schoolNo, prm_timeKbn, prm_shokushuKbn, prm_edaNo)

        '２）（prm_konday）（"YYYYMMDD","YYYYMM",)の献立日データを抽出
        '<readPoint No.1 食品群別集計処理（予定）wari>
        Select Case prm_konday.Length - 6
            ' An 8-character yyyyMMdd value (length - 6 = 2) filters on that single day.
            Case 2
                '対象日性のデータを抽出
                where_sql = where_sql & "AND " & tbl_name & ".献立日 = '{0}' " & Environment.NewLine
                where_sql = String.Format(where_sql, Replace(prm_konday, "'", "''"))
            ' A 6-character yyyyMM value filters the whole month. Any other length adds no date
            ' condition at all.
            Case 0
                '対象月のデータを抽出（prm_konday.Length = 6)　'"YYYYMM"
                konday_from = New clsDate()
                ' The month start is the month text with "01" appended, giving yyyyMM01.
                konday_from2 = Replace(prm_konday, "'", "''") & "01"
                ' The month end comes back as yyyyMMdd text, so the inclusive BETWEEN covers day
                ' 01 through the last day as plain string comparison.
                konday_to = konday_from.fncGetMonthLastDay(prm_konday, clsEnum.e_date_type.text, "yyyyMMdd")

                where_sql = where_sql & "AND " & tbl_name & ".献立日 BETWEEN '{0}' AND '{1}'" & Environment.NewLine

                where_sql = String.Format(where_sql, konday_from2, konday_to)
        End Select
        If prm_ryoriNo > 0 Then
            where_sql = where_sql & "AND " & tbl_name & ".料理番号 = {0} " & Environment.NewLine
            ' Like the other sums, a dish number of 0 or less leaves all dishes in.
            where_sql = String.Format(where_sql, prm_ryoriNo)
        End If
        '（予定・実績）集計データを取得
        '<tuneup>
        dt_konRyo = work.fncGetTblData(e_data_Kbn, eiyoka_sql, where_sql, tbl_name & vbTab & tbl_name_shokuhin)
        Try
            Dim row_Cnt As Integer = 0
            ' All returned rows are added into one array. Any grouping the query does is collapsed
            ' into a single total per nutrient.
            For row_Cnt = 0 To dt_konRyo.Rows.Count - 1
                'prm_eiyoka_info配列の順番に沿ってデータが取得できるようSQLがなされている
                Dim idx As Integer
                Dim deciKeta As Integer
                Dim decVal As Decimal
                For idx = 0 To count - 1
                    deciKeta = prm_eiyoka_inf(idx).deci_keta
                    decVal = dt_konRyo.Rows(row_Cnt)("栄養価" & prm_eiyoka_inf(idx).no.ToString())
                    values(idx) += Double.Parse(fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal, deciKeta))
                Next
            Next
        Finally
            If Not IsNothing(dt_konRyo) Then
                dt_konRyo.Dispose()
            End If
        End Try

        Return values
        '</tune-up>

    End Function
#End Region
#Region "基準値集計"

    ''' <summary>
    ''' Reads reference values by facility number (type 1 of fncGetKijunData).
    ''' </summary>
    Public Function fncGetKijun(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_sisetu_no As Integer _
                                      , Optional ByRef prm_Base_PFC() As Integer = Nothing _
                                      , Optional ByRef prm_hitoriBunG As Double = 0, Optional ByVal prm_ssyu_kbn As Integer = 0) As Double()
        Return fncGetKijunData(prm_eiyoka_inf, 1, prm_sisetu_no, -1, prm_Base_PFC, prm_hitoriBunG, prm_ssyu_kbn)
    End Function

    ''' <summary>
    ''' Reads the shared reference values by facility category (type 2), ignoring any facility
    ''' number.
    ''' </summary>
    Public Function fncGetKijunFromKbn(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_sisetu_kbn As Integer _
                                  , Optional ByRef prm_Base_PFC() As Integer = Nothing _
                                  , Optional ByRef prm_hitoriBunG As Double = 0, Optional ByVal prm_ssyu_kbn As Integer = 0) As Double()
        Return fncGetKijunData(prm_eiyoka_inf, 2, -1, prm_sisetu_kbn, prm_Base_PFC, prm_hitoriBunG, prm_ssyu_kbn)
    End Function

    ''' <summary>
    ''' 基準値取得
    ''' </summary>
    ''' <param name="prm_eiyoka_inf">栄養価情報配列</param>
    ''' <param name="prm_type">施設番号指定取得か自定値取得か 1：施設番号指定（デフォルト） 2:施設区分指定</param>
    ''' <param name="prm_sisetu_no">
    ''' 施設番号（prm_type 1のとき必須）
    ''' </param>
    ''' <param name="prm_sisetu_kbn">施設区分（prm_type 2のとき必須）</param>
    ''' <param name="prm_ssyu_kbn">取得基準値の食種区分（0:共通「給食の密度」 内部的な設計でデフォルト設定あり）</param>
    ''' <returns>栄養価情報配列による基準値配列</returns>
    ''' <remarks></remarks>
    Private Function fncGetKijunData(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_type As Integer _
                                        , ByVal prm_sisetu_no As Integer, ByVal prm_sisetu_kbn As Integer _
                                        , Optional ByRef prm_Base_PFC() As Integer = Nothing _
                                        , Optional ByRef prm_hitoriBunG As Double = 0, Optional ByVal prm_ssyu_kbn As Integer = 0) As Double()
        Dim work As New clsDbMain
        Dim e_data_Kbn As clsEnum.e_data_kind
        Dim count As Integer = 0
        Dim values() As Double
        Dim where_sql As String = ""
        Dim Kijun_dr As DataTable
        '栄養価情報配列から設定されている栄養価だけ、集計用SQL作成
        If Not IsNothing(prm_eiyoka_inf) Then
            count = prm_eiyoka_inf.Length
        End If

        ' The result is sized to the nutrient list. If the reference row has no per-person amount,
        ' it is returned all zeros.
        ReDim values(count - 1)
        If prm_type = 1 Then
            e_data_Kbn = clsEnum.e_data_kind.m_base_value
            ' In the facility package the reference row is matched by facility and 食種区分. Otherwise
            ' the shared row with facility 0 and type 0 is used and prm_ssyu_kbn is ignored.
            If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                ' Two conditions are joined by a tab: the first filters M_施設 and the second
                ' filters M_基準値.
                where_sql = "M_施設.施設番号 = {0} " & vbTab & "M_基準値.施設番号 = {0} AND M_基準値.食種区分 = {1} "
                where_sql = String.Format(where_sql, prm_sisetu_no, prm_ssyu_kbn)
            Else
                where_sql = "M_施設.施設番号 = {0} " & vbTab & "M_基準値.施設番号 = 0 AND M_基準値.食種区分 = 0 "
                where_sql = String.Format(where_sql, prm_sisetu_no)
            End If
        Else
            e_data_Kbn = clsEnum.e_data_kind.m_kijunchi
            ' Category lookups always read the shared row with facility 0 and type 0.
            where_sql = "M_基準値.施設区分 = {0} " & vbTab & "M_基準値.施設番号 = 0 AND M_基準値.食種区分 = 0 "
            where_sql = String.Format(where_sql, prm_sisetu_kbn)
        End If

        ' No rows makes Rows(0) below throw. The Finally still disposes the table.
        Kijun_dr = work.fncGetTblData(e_data_Kbn, "", where_sql)

        Try

            '設定がされていない場合「基準値なし」として複写終了
            If Kijun_dr.Rows(0)("一人分量").ToString = "" Then
                ' An empty per-person amount is treated as no reference set, and the zero-filled
                ' array is returned.
                Return values
            End If

            '一人分量設定
            If Not IsNothing(prm_hitoriBunG) Then
                ' The amount is added, not assigned, so a nonzero value passed in by the caller is
                ' kept and increased.
                prm_hitoriBunG += Kijun_dr.Rows(0)("一人分量")
            End If
            'それぞれの栄養価値を求める
            Dim idx As Integer
            For idx = 0 To count - 1
                '<readPoint No.2 栄養値特殊設定処理 wari>
                If prm_eiyoka_inf(idx).no = 0 Then
                    ' Nutrient number 0 has no column of its own. Its value is derived from 栄養価1
                    ' through fncGetKj.
                    values(idx) = fncGetKj(Kijun_dr.Rows(0)("栄養価1"))
                Else
                    values(idx) = Kijun_dr.Rows(0)("栄養価" & prm_eiyoka_inf(idx).no.ToString)
                End If
            Next

            ' A caller that passes a PFC array must give at least three elements. Each value must
            ' parse as a whole number, or Integer.Parse throws.
            If Not IsNothing(prm_Base_PFC) Then
                prm_Base_PFC(0) = Integer.Parse(Kijun_dr.Rows(0)("P基準値"))
                prm_Base_PFC(1) = Integer.Parse(Kijun_dr.Rows(0)("F基準値"))
                prm_Base_PFC(2) = Integer.Parse(Kijun_dr.Rows(0)("C基準値"))
            End If

        Finally
            If Not IsNothing(Kijun_dr) Then
                Kijun_dr.Dispose()
            End If
        End Try
        Return values

    End Function


#End Region
#End Region

    ''' <summary>
    ''' 都道府県のリストを取得
    ''' </summary>
    ''' <returns>都道府県のリスト配列</returns>
    ''' <remarks></remarks>
    ''' <histroy>
    ''' 20120913    作成
    ''' </histroy>
    Public Function fncGetTodofukenList() As String()
        ' 48 slots. Slot 0 is blank, so each prefecture's index runs from 1 to 47 in list order.
        Dim values(47) As String

        values(0) = ""
        values(1) = "北海道"
        values(2) = "青森県"
        values(3) = "岩手県"
        values(4) = "宮城県"
        values(5) = "秋田県"
        values(6) = "山形県"
        values(7) = "福島県"
        values(8) = "茨城県"
        values(9) = "栃木県"
        values(10) = "群馬県"
        values(11) = "埼玉県"
        values(12) = "千葉県"
        values(13) = "東京都"
        values(14) = "神奈川県"
        values(15) = "新潟県"
        values(16) = "富山県"
        values(17) = "石川県"
        values(18) = "福井県"
        values(19) = "山梨県"
        values(20) = "長野県"
        values(21) = "岐阜県"
        values(22) = "静岡県"
        values(23) = "愛知県"
        values(24) = "三重県"
        values(25) = "滋賀県"
        values(26) = "京都府"
        values(27) = "大阪府"
        values(28) = "兵庫県"
        values(29) = "奈良県"
        values(30) = "和歌山県"
        values(31) = "鳥取県"
        values(32) = "島根県"
        values(33) = "岡山県"
        values(34) = "広島県"
        values(35) = "山口県"
        values(36) = "徳島県"
        values(37) = "香川県"
        values(38) = "愛媛県"
        values(39) = "高知県"
        values(40) = "福岡県"
        values(41) = "佐賀県"
        values(42) = "長崎県"
        values(43) = "熊本県"
        values(44) = "大分県"
        values(45) = "宮崎県"
        values(46) = "鹿児島県"
        values(47) = "沖縄県"

        Return values
    End Function

    ''' <summary>
    ''' 施設マスタにデータが存在するか確認する関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncSisetuChk() As Boolean
        ' Returns False only when the facility table has no rows.
        Dim work As New clsDbMain
        Dim rtn As Boolean = True

        With work
            Try
                Using dt As DataTable = .fncGetTblData(clsEnum.e_data_kind.m_sisetsu)
                    If dt.Rows.Count = 0 Then
                        rtn = False
                    End If
                End Using

            Catch ex As clsShard.ThrowException
                ' An exception already of the project type gets this method added to its path and
                ' is rethrown unchanged. Any other exception is wrapped in the project type.
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
                Throw
            Catch ex As Exception
                Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name)
            End Try
        End With
        Return rtn
    End Function
    ''' <summary>
    ''' 業者マスタにデータが存在するか確認する関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGyousyaChk() As Boolean
        ' Same check as fncSisetuChk, applied to the supplier table.
        Dim work As New clsDbMain
        Dim rtn As Boolean = True

        With work
            Try
                Using dt As DataTable = .fncGetTblData(clsEnum.e_data_kind.m_gyousha)
                    If dt.Rows.Count = 0 Then
                        rtn = False
                    End If
                End Using

            Catch ex As clsShard.ThrowException
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
                Throw
            Catch ex As Exception
                Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name)
            End Try
        End With
        Return rtn
    End Function
    ''' <summary>
    ''' 栄養価換算用関数
    ''' </summary>
    ''' <param name="prmEnrgy"></param>
    ''' <returns>CLS対象栄養価</returns>
    ''' <remarks></remarks>
    Public Function fncGetKj(ByVal prmEnrgy As Integer) As Integer
        '返却用データ
        Dim rtnVal As Integer = 0
        ' A separate clsCommon instance is created only to call fncHasuShori.
        Dim com As New clsCommon()

        Try
            Dim workVal As Double = 0

            workVal = CDbl(prmEnrgy)
            ' The input is multiplied by the factor held as text in clsShard.pub_strKj. Text that
            ' does not parse as a Double throws here and is wrapped below.
            workVal = workVal * Double.Parse(clsShard.pub_strKj)

            '端数処理
            workVal = com.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CDec(workVal), 0)

            'データを設定
            rtnVal = Integer.Parse(CStr(workVal))

            ' The processed value is turned into text and parsed as an Integer. The 0-digit
            ' processing must therefore leave a whole number, or the parse throws.
            Return rtnVal
        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            '一応Throwでお願い
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' 制限文字によって適切な形の配列を返却します
    ''' </summary>
    ''' <param name="prm_text">対象文字列</param>
    ''' <param name="prm_cut_byte_len">制限文字バイト数</param>
    ''' <returns>要素数：改行数 中身：改行単位の文字列</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 20130812     作成
    ''' </history>
    Public Function fncGetNewLineText(ByVal prm_text As String _
                                        , ByVal prm_cut_byte_len As Integer) As String()

        ' Splits text into lines, then cuts each line into pieces with fncStrCut using the given
        ' byte limit.
        Dim work As String = ""
        Dim count As Integer = 0
        Dim str_len As Integer = 0
        Dim start_idx As Integer = 0
        Dim end_idx As Integer = 0
        Dim rtn_strarry() As String = Nothing

        '単純に改行文字処理
        Dim tmpStrAry() As String = Nothing

        '初期化
        count = -1
        ' count starts at -1 so the first ReDim Preserve creates a one-element array.
        end_idx = 0

        '改行文字区切りで配列化
        tmpStrAry = Split(prm_text, Environment.NewLine)

        '加工
        For idx As Integer = 0 To tmpStrAry.Length - 1

            ' Length is in characters, while the limit is enforced by fncStrCut. The loop only
            ' uses length to know when the line is consumed.
            str_len = tmpStrAry(idx).Length

            ' An empty segment, such as from two consecutive line breaks or from empty input,
            ' becomes its own "" element so blank lines survive. Empty prm_text yields a single
            ' "".
            If str_len = 0 Then
                '改行のみの場合0バイトで改行コードを検出するので改行コードを設定し改行を表現されます
                count += 1
                ReDim Preserve rtn_strarry(count)
                rtn_strarry(count) = ""
            Else
                '改行コード前の文字列があれば、それをを文字数で区切った文字列を作成します
                start_idx = 0
                ' For example, "abcdef" with fncStrCut returning 4 characters gives "abcd", then
                ' start_idx becomes 4, then "ef", then the loop ends at 6.
                While str_len > start_idx
                    count += 1
                    ReDim Preserve rtn_strarry(count)
                    work = tmpStrAry(idx).Substring(start_idx)
                    work = fncStrCut(work, prm_cut_byte_len)
                    rtn_strarry(count) = work
                    ' Advancing by the returned piece's length makes the next piece start exactly
                    ' where the previous one ended.
                    start_idx += work.Length
                End While
            End If

        Next
        Return rtn_strarry

    End Function

    ''' <summary>
    ''' 献立区分の選択リストを取得する関数
    ''' </summary>
    ''' <returns>献立区分の選択リスト</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonKbnList() As String()
        ' Slot 0 is blank so index 0 can mean no selection. Indices 1 to 4 are the four menu
        ' styles.
        Dim values(4) As String
        '献立区分
        values(0) = ""
        values(1) = "和食"
        values(2) = "洋食"
        values(3) = "中華"
        values(4) = "その他"


        Return values
    End Function

    ''' <summary>
    ''' 調理大小分類をマスタより取得する
    ''' </summary>
    ''' <param name="prm_intHyojiJun">表示順</param>
    ''' <returns>調理 大 小を返します</returns>
    ''' <remarks></remarks>
    Public Function fncGetChoriDaiSho(ByVal prm_intHyojiJun As Integer) As String()
        ' Returns a two-element array of large and small cooking categories for a display order.
        ' Both are "" when no row matches.
        Dim rtnValue(1) As String
        Dim com As New clsDbMain()
        Try
            Dim where_sql As String
            Dim rtnary(1) As String
            where_sql = "表示順 = {0}"
            With rtnary
                rtnary(0) = ""
                rtnary(1) = ""
                where_sql = String.Format(where_sql, prm_intHyojiJun)
                Using dt As DataTable = com.fncGetTblData(clsEnum.e_data_kind.m_chouri, "", where_sql)
                    If dt.Rows.Count > 0 Then
                        ' Only the first matching row is used if several share the same display
                        ' order.
                        rtnary(0) = dt.Rows(0)("調理形態大分類")
                        rtnary(1) = dt.Rows(0)("調理形態小分類")
                    End If
                End Using
            End With
            rtnValue = rtnary
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return rtnValue
    End Function

    ''' <summary>
    ''' 写真系のID作成用関数　秒単位で名称が変わるように設定する
    ''' </summary>
    ''' <param name="strIdHead">IDの頭を入力します</param>
    ''' <returns>ユニークなID</returns>
    ''' <remarks></remarks>
    Public Function fncGetImageId(Optional ByVal strIdHead As String = "R") As String
        ' The ID changes only once per second. Two calls within the same second with the same head
        ' return the same text, such as "R_" followed by 14 digits.
        Return strIdHead & "_" & Date.Now.ToString("yyyyMMddHHmmss")
    End Function

    ''' <summary>
    ''' 施設区分を取得
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <returns>施設区分を返します</returns>
    ''' <remarks></remarks>
    Public Function fncGetSstKbn(ByVal prm_intschoolNo As Integer, _
                                 Optional ByRef prm_strSstKbnNm As String = "") As Integer
        ' Returns the facility category and, through the ByRef argument, its name from the first
        ' matching row.
        Try
            Dim where_Str As String = ""
            Dim rtnVal As Integer = 0
            Dim clsDb As New clsDbMain()

            where_Str = "施設番号 = {0} "
            where_Str = String.Format(where_Str, prm_intschoolNo)

            ' The SELECT argument is left empty, so the data kind's default columns are used. No
            ' matching facility makes Rows(0) throw, and the exception is wrapped below.
            Using kDt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print14, , where_Str)

                rtnVal = Integer.Parse(kDt.Rows(0)("施設区分"))

                prm_strSstKbnNm = kDt.Rows(0)("施設区分名").ToString

            End Using
            Return rtnVal

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(),
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(),
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

End Class
