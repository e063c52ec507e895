' Produces a printed sheet on top of clsBasePrint. subSetCondition stores the group, date range,
' vendor and sheet-type choices in pri_srtCdtn, and the overridden hooks then read them.
' fncOvrInitBefore loads 時間区分 names and sets the item start row. fncOvrGetDataTable fills a work
' table and runs one aggregated SQL query whose rows and columns depend on the sheet type and the
' facility count, and subOvrHeadItemSet writes the header block. Every method with a Try block
' wraps plain exceptions in clsShard.ThrowException, and adds its own class and method name to
' exceptions already wrapped, before rethrowing.
Option Strict Off
Option Explicit On

Imports ComCalLib.clsEnum
Imports ComCalLib.clsDate

''' <summary>
''' Relies on base-class members it only calls: pro_clsCom, pro_clsDb, pro_clsDate, pro_sys_inf, and
''' the row-start and header-item helpers.
''' </summary>
Public Class clsHPrintHacchuu
    Inherits clsBasePrint

    '2012/08追加 Ver2.5.9対応 明細出力用
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' subOvrHeadItemSet counts all header rows down from this row.
    ''' </summary>
    Protected pro_row_start_header As Integer    'ヘッダー開始位置
    ''' <summary>
    ''' fncOvrInitBefore hands this value to subSetRowStart, so it must be set before that hook
    ''' runs.
    ''' </summary>
    Protected pro_row_start_item As Integer    'データ開始位置
    Protected pro_row_max As Integer    '最大行（最大何行まで印字できるか）
    Protected pro_col_max As Integer    '最大列（何列まで印字できるか）

    ''' <summary>
    ''' subPageFormat inserts one copied row for every detail row beyond this count.
    ''' </summary>
    Protected pro_row_item_max As Integer   '明細行数

    'ヘッダータイトル位置
    Protected pro_h_col_title As Integer
    Protected pro_h_col_kikan As Integer
    Protected pro_h_col_gyousha As Integer
    Protected pro_h_col_hacchuu_gnm As Integer
    Protected pro_h_col_tel As Integer
    Protected pro_h_col_fax As Integer
    Protected pro_h_col_eiyou_shi As Integer
    Protected pro_h_col_print_date As Integer
    Protected pro_h_col_ouin As Integer
    ''' <summary>
    ''' These offsets are passed together with pro_h_col_ouin to subHeadItemSetOuin_S to place the
    ''' stamp.
    ''' </summary>
    Protected pro_h_col_ouin_off_x As Integer
    Protected pro_h_col_ouin_off_y As Integer

    protected pro_d_col_nouhin_date As Integer
    protected pro_d_col_nouhin_time As Integer
    protected pro_d_col_shokuhin_nm As Integer
    protected pro_d_col_mae_thori As Integer
    protected pro_d_col_kikaku As Integer
    protected pro_d_col_sanchi As Integer
    protected pro_d_col_naiyou As Integer
    protected pro_d_col_suuryou As Integer
    protected pro_d_col_suuryou_tani As Integer
    protected pro_d_col_shiyou_date As Integer
    protected pro_d_col_shiyou_time As Integer
    protected pro_d_col_remarks As Integer

    ''' <summary>
    ''' Selects the pattern in fncConvDateFormat: NouhinDate adds weekday text and ShiyouDate does
    ''' not.
    ''' </summary>
    Protected Enum pro_DateFormat
        NouhinDate
        ShiyouDate
    End Enum

    ''' <summary>
    ''' Only subSetCondition fills this, and fncOvrGetDataTable and subOvrHeadItemSet read it, so
    ''' the conditions must be set before those hooks run.
    ''' </summary>
    Protected pri_srtCdtn As srtCdtn
    Protected pri_ListPrintInfo As New ArrayList
    ''' <summary>
    ''' Filled in fncOvrInitBefore and read by fncGetTimeKbnNm, which yields an empty string before
    ''' it is filled or for keys it does not hold.
    ''' </summary>
    Private pri_TimeKbnNmList As New Hashtable

    ''' <summary>
    ''' The vendor filter follows intGyoushaNo: above 0 means one vendor code, 0 means any nonzero
    ''' code, -1 means only code 0, and other negatives add no filter. An intPrtNo of 25341 or 25342
    ''' selects the total or the detail query shape.
    ''' </summary>
    Protected Structure srtCdtn
        Dim intHacchuuNo As Integer
        Dim strHacchuuGrp As String
        ''' <summary>
        ''' strS and strE are yyyyMMdd strings. The header slices them at fixed offsets, and the
        ''' query compares 使用日 between them as text.
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt
        Dim intGyoushaNo As Integer
        Dim blnEiyoushiNm As Boolean
        Dim intPrtNo As Integer
    End Structure

    '2012/08追加 Ver2.5.9対応 明細出力用
    Protected Structure srtPrintInfo
        Dim strNouhinDate As String
        Dim strJikoku As String
        Dim intShokuhinGun As Integer
        Dim intShokuhinCode As Integer
        Dim strShokuhinEda As String
        Dim strShokuhinNM As String
        Dim strMaeThori As String
        Dim strKikaku As String
        Dim strSanchi As String
        Dim dblNaiyouRyou As Double
        Dim dblSuuryou As Double
        Dim strSuuryouTani As String
        Dim strKondateDate As String
        Dim intTimeKubun As Integer
        Dim strRemarks As String
    End Structure

    ''' <summary>
    ''' clsHPrintFunc receives this instance; fncOvrInitBefore uses it to load the 時間区分 name list.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Only copies the values into pri_srtCdtn. Malformed dates surface later, as exceptions in
    ''' subOvrHeadItemSet and as text comparisons in the query.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intHacchuuGrpNo As Integer _
                                , ByVal prm_strHacchuuGrpNm As String _
                                , ByVal prm_strDateS As String _
                                , ByVal prm_strDateE As String _
                                , ByVal prm_intGyoushaNo As Integer _
                                , ByVal prm_blnEiyoushiNm As Boolean _
                                , ByVal prm_intPrtNo As Integer)

        pri_srtCdtn.intHacchuuNo = prm_intHacchuuGrpNo
        pri_srtCdtn.strHacchuuGrp = prm_strHacchuuGrpNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intGyoushaNo = prm_intGyoushaNo
        pri_srtCdtn.blnEiyoushiNm = prm_blnEiyoushiNm
        pri_srtCdtn.intPrtNo = prm_intPrtNo
    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' The literal key selects which name set the helper returns, and the result replaces
            ' the empty Hashtable created at declaration.
            Me.pri_TimeKbnNmList = Me.pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")

            ' Tells the base class where the detail data begins, using pro_row_start_item as it
            ' stands when this hook runs.
            Call subSetRowStart(pro_row_start_item)

            Return True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            '2012/6 追加 最大印字可能行数を把握する為に処理時間を要する
            pro_clsCom.subInsWokrHachuGrp(pri_srtCdtn.intHacchuuNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, True, "", "", -1, -1, False)

            ' Conditions are first written against T_献立予定食品 and then rewritten to the KS alias,
            ' because the query refers to that table only as KS.
            Dim strFromT As String = "T_献立予定食品"

            Dim strCND As String = ""
            Dim strCND_KS As String = ""
            Dim wk_CndStr(1) As String
            ' The {0} condition holds the group number from M_施設 and the 使用日 range. Single quotes
            ' are doubled so the date strings stay inside their SQL literals.
            strCND += String.Format(" MS.発注グループ番号 = {0} ", pri_srtCdtn.intHacchuuNo)
            strCND += String.Format(" AND {0}.使用日 BETWEEN '{1}' AND '{2}' ", strFromT, Replace(pri_srtCdtn.srtDate.strS, "'", "''"), Replace(pri_srtCdtn.srtDate.strE, "'", "''"))
            ' Builds the {1} vendor condition. For example, 12 gives 発注業者コード = 12, 0 keeps rows
            ' with any nonzero vendor, and -1 keeps only vendor 0. -2 or lower adds nothing, so
            ' all vendors pass.
            If pri_srtCdtn.intGyoushaNo > 0 Then
                strCND_KS += String.Format(" AND {0}.発注業者コード = {1} ", strFromT, pri_srtCdtn.intGyoushaNo)
            ElseIf pri_srtCdtn.intGyoushaNo = 0 Then
                strCND_KS += String.Format(" AND {0}.発注業者コード <> 0 ", strFromT)
            ElseIf pri_srtCdtn.intGyoushaNo = -1 Then
                strCND_KS += String.Format(" AND {0}.発注業者コード = 0 ", strFromT)
            End If

            ' Without this rewrite the conditions would name a table absent from the FROM clause,
            ' since the inner query aliases it as KS.
            strCND = strCND.Replace("T_献立予定食品.", "KS.")
            strCND_KS = strCND_KS.Replace("T_献立予定食品.", "KS.")

            ' Any other intPrtNo leaves wk_CndStr(0) as Nothing, so neither DETAIL-only branch of
            ' the SQL is taken.
            Select Case pri_srtCdtn.intPrtNo
                Case 25341
                    'total ページタイプ
                    wk_CndStr(0) = "TOTAL"
                Case 25342
                    'detail
                    wk_CndStr(0) = "DETAIL"
            End Select

            ' More than one facility row for the group selects MULTI; zero or one row selects
            ' SINGLE.
            Dim dtHattyuGrpSisetu As DataTable = pro_clsCom.fncGetHattyuGrpSisetuInfo(pri_srtCdtn.intHacchuuNo)
            If dtHattyuGrpSisetu.Rows.Count > 1 Then
                wk_CndStr(1) = "MULTI" 'マルチページ（複数施設であり、施設名 出力可能）
            Else
                wk_CndStr(1) = "SINGLE" 'シングルページ（単一施設であり、施設名 出力不可能）
            End If

            Dim strSQL As String = ""
            ' The outer SELECT adds master data to each aggregated GB row. This covers a fallback
            ' name built from the food codes when M_食品 has no match, the unit name and 換算 value
            ' chosen by 発注量単位, and the vendor contact columns. It uses '' or 0 when the 産地 or 食種
            ' join finds nothing.
            strSQL = "SELECT GB.* " & System.Environment.NewLine
            strSQL += "	, CASE WHEN SM.呼び名 IS NULL THEN '食品未存在:'+CAST(GB.食品群 AS NVARCHAR(3))+'-'+CAST(GB.食品コード AS NVARCHAR(3))+'-'+GB.食品枝番 ELSE SM.呼び名  END 食品名 " & System.Environment.NewLine
            strSQL += " , SM.規格 AS 規格 " & System.Environment.NewLine
            strSQL += " , CASE WHEN SM.発注区分 IS NULL THEN '0' ELSE SM.発注区分 END 発注区分 " & System.Environment.NewLine
            ' 発注量単位 values 1 to 4 map to 単位1 to 単位4, and 5 to 8 map to ロット単位1 to ロット単位4. For
            ' example, 6 yields ロット単位2, and any other value yields an empty string. The 換算 block
            ' below uses the same mapping for 内容量.
            strSQL += " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット単位1 IS NULL THEN '' ELSE SM.ロット単位1 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット単位2 IS NULL THEN '' ELSE SM.ロット単位2 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット単位3 IS NULL THEN '' ELSE SM.ロット単位3 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット単位4 IS NULL THEN '' ELSE SM.ロット単位4 END) " & System.Environment.NewLine
            strSQL += "        ELSE '' END AS 発注量単位名 " & System.Environment.NewLine
            strSQL += " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN '' ELSE SM.換算1 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN '' ELSE SM.換算2 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN '' ELSE SM.換算3 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN '' ELSE SM.換算4 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット換算1 IS NULL THEN '' ELSE SM.ロット換算1 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット換算2 IS NULL THEN '' ELSE SM.ロット換算2 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット換算3 IS NULL THEN '' ELSE SM.ロット換算3 END) " & System.Environment.NewLine
            strSQL += "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット換算4 IS NULL THEN '' ELSE SM.ロット換算4 END) " & System.Environment.NewLine
            strSQL += "        ELSE '' END AS 内容量 " & System.Environment.NewLine
            strSQL += " , GYO.業者名 AS 業者名 " & System.Environment.NewLine
            strSQL += " , GYO.電話番号 AS 電話番号 " & System.Environment.NewLine
            strSQL += " , GYO.FAX番号 AS FAX番号 " & System.Environment.NewLine
            strSQL += " , CASE WHEN SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END [産地略称]" & System.Environment.NewLine
            strSQL += "	, CASE WHEN SSS.表示順 IS NULL THEN 0 ELSE SSS.表示順 END [食種表示順]  " & System.Environment.NewLine

            strSQL += "FROM " & System.Environment.NewLine
            ' Rows are grouped by the keys after GROUP BY, and every other KS column is reduced
            ' with MIN or MAX so each group yields one row.
            strSQL += "(SELECT " & System.Environment.NewLine
            strSQL += "   MIN(KS.施設番号) AS 施設番号 " & System.Environment.NewLine
            ' When 一括合算 is 2, both the sort and the printed 時間区分 become 9 for that row.
            strSQL += " , MIN(CASE WHEN KS.一括合算=2 THEN 9 ELSE KS.時間区分 END) AS ソート用時間区分 " & System.Environment.NewLine
            strSQL += " , MIN(CASE WHEN KS.一括合算=2 THEN 9 ELSE KS.使用時間区分 END) AS 時間区分 " & System.Environment.NewLine
            strSQL += " , MIN(KS.食種区分) AS 食種区分 " & System.Environment.NewLine
            strSQL += " , MIN(KS.献立枝番) AS 献立枝番 " & System.Environment.NewLine
            strSQL += " , MIN(KS.献立日) AS ソート用献立日 " & System.Environment.NewLine
            strSQL += " , MIN(KS.使用日) AS 献立日 " & System.Environment.NewLine
            ' 前調理記号 is '*' only when every row in the group has a 献立日 that differs from its 使用日,
            ' because MIN picks '' over '*' whenever any one row matches.
            strSQL += " , MIN(CASE WHEN KS.献立日<>KS.使用日 THEN '*' ELSE '' END) [前調理記号] " & System.Environment.NewLine
            ' Keeps the latest differing 献立日 among rows with 一括合算 0, with '' from the other rows
            ' losing under MAX.
            strSQL += " , MAX(CASE WHEN KS.一括合算=" & 0 & " AND KS.献立日<>KS.使用日 THEN KS.献立日 ELSE '' END) [前調理献立日] " & System.Environment.NewLine
            strSQL += " , MAX(CASE WHEN KS.一括合算=" & 0 & " AND KS.献立日<>KS.使用日 THEN KS.時間区分 ELSE '' END) [前調理献立時間] " & System.Environment.NewLine
            strSQL += " , MIN(KS.料理番号) AS 料理番号 " & System.Environment.NewLine
            strSQL += " , MIN(KS.料理内表示番号) AS 料理内表示番号 " & System.Environment.NewLine
            ' 連番 and ステータス keep their real values only for rows with ステータス 4 and 食種区分 0. The same
            ' expression appears in GROUP BY, so such rows with different 連番 stay on separate
            ' lines.
            strSQL += " , MIN(CASE WHEN KS.ステータス = " & 4 & " AND 食種区分=0 THEN KS.連番 ELSE 0 END) AS 連番 " & System.Environment.NewLine
            strSQL += " , MIN(KS.ロット番号) AS ロット番号 " & System.Environment.NewLine
            strSQL += " , KS.食品群 " & System.Environment.NewLine
            strSQL += " , KS.食品コード " & System.Environment.NewLine
            strSQL += " , KS.食品枝番 " & System.Environment.NewLine
            strSQL += " , KS.発注量単位 " & System.Environment.NewLine
            strSQL += " , KS.発注量単価 " & System.Environment.NewLine
            ' The separate quantity columns are returned for a detail sheet and for a group of
            ' several facilities (their facility columns). 発注量合計 is always present.
            If wk_CndStr(0) = "DETAIL" OrElse wk_CndStr(1) = "MULTI" Then
                strSQL += " , SUM(KS.発注量) 発注量 " & System.Environment.NewLine
                strSQL += " , SUM(KS.発注量2) 発注量2 " & System.Environment.NewLine
                strSQL += " , SUM(KS.発注量3) 発注量3 " & System.Environment.NewLine
                strSQL += " , SUM(KS.発注量4) 発注量4 " & System.Environment.NewLine
                strSQL += " , SUM(KS.発注量5) 発注量5 " & System.Environment.NewLine
            End If
            strSQL += " , MIN(KS.発注業者コード) AS 発注業者コード " & System.Environment.NewLine
            strSQL += " , MIN(KS.納品日) AS 納品日 " & System.Environment.NewLine
            strSQL += " , MIN(CONVERT(int,KS.納品時刻)) AS 納品時刻 " & System.Environment.NewLine
            strSQL += " , KS.産地コード " & System.Environment.NewLine
            strSQL += " , MIN(CASE WHEN KS.ステータス = " & 4 & " AND 食種区分=0 THEN KS.ステータス ELSE 0 END) AS ステータス " & System.Environment.NewLine
            strSQL += " , MAX(CASE WHEN KS.一括合算=2 THEN '' ELSE KS.備考 END) AS 備考 " & System.Environment.NewLine
            ' Adds the five sums. A NULL sum makes the whole total NULL, and the outer WHERE then
            ' drops that row.
            strSQL += " , (SUM(KS.発注量)+SUM(KS.発注量2)+SUM(KS.発注量3)+SUM(KS.発注量4)+SUM(KS.発注量5)) AS 発注量合計 " & System.Environment.NewLine
            strSQL += " , KS.発注グループ年 " & System.Environment.NewLine
            strSQL += " , KS.発注グループ番号 " & System.Environment.NewLine
            ' 一括合算 is returned only for DETAIL sheets, matching the 施設番号 grouping key added
            ' further down.
            If wk_CndStr(0) = "DETAIL" Then
                strSQL += " , MIN(KS.一括合算) AS 一括合算 " & System.Environment.NewLine
            End If
            strSQL += " FROM  " & System.Environment.NewLine
            strSQL += " (   " & System.Environment.NewLine
            ' The first branch takes rows with an empty 発注グループ年, filtered by group number, 使用日
            ' range and vendor. {0} and {1} are filled by the String.Format call after the ORDER
            ' BY.
            strSQL += " SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
            strSQL += " WHERE {0} "
            strSQL += " {1} "
            strSQL += " AND KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
            strSQL += " AND KS.発注グループ年='' " & System.Environment.NewLine
            strSQL += " UNION ALL  " & System.Environment.NewLine
            ' The second branch takes rows whose group year and number match W_発注グループ, prefixed by
            ' clsShard.pub_strWkPlace. It gets only the vendor filter {1}, so its rows are limited
            ' by that table's contents rather than by the 使用日 range.
            strSQL += " SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
            strSQL += String.Format("  INNER JOIN [{0}W_発注グループ] WHG ", clsShard.pub_strWkPlace) & System.Environment.NewLine
            strSQL += "  ON  KS.発注グループ年 = WHG.発注グループ年 " & System.Environment.NewLine
            strSQL += "  AND KS.発注グループ番号 = WHG.発注グループ番号 " & System.Environment.NewLine
            strSQL += "WHERE KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
            strSQL += " {1} "
            strSQL += " ) KS  " & System.Environment.NewLine
            strSQL += " GROUP BY  " & System.Environment.NewLine
            ' When 一括合算 is 0, rows split by 献立日, 時間区分, 使用日, 使用時間区分 and the 連番 expression.
            ' Otherwise those keys collapse to constants, so rows with the same food, unit, price,
            ' vendor, delivery and 産地 across all dates sum into one line.
            strSQL += "   CASE WHEN KS.一括合算=" & 0 & " THEN KS.献立日 ELSE 1 END " & System.Environment.NewLine
            strSQL += " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.時間区分 ELSE 1 END " & System.Environment.NewLine
            strSQL += " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.使用日 ELSE 1 END " & System.Environment.NewLine
            strSQL += " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.使用時間区分 ELSE 1 END " & System.Environment.NewLine
            strSQL += " , CASE WHEN KS.一括合算<>" & 0 & " THEN 0 " & System.Environment.NewLine
            strSQL += "        ELSE (CASE WHEN KS.ステータス=" & 4 & " AND KS.食種区分=0 THEN KS.連番 ELSE 0 END)" & System.Environment.NewLine
            strSQL += "   END " & System.Environment.NewLine
            strSQL += " , KS.食品群 " & System.Environment.NewLine
            strSQL += " , KS.食品コード " & System.Environment.NewLine
            strSQL += " , KS.食品枝番 " & System.Environment.NewLine
            strSQL += " , KS.発注量単位 " & System.Environment.NewLine
            strSQL += " , KS.発注量単価 " & System.Environment.NewLine
            strSQL += " , KS.発注業者コード " & System.Environment.NewLine
            strSQL += " , KS.納品日 " & System.Environment.NewLine
            strSQL += " , KS.納品時刻 " & System.Environment.NewLine
            strSQL += " , KS.産地コード " & System.Environment.NewLine
            strSQL += " , KS.発注グループ年 " & System.Environment.NewLine
            strSQL += " , KS.発注グループ番号 " & System.Environment.NewLine
            ' Only DETAIL sheets group by facility and so give one line per facility. Total sheets
            ' merge facilities and report MIN(施設番号).
            If wk_CndStr(0) = "DETAIL" Then
                strSQL += " , KS.施設番号 " & System.Environment.NewLine
            End If
            ' The LEFT JOINs keep every aggregated row even when a master record is missing, which
            ' is why the SELECT supplies fallback values.
            strSQL += " ) GB LEFT JOIN M_食品 SM ON GB.食品群 = SM.食品群 " & System.Environment.NewLine
            strSQL += "                      AND GB.食品コード = SM.食品コード " & System.Environment.NewLine
            strSQL += "                      AND GB.食品枝番 = SM.食品枝番 " & System.Environment.NewLine
            strSQL += "      LEFT JOIN M_施設食種 SSS ON GB.施設番号=SSS.施設番号 AND GB.食種区分=SSS.食種区分 " & System.Environment.NewLine
            strSQL += "      LEFT JOIN M_業者 GYO ON GB.発注業者コード = GYO.業者コード " & System.Environment.NewLine
            strSQL += "      LEFT JOIN M_産地 SAN ON GB.産地コード = SAN.産地コード " & System.Environment.NewLine
            ' Rows whose combined quantity is 0, negative or NULL are not returned.
            strSQL += " WHERE GB.発注量合計>0  " & System.Environment.NewLine
            ' Vendor code leads the order so each vendor's lines are contiguous, followed by
            ' delivery date and time.
            strSQL += " ORDER BY " & System.Environment.NewLine
            strSQL += "   GB.発注業者コード " & System.Environment.NewLine
            strSQL += " , GB.納品日 " & System.Environment.NewLine
            strSQL += " , GB.納品時刻 " & System.Environment.NewLine
            strSQL += " , GB.献立日 " & System.Environment.NewLine
            strSQL += " , GB.時間区分 " & System.Environment.NewLine
            strSQL += " , GB.ソート用献立日 " & System.Environment.NewLine
            strSQL += " , GB.ソート用時間区分 " & System.Environment.NewLine
            strSQL += " , GB.ステータス " & System.Environment.NewLine
            strSQL += " , GB.施設番号 " & System.Environment.NewLine
            strSQL += " , 食種表示順 " & System.Environment.NewLine
            strSQL += " , GB.献立枝番 " & System.Environment.NewLine
            strSQL += " , GB.料理番号 " & System.Environment.NewLine
            strSQL += " , GB.料理内表示番号 " & System.Environment.NewLine
            strSQL += " , GB.連番 " & System.Environment.NewLine
            strSQL += " , GB.ロット番号 " & System.Environment.NewLine

            ' Fills {0} once and {1} in both branches. Any literal brace added to the SQL text
            ' must be doubled, or this call throws FormatException.
            strSQL = String.Format(strSQL, strCND, strCND_KS)

            ' Runs the query against the main database kind and returns the result as this
            ' override's data table.
            Return pro_clsDb.fncGetQueryData(strSQL, "", e_db_kind.main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 【descrition】
    '''   時間区分名を返します
    ''' </summary>
    Protected Function fncGetTimeKbnNm(ByVal prm_intTimeKbn As Integer) As String
        ' Defaults to an empty string. Hashtable keys compare by boxed value and type, so the
        ' lookup matches only entries stored as Integer.
        fncGetTimeKbnNm = ""
        If pri_TimeKbnNmList.ContainsKey(prm_intTimeKbn) Then
            fncGetTimeKbnNm = pri_TimeKbnNmList.Item(prm_intTimeKbn).ToString
        End If
    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            ' With pro_row_start_header at 1, the title is on row 1 and the period on row 3. The
            ' print date follows on row 4 and the group name on row 5. When blnEiyoushiNm is True,
            ' the 栄養士 name goes on row 6.
            Dim intRowCnt As Integer = 0
            Dim intColCnt As Integer = 0

            '行カウント
            intRowCnt = pro_row_start_header
            ' The title and the stamp share the first header row.
            Call subHeadItemSetTitle(pro_h_col_title, intRowCnt, "")
            Call subHeadItemSetOuin_S(pro_h_col_ouin, intRowCnt, pro_h_col_ouin_off_x, pro_h_col_ouin_off_y)

            '1行飛ばす
            intRowCnt += 2

            '期間
            Dim strWk As String = ""
            ' The year stays as text, while the month and day go through Integer.Parse to drop
            ' leading zeros, so month 08 and day 05 print as 8月 5日. A date shorter than eight
            ' characters throws here.
            strWk = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日" _
                                    , pri_srtCdtn.srtDate.strS.Substring(0, 4) _
                                    , Integer.Parse(pri_srtCdtn.srtDate.strS.Substring(4, 2)) _
                                    , Integer.Parse(pri_srtCdtn.srtDate.strS.Substring(6, 2)) _
                                    , pri_srtCdtn.srtDate.strE.Substring(0, 4) _
                                    , Integer.Parse(pri_srtCdtn.srtDate.strE.Substring(4, 2)) _
                                    , Integer.Parse(pri_srtCdtn.srtDate.strE.Substring(6, 2)))
            Call subHeadItemSetItem(pro_h_col_kikan, intRowCnt, strWk, False)

            intRowCnt += 1
            Call subHeadItemSetPrintDate(pro_h_col_print_date, intRowCnt)
            '施設日付
            intRowCnt += 1
            Call subHeadItemSetItem(pro_h_col_hacchuu_gnm, intRowCnt, pri_srtCdtn.strHacchuuGrp, False)
            ' The 栄養士 row is added only on request, with the name taken from pro_sys_inf, so the
            ' header ends one row lower in that case.
            If pri_srtCdtn.blnEiyoushiNm = True Then
                '栄養士
                intRowCnt += 1
                Call subHeadItemSetItem(pro_h_col_eiyou_shi, intRowCnt, pro_sys_inf.eiyoushi, False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns '' for blank input. NouhinDate reads the month from characters 5–6 and the day from
    ''' everything after position 6, then appends pro_clsDate weekday text in the e_week_fmt.kakko
    ''' format. ShiyouDate returns only month/day. For example, month 08 and day 05 give 8/5.
    ''' </summary>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat _
                                            , ByVal prm_Date As String) As String
        Try
            fncConvDateFormat = ""
            '2012/06/05 Mod
            If prm_Date.Trim.Length = 0 Then
                Exit Function
            End If

            Select Case prm_FormatKbn
                Case pro_DateFormat.NouhinDate
                    '2012/07/30 Mod
                    fncConvDateFormat = String.Format("{0}/{1}{2}" _
                                                    , Integer.Parse(prm_Date.Substring(4, 2)) _
                                                    , Integer.Parse(prm_Date.Substring(6)) _
                                                    , pro_clsDate.fncGetYoubiName(prm_Date, e_week_fmt.kakko))
                Case pro_DateFormat.ShiyouDate
                    fncConvDateFormat = String.Format("{0}/{1}" _
                                                    , Integer.Parse(prm_Date.Substring(4, 2)) _
                                                    , Integer.Parse(prm_Date.Substring(6, 2)))
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

    '明細が１画面内で印刷できるかチェックし、できない場合は行を追加する
    Protected Sub subPageFormat(ByRef prm_RowCntUp As Long)
        Try
            ' For example, with pro_row_item_max at 20 and 23 rows, the loop runs for 21 to 23 and
            ' inserts three copied rows at positions taken from fncGetRowStart. Counts at or below
            ' the maximum change nothing, and the ByRef argument is never modified.
            If prm_RowCntUp > pro_row_item_max Then
                For i As Long = pro_row_item_max + 1 To prm_RowCntUp
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '出力用
    Protected Function fncCreatePrintInfo(ByVal prm_strNouhinDate As String) As srtPrintInfo
        Try

            ' Starts from a default record and sets only strNouhinDate, so the other fields stay
            ' Nothing or 0 for the caller to fill.
            fncCreatePrintInfo = New srtPrintInfo
            '納品日
            Dim wk_NouhinDate As String = ""
            ' An empty input skips formatting and stores ''. Whitespace-only input passes this
            ' check, but fncConvDateFormat still returns ''.
            If prm_strNouhinDate <> "" Then
                wk_NouhinDate = fncConvDateFormat(pro_DateFormat.NouhinDate, prm_strNouhinDate)
            End If
            fncCreatePrintInfo.strNouhinDate = wk_NouhinDate
            Return fncCreatePrintInfo

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

End Class
