' Builds a per-day ingredient sheet from the usage-calculation work table. For each date it lists
' each dish, grouped by time division and cooking-form order, followed by its food items with
' per-person amount, usage and meal counts, in column blocks of four 食種 per page. subSetCondition
' must run first. fncOvrGetDataTable loads the 食種 list into pro_HgShokushuInfo, prunes zero-usage
' rows from W_使用量計算 and returns the sorted detail rows. subOvrDataSet walks those rows, groups
' them through fncCreatePrintInfoRow and subSetTimekbnInfo into pro_PrintInfo, and calls
' subOutputData at each date change, which computes display totals and writes one page per group
' of four printed 食種.
Option Explicit On

''' <summary>
''' pro_PrintInfo holds one srtPrintInfo per time division of the current date. Its PrintInfoGD maps
''' a four-digit display-order string to a list of dish lists; each dish list is an ArrayList that
''' starts with one ryo srtPrintInfoRow followed by shn rows. Each row's htShokushu maps a boxed
''' Integer 食種区分 to a srtPrintInfoRowShokushu. Because these are structures, changing an entry means
''' removing and re-adding it, while the Hashtable itself is shared by every copy of a row.
''' </summary>
Public Class clsHPrintShikomi
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc                 '帳票機能クラス

    Protected Const pro_conTimekbnMax As Integer = 7   '１日の時間区分の最大値

    ''' <summary>
    ''' 作成資料の条件項目定義
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>施設名称 </summary>
        Public srtShisetsu As CdtnSub_No
        ''' <summary>献立名称 </summary>
        Public srtEda As CdtnSub_No
        ''' <summary>期間</summary>
        Public srtDate As CdtnSub_RangeDt
        ''' <summary>時間区分(複数) </summary>
        Public intTimeKbn() As Integer
        ''' <summary>アレルギーマーク有無 </summary>
        Public blnAlrMark As Boolean
    End Structure

    ''' <summary>作成資料の条件項目 </summary>
    Protected pro_srtCdtn As New srtCdtn

    ''' <summary>印刷情報(時間区分毎)</summary>
    Protected pro_PrintInfo As New ArrayList
    ''' <summary>食種情報</summary>
    Protected pro_HgShokushuInfo As New ArrayList
    ''' <summary>献立枝番</summary>
    Protected pro_KondateEda As New Hashtable

    ''' <summary>印刷情報定義(印刷データの保持変数)
    ''' <para>Key:時間区分</para></summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintInfo
        ''' <summary>キー(有効データ格納時の再設定用に使用)</summary>
        Public strKey As String
        ''' <summary>ヘッダー(時間区分 + 時間区分略称)</summary>
        Public strHeader As String
        ''' <summary>料理区分毎情報(利用方法様の定義 時間区分1種 : 調理分類1種)</summary>
        Public PrintInfoGD As SortedList(Of String, ArrayList)
    End Structure

    ''' <summary>
    ''' This class builds rows only with ryo (dish heading) and shn (food item). A row's intKbn
    ''' decides both how fncCreatePrintInfoRow fills it and how subOutputListData and
    ''' subShiyouryouGoukei treat it.
    ''' </summary>
    Protected Enum c_data_kbn
        tmk = 1
        ryo = 2
        shn = 3
        spc = 4
    End Enum

    ''' <summary>ヘッダー項目の列</summary>
    Private Enum c_header_col
        ''' <summary>
        ''' Sheet column numbers used by subOvrHeadItemSet. Members may share a value because their
        ''' items sit on different rows, e.g. title and sel both use column 5, on rows 1 and 3.
        ''' ouin_off_x and ouin_off_y are passed as the offsets to subHeadItemSetOuin_S.
        ''' </summary>
        title = 5
        shisetsu = 1
        konDate = 1
        sel = 5
        shokushu = 5
        print_date = 20
        ouin = 14
        ouin_off_x = 2
        ouin_off_y = 0
    End Enum

    ''' <summary>明細の行・列</summary>
    Private Enum c_list
        ''' <summary>
        ''' row_start_item (7) is the detail start row set in fncOvrInitBefore, and row_max_m (58)
        ''' is the threshold in subPageFormat. The same 64 and 58 also appear as literals in
        ''' subNewPageTimeKbn and subOutputData, so a layout change has to update both places.
        ''' </summary>
        row_start_header = 1
        row_start_m_header = 5
        row_start_item = 7
        row_max = 64
        row_max_m = 58
        col_max = 20
        col_shs_max = 4
        col_header_m_start = 17
        col_header_m_end = 20
    End Enum

    ''' <summary>明細の列</summary>
    Private Enum c_list_col
        ''' <summary>
        ''' Describes the first 食種 block. subOutputListData writes these positions with literals and
        ''' shifts each later block right by 4 columns, so block i uses columns 5+4i to 8+4i. Name
        ''' and per-person grams share column 5 because the name sits in header row 5 and the grams
        ''' in detail rows.
        ''' </summary>
        time = 1
        ryo_nm = 2
        total = 3
        total_tani = 4
        shs1_name = 5
        shs1_hitori = 5
        shs1_hitori_tani = 6
        shs1_siyou = 7
        shs1_siyou_tani = 8
    End Enum

    ''' <summary>印刷情報1行 (料理名 + 食品名)</summary>
    Protected Structure srtPrintInfoRow
        ''' <summary>区分　料理名の場合2、食品の場合3</summary>
        Public intKbn As c_data_kbn
        '料理名
        Public strKonNm As String
        '食品群
        Public intShokuhinGun As Integer
        '食品コード
        Public intShokuhinCode As Integer
        '食品枝番
        Public strShokuhinEda As String
        'アレルギーフラグ
        Public blnAlrFlg As Boolean
        '一人分量(g)
        Public dblHitoriBunG As Double
        '一人分量
        Public dblHitoriBun As Double
        '一人分量単位名
        Public strHitoriTaniNm As String
        '一人分量単位コード
        Public intHitoriTaniCd As Integer
        '使用量単位
        Public strShiyouTani As String
        '合計使用量
        Public dblShiyouryo As Double
        '合計使用量(g)
        Public dblShiyouryoG As Double
        '使用量計算用換算値
        Public dblKanzan As Double
        '食種単位丸め対応表示用使用量
        Public dblDispShiyouryou As Double
        '食種毎情報
        ''' <summary>Key を食種区分とする hash</summary>
        Public htShokushu As Hashtable
    End Structure

    ''' <summary>印刷情報種別1行 (食種) </summary>
    Protected Structure srtPrintInfoRowShokushu
        '施設番号
        Public intShisetsu As Integer
        '食種区分
        Public intShokushu As Integer
        '時間区分
        Public intTimeKbn As Integer
        '食数
        Public intShokusuu As Integer
        '一人分量単位コード
        Public intHitoriBunTanicd As Integer
        '一人分量単位名
        Public strHitoriBunTani As String
        '一人分量
        Public dblHitoriBun As Double
        '一人分量g
        Public dblHitoriBunG As Double
        '使用量単位
        Public strShiyouryouTani As String
        '合計使用量
        Public dblShiyouryou As Double
        '使用量計算用換算値
        Public dblKanzan As Double
        '食種単位丸め対応表示用使用量
        Public dblDispShiyouryou As Double
    End Structure

    ''' <summary>1ページ当りの印刷用食種情報定義 </summary>
    Protected Structure srtShokusuInfo
        '食種区分
        Public intShokushu As Integer
        ''' <summary>
        ''' Written as the column heading in row 5 by subOutputData. It is filled from the 食種名
        ''' column via ToString, so a DBNull name becomes an empty heading.
        ''' </summary>
        Public strShokushuNm As String
        '印刷フラグ
        Public blnPrint As Boolean
    End Structure

    '-------------------------------------------------------------------------------
    'コンストラクタ＆デストラクタ
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base class is given the form before the helper is created, and the helper receives
        ' this instance.
        MyBase.New(prm_form)
        Me.pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    'クラス外から利用データをセット
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer _
                               , ByVal prm_strShisetsuNm As String _
                               , ByVal prm_strDateS As String _
                               , ByVal prm_strDateE As String _
                               , ByVal prm_intShokushuNo As Integer _
                               , ByVal prm_strShokushuNm As String _
                               , ByVal prm_intSelNo As Integer _
                               , ByVal prm_strSelNm As String _
                               , ByVal prm_intTimeKbn() As Integer _
                               , ByVal prm_blnAlrMark As Boolean)

        '条件項目の設定
        Me.pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        Me.pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        ' srtEda.intNo sets the 献立枝番 filter in fncOvrGetDataTable: 0 or more selects exactly that
        ' value, and a negative value selects every 献立枝番 above it.
        Me.pro_srtCdtn.srtEda.intNo = prm_intSelNo
        Me.pro_srtCdtn.srtEda.strNm = prm_strSelNm
        ' The date strings go unchanged into subInsUseRyoCalc and, with quotes doubled, into the
        ' BETWEEN on 使用日. They must therefore be in a form the database compares correctly as
        ' text.
        Me.pro_srtCdtn.srtDate.strS = prm_strDateS
        Me.pro_srtCdtn.srtDate.strE = prm_strDateE
        ' The array reference is stored, not copied. fncOvrGetDataTable joins it with commas for
        ' its IN lists, so it must be set before data is fetched.
        Me.pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        Me.pro_srtCdtn.blnAlrMark = prm_blnAlrMark

    End Sub

    ''' <summary>
    ''' オーバーライド共通前処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' The base result is returned unchanged. Between the two steps, the detail rows are
            ' set to begin at row 7 (c_list.row_start_item).
            Dim blnRtn As Boolean = MyBase.fncOvrInitBefore()

            'ページ内行数セット
            Me.subSetRowStart(c_list.row_start_item)

            Return blnRtn

        Catch ex As clsShard.ThrowException
            ' A ThrowException raised deeper down gets this class and method appended to its trail
            ' by subAddKeiro and is rethrown as is. The methods below use the same pair of
            ' catches.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped into a ThrowException carrying its message, the
            ' original as inner exception, and this class and method. Callers therefore see a
            ' single exception type.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function


    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            '食種区分(食種数)を保持
            Dim strWhere As String = ""
            Dim strTimeKbn As String = ""
            '-----------------------------------
            'SQL文の作成
            strWhere = ""
            ' The 食種 list is selected by 発注グループ番号, using the facility number from the conditions,
            ' and is limited to the chosen time divisions.
            strWhere += String.Format(" M_施設.発注グループ番号={0} ", Me.pro_srtCdtn.srtShisetsu.intNo)

            '時間区分複数対応
            strTimeKbn = String.Join(",", Me.pro_srtCdtn.intTimeKbn)
            ' The array is joined here without a Nothing check, so subSetCondition must have
            ' supplied one with at least one value; e.g. {1,3} becomes IN (1,3). A Nothing array
            ' makes String.Join throw.
            strWhere += String.Format(" AND M_施設時間.時間区分 IN ({0}) ", strTimeKbn)

            ' Each returned row becomes one srtShokusuInfo with blnPrint False. The order of these
            ' rows is the order in which 食種 column blocks later appear on the pages.
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print109_yti _
                                                              , "", strWhere, "", "", "", clsEnum.e_db_kind.Main)

                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim stShokushu As New srtShokusuInfo
                    ' 食種区分 goes through CStr and Integer.Parse, so a DBNull or non-numeric value
                    ' raises an exception that the catch wraps.
                    stShokushu.intShokushu = Integer.Parse(CStr(dt.Rows(i).Item("食種区分")))
                    stShokushu.strShokushuNm = dt.Rows(i).Item("食種名").ToString
                    stShokushu.blnPrint = False
                    Me.pro_HgShokushuInfo.Add(stShokushu)
                Next
            End Using

            'V_使用量計算ワークに抽出条件に一致するデータを抽出
            Dim strWkUse As String = ""
            ' Refills the work table W_使用量計算 for the facility and date range. The zero-usage
            ' cleanup and the detail query below both read that table, so this call must come
            ' first.
            Call Me.pro_clsCom.subInsUseRyoCalc(Me.pro_srtCdtn.srtShisetsu.intNo _
                                           , Me.pro_srtCdtn.srtDate.strS _
                                           , Me.pro_srtCdtn.srtDate.strE _
                                           , "" _
                                           , CType(-1, clsEnum.e_hacchu_kbn) _
                                           , True _
                                           , False _
                                           , True)
            ' The table name carries the clsShard.pub_strWkPlace prefix, the same prefix the
            ' detail query puts in its FROM clause.
            strWkUse = clsShard.pub_strWkPlace & "W_使用量計算"
            Dim arrRowNo() As String = Nothing
            Dim RowNo As Integer = -1
            Dim Sql As String = ""
            ' Totals 使用量g1 to g5 per facility, time division, 食種, 献立枝番, date and dish. This
            ' exposes every dish whose usage sums to 0 for a 食種.
            Sql = "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, SUM(使用量g1 + 使用量g2 + 使用量g3 + 使用量g4 + 使用量g5) [使用量] " & vbCrLf
            Sql &= "FROM [{0}] " & vbCrLf
            Sql &= "GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号 "
            Sql = String.Format(Sql, strWkUse)
            'V_使用量計算ワーク作成(使用量0の場合は削除対象となる)
            Using dt As DataTable = pro_clsDb.fncGetQueryData(Sql, "", clsEnum.e_db_kind.Main)
                ' One DELETE is built per zero-total group. It removes all work rows of that
                ' group, so the detail query no longer returns that dish for that 食種 and neither
                ' its heading nor its meal count prints. The date text has its quotes doubled so
                ' it stays one literal.
                Dim strDelSql As String = "DELETE FROM [{0}] WHERE 施設番号={1} AND 時間区分={2} AND 食種区分={3} AND 献立枝番={4} AND 献立日='{5}' AND 料理番号={6} "
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)
                    If dr("使用量") = 0 Then   '食種ごとの使用量が0なら削除
                        RowNo += 1
                        ' The array grows by one slot per match through ReDim Preserve. It stays
                        ' Nothing when no group totals 0, which is what the check after the loop
                        ' tests.
                        ReDim Preserve arrRowNo(RowNo)
                        arrRowNo(RowNo) = String.Format(strDelSql, strWkUse, dr("施設番号"), dr("時間区分"), dr("食種区分"), dr("献立枝番"), Replace(dr("献立日").ToString, "'", "''"), dr("料理番号"))
                    End If
                Next
            End Using
            ' All deletes are sent in one fncDbExec call, and only when at least one was built.
            If IsNothing(arrRowNo) = False Then Call Me.pro_clsDb.fncDbExec(arrRowNo, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)   'バッチで更新

            '-----------------------------------
            'SQL文の作成

            Dim strDate As String = ""
            ' UC is the alias given to the work table in the FROM clause, and every condition
            ' below is qualified with it.
            Dim tblUseCalc As String = "UC"
            strWhere = ""
            ' The date range applies to 使用日, not 献立日. The select returns 使用日 under the name 献立日,
            ' so the dates the report groups and prints by are usage dates.
            strDate = " {2}.使用日 BETWEEN '{0}' AND '{1}' " & Environment.NewLine
            strWhere += String.Format(strDate, Replace(Me.pro_srtCdtn.srtDate.strS, "'", "''") _
                                       , Replace(Me.pro_srtCdtn.srtDate.strE, "'", "''") _
                                       , tblUseCalc)

            ' E.g. intNo 2 gives 献立枝番 = 2, and intNo -1 gives 献立枝番 > -1, which takes every
            ' non-negative 献立枝番.
            If Me.pro_srtCdtn.srtEda.intNo >= 0 Then   '献立枝番へ反映
                strDate = "AND {1}.献立枝番 = {0} " & Environment.NewLine
            Else
                strDate = "AND {1}.献立枝番 > {0} " & Environment.NewLine
            End If
            strWhere += String.Format(strDate, Me.pro_srtCdtn.srtEda.intNo _
                                       , tblUseCalc)

            ' The time filter is added only when the array is set and joins to non-empty text. It
            ' applies to 使用時間区分, which the select returns as 時間区分.
            If IsNothing(Me.pro_srtCdtn.intTimeKbn) = False Then
                strTimeKbn = String.Join(",", Me.pro_srtCdtn.intTimeKbn)
                If strTimeKbn <> "" Then
                    strDate = "AND {1}.使用時間区分 IN ({0}) " & Environment.NewLine
                    strWhere += String.Format(strDate, strTimeKbn _
                                       , tblUseCalc)
                End If
            End If

            Dim strSQL As String = ""
            strSQL = "SELECT UC.施設番号 " & Environment.NewLine
            ' 使用時間区分 and 使用日 come back as 時間区分 and 献立日, the names subOvrDataSet and
            ' fncCreatePrintInfoRow read. The work table's own 時間区分 and 献立日 appear only in the
            ' ORDER BY.
            strSQL += ", UC.使用時間区分 [時間区分] " & Environment.NewLine
            strSQL += ", UC.食種区分 " & Environment.NewLine
            strSQL += ", UC.献立枝番 " & Environment.NewLine
            strSQL += ", UC.使用日 [献立日] " & Environment.NewLine
            strSQL += ", UC.連番 " & Environment.NewLine
            strSQL += ", UC.調理形態大分類 " & Environment.NewLine
            strSQL += ", UC.調理形態小分類 " & Environment.NewLine
            strSQL += ", UC.料理番号" & Environment.NewLine
            strSQL += ", UC.料理名 " & Environment.NewLine
            strSQL += ", UC.食品群 " & Environment.NewLine
            strSQL += ", UC.食品コード " & Environment.NewLine
            strSQL += ", UC.食品枝番 " & Environment.NewLine
            ' NULLs from the left-joined masters are turned into empty strings or defaults, so a
            ' food missing from M_食品 still yields a row with an empty 呼び名.
            strSQL += ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名] " & Environment.NewLine
            strSQL += ", UC.一人分量単位 " & Environment.NewLine
            strSQL += ", UC.一人分量 " & Environment.NewLine
            strSQL += ", UC.一人分量g " & Environment.NewLine
            strSQL += ", UC.使用量単位 " & Environment.NewLine
            strSQL += ", UC.合計使用量 " & Environment.NewLine
            strSQL += ", UC.合計使用量g " & Environment.NewLine
            strSQL += ", UC.使用量g1 " & Environment.NewLine
            strSQL += ", UC.使用量g2 " & Environment.NewLine
            strSQL += ", UC.使用量g3 " & Environment.NewLine
            strSQL += ", UC.使用量g4 " & Environment.NewLine
            strSQL += ", UC.使用量g5 " & Environment.NewLine
            strSQL += ", UC.人数1,UC.人数2,UC.人数3,UC.人数4,UC.人数5 " & Environment.NewLine
            ' 人数計 is the sum of 人数1 to 人数5, each cast to integer. fncCreatePrintInfoRow uses it as
            ' the meal count on a dish heading.
            strSQL += ", CAST(UC.人数1 as integer)+CAST(UC.人数2 as integer)+CAST(UC.人数3 as integer)+CAST(UC.人数4 as integer)+CAST(UC.人数5 as integer) [人数計] " & Environment.NewLine
            strSQL += ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" & Environment.NewLine
            ' アレルギーフラグ is '1' when the food itself is linked to any allergy item with 表示フラグ 1,
            ' otherwise '0'.
            strSQL += ", CASE WHEN EXISTS( "
            strSQL += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA "
            strSQL += "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード "
            strSQL += "     WHERE UC.食品群 = MA.食品群 AND UC.食品コード = MA.食品コード AND UC.食品枝番 = MA.食品枝番 AND MAK.表示フラグ = 1) "
            strSQL += "     THEN '1' ELSE '0' END [アレルギーフラグ] " & Environment.NewLine

            ' 複合食品アレルギーフラグ applies the same test through M_複合食品: it is '1' when any component of a
            ' compound food has such an allergy item. fncCreatePrintInfoRow marks the row when
            ' either flag is 1.
            strSQL += ", CASE WHEN EXISTS( "
            strSQL += "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS "
            strSQL += "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 "
            strSQL += "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード "
            strSQL += "     WHERE  UC.食品群 = FS.食品群 AND UC.食品コード = FS.食品コード AND UC.食品枝番 = FS.食品枝番 AND MAK.表示フラグ = 1) "
            strSQL += "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & Environment.NewLine


            ' A unit code of 1 to 4 picks the matching 単位 column of M_食品. Any other code falls
            ' back to 'g' for the per-person unit, but to an empty string for the usage unit
            ' below.
            strSQL += ", CASE WHEN UC.一人分量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & Environment.NewLine
            strSQL += "       WHEN UC.一人分量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & Environment.NewLine
            strSQL += "       WHEN UC.一人分量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & Environment.NewLine
            strSQL += "       WHEN UC.一人分量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & Environment.NewLine
            strSQL += "  ELSE 'g' END [一人分量単位名] " & Environment.NewLine
            strSQL += ", CASE WHEN UC.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & Environment.NewLine
            strSQL += "  ELSE '' END [使用量単位名] " & Environment.NewLine
            strSQL += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" & Environment.NewLine
            ' 使用量換算 follows the usage unit the same way and uses 1 when the code is outside 1 to 4
            ' or the master value is NULL. subShiyouryouGoukei and subOutputListData divide gram
            ' usage by it; e.g. 2500 with a factor of 1000 prints 2.5.
            strSQL += ", CASE WHEN UC.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 1 ELSE SM.換算1 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 1 ELSE SM.換算2 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 1 ELSE SM.換算3 END)" & Environment.NewLine
            strSQL += "       WHEN UC.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 1 ELSE SM.換算4 END)" & Environment.NewLine
            strSQL += "  ELSE 1 END [使用量換算] " & Environment.NewLine
            ' 調理形態表示順 adds 4000 when 使用日 differs from 献立日, then adds the master 表示順, or 2000 plus
            ' 調理形態大分類 when no master row joined. E.g. a same-day dish with no master row and 大分類 3
            ' gets 2003; a dish used on another date with 表示順 15 gets 4015. subOvrDataSet pads
            ' this to four digits as the group key.
            strSQL += ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順]" & Environment.NewLine

            ' {0} becomes clsShard.pub_strWkPlace and {1} the WHERE text built above, in the
            ' String.Format at the end.
            strSQL += " FROM [{0}W_使用量計算] UC " & Environment.NewLine
            strSQL += " LEFT JOIN M_食品 SM " & Environment.NewLine
            strSQL += "       ON UC.食品群 = SM.食品群" & Environment.NewLine
            strSQL += "       AND UC.食品コード = SM.食品コード" & Environment.NewLine
            strSQL += "       AND UC.食品枝番 = SM.食品枝番" & Environment.NewLine
            strSQL += " LEFT JOIN M_食種 SKS " & Environment.NewLine
            strSQL += "       ON UC.食種区分 = SKS.食種区分" & Environment.NewLine
            strSQL += " LEFT JOIN M_時間区分 JKN " & Environment.NewLine
            strSQL += "       ON UC.使用時間区分 = JKN.時間区分" & Environment.NewLine
            ' Only the major-class row (小分類 0) with a non-empty 調理形態名 is joined. Otherwise the CK
            ' columns are NULL and the fallbacks in the select apply.
            strSQL += " LEFT JOIN M_調理形態 CK " & Environment.NewLine
            strSQL += "       ON UC.調理形態大分類 = CK.調理形態大分類" & Environment.NewLine
            strSQL += "       AND CK.調理形態小分類 = 0" & Environment.NewLine
            strSQL += "       AND CK.調理形態名 <> '' " & Environment.NewLine

            strSQL += "WHERE {1} " & Environment.NewLine
            ' Rows are grouped by date, time division, facility, 食種 and 献立枝番 before dishes.
            ' subOvrDataSet depends on this because it starts a new dish, time division or page
            ' only when these values change between consecutive rows. A dish served to several 食種
            ' therefore arrives once per 食種 and is merged by name later.
            strSQL += " ORDER BY UC.使用日 " & Environment.NewLine

            strSQL += "        , UC.使用時間区分 " & Environment.NewLine
            strSQL += "        , UC.献立日 " & Environment.NewLine
            strSQL += "        , UC.時間区分 " & Environment.NewLine
            strSQL += "        , UC.施設番号 " & Environment.NewLine
            strSQL += "        , UC.食種区分 " & Environment.NewLine
            strSQL += "        , UC.献立枝番 " & Environment.NewLine
            ' For a missing cooking-form row the sort uses 9900 plus 大分類, while the returned
            ' 調理形態表示順 uses 2000. Grouping in subOvrDataSet reads the returned column.
            strSQL += "        , CASE WHEN CK.調理形態名 IS NULL THEN (9900 + UC.調理形態大分類) ELSE CK.表示順 END " & Environment.NewLine
            strSQL += "        , UC.料理番号 " & Environment.NewLine
            ' 料理内表示番号 fixes the order of food items within a dish, which is the order they are
            ' added to the dish list.
            strSQL += "        , UC.料理内表示番号 " & Environment.NewLine

            strSQL = String.Format(strSQL, clsShard.pub_strWkPlace, strWhere)
            ' The caller receives only this table. The 食種 list and the work-table cleanup above
            ' are side effects that subOvrDataSet relies on.
            Return Me.pro_clsDb.fncGetQueryData(strSQL, "", clsEnum.e_db_kind.Main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目の設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer = 0

            ' Row 1 takes the title at column 5 and the item from subHeadItemSetOuin_S at column
            ' 14 with offsets 2 and 0. Row 2 takes the facility name, and row 3 the print date at
            ' column 20 and the 献立枝番 selection name at column 5.
            intRow = 1
            Me.subHeadItemSetTitle(c_header_col.title, intRow, "")
            Me.subHeadItemSetOuin_S(c_header_col.ouin, intRow, c_header_col.ouin_off_x, c_header_col.ouin_off_y)

            intRow += 1
            Me.subHeadItemSetItem(c_header_col.shisetsu, intRow, Me.pro_srtCdtn.srtShisetsu.strNm, False)

            intRow += 1
            Me.subHeadItemSetPrintDate(c_header_col.print_date, intRow)
            Me.subHeadItemSetItem(c_header_col.sel, intRow, Me.pro_srtCdtn.srtEda.strNm, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 明細行数に合わせて行を追加
    ''' </summary>
    ''' <param name="prm_RowCnt">明細行数</param>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Dim lngCnt As Long

        Try
            ' Only detail counts above 58 add rows. The loop runs from 59 to the count, so a count
            ' of 70 inserts 12 copied rows. Each call passes the two rows just after the detail
            ' start row returned by fncGetRowStart.
            If prm_RowCnt > c_list.row_max_m Then
                For lngCnt = 59 To prm_RowCnt
                    Me.subRowInsertCopied(Me.fncGetRowStart() + 1, Me.fncGetRowStart() + 2)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 印刷情報の作成
    ''' </summary>
    ''' <param name="prm_strKey">キー</param>
    ''' <param name="prm_strHeader">ヘッダー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintInfo(ByVal prm_strKey As String, ByVal prm_strHeader As String) As srtPrintInfo

        Try
            ' strKey keeps the time division as text and strHeader its abbreviation, which is
            ' printed in column 1. The SortedList starts empty and is filled by subSetTimekbnInfo;
            ' its string keys keep groups in ascending display order.
            Return New srtPrintInfo With {.strKey = prm_strKey, _
                                          .strHeader = prm_strHeader, _
                                          .PrintInfoGD = New SortedList(Of String, ArrayList)}

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 印刷情報1行の作成
    ''' </summary>
    ''' <param name="prm_intKbn">区分</param>
    ''' <param name="prm_dtRow">データ行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintInfoRow(ByVal prm_intKbn As c_data_kbn, ByVal prm_dtRow As DataRow) As srtPrintInfoRow

        Dim srtRow As srtPrintInfoRow
        Dim srtShokushuRyo As srtPrintInfoRowShokushu
        Dim dblShiyouryo As Double
        Dim srtShokushuShn As srtPrintInfoRowShokushu

        Try
            srtRow = New srtPrintInfoRow
            srtRow.intKbn = prm_intKbn

            ' A dish heading gets only its name and one 食種 entry holding facility, time division
            ' and 人数計 as the meal count. A food row gets the food key, amounts, units and one 食種
            ' entry with the same amounts. A new row thus holds exactly one 食種, and
            ' subSetTimekbnInfo merges in more.
            Select Case prm_intKbn
                Case c_data_kbn.ryo
                    '料理名
                    srtRow.strKonNm = prm_dtRow("料理名").ToString
                    srtShokushuRyo = New srtPrintInfoRowShokushu
                    srtShokushuRyo.intShisetsu = Integer.Parse(CStr(prm_dtRow("施設番号")))
                    srtShokushuRyo.intShokushu = Integer.Parse(CStr(prm_dtRow("食種区分")))
                    srtShokushuRyo.intTimeKbn = Integer.Parse(CStr(prm_dtRow("時間区分")))
                    srtShokushuRyo.intShokusuu = Integer.Parse(CStr(prm_dtRow("人数計")))
                    srtRow.htShokushu = New Hashtable
                    ' The key is a boxed Integer, and lookups elsewhere pass Integer values; a key
                    ' of another numeric type would not match in the Hashtable.
                    srtRow.htShokushu.Add(Integer.Parse(CStr(prm_dtRow("食種区分"))), srtShokushuRyo)

                Case c_data_kbn.shn
                    '食品
                    srtRow.strKonNm = prm_dtRow("呼び名").ToString
                    srtRow.intShokuhinGun = Integer.Parse(CStr(prm_dtRow("食品群")))
                    srtRow.intShokuhinCode = Integer.Parse(CStr(prm_dtRow("食品コード")))
                    srtRow.strShokuhinEda = prm_dtRow("食品枝番").ToString
                    srtRow.dblHitoriBunG = Double.Parse(CStr(prm_dtRow("一人分量g")))
                    srtRow.dblHitoriBun = CDbl(prm_dtRow("一人分量").ToString)
                    srtRow.intHitoriTaniCd = Integer.Parse(CStr(prm_dtRow("一人分量単位")))
                    srtRow.strHitoriTaniNm = prm_dtRow("一人分量単位名").ToString
                    srtRow.strShiyouTani = prm_dtRow("使用量単位名").ToString
                    srtRow.dblKanzan = Double.Parse(CStr(prm_dtRow("使用量換算")))
                    ' The row's gram usage is the sum of the five usage columns; e.g. 100, 50, 0,
                    ' 0 and 0 give 150. It is stored both on the row and in its 食種 entry.
                    dblShiyouryo = Double.Parse(CStr(prm_dtRow("使用量g1"))) _
                                 + Double.Parse(CStr(prm_dtRow("使用量g2"))) _
                                 + Double.Parse(CStr(prm_dtRow("使用量g3"))) _
                                 + Double.Parse(CStr(prm_dtRow("使用量g4"))) _
                                 + Double.Parse(CStr(prm_dtRow("使用量g5")))
                    srtRow.dblShiyouryo = dblShiyouryo

                    ' This entry leaves meal count, facility and time division at zero. Later code
                    ' treats a Nothing strHitoriBunTani as "no entry for this 食種", and here it is
                    ' set from the row.
                    srtShokushuShn = New srtPrintInfoRowShokushu
                    srtShokushuShn.dblHitoriBunG = srtRow.dblHitoriBunG
                    srtShokushuShn.dblHitoriBun = srtRow.dblHitoriBun
                    srtShokushuShn.intHitoriBunTanicd = srtRow.intHitoriTaniCd
                    srtShokushuShn.strHitoriBunTani = srtRow.strHitoriTaniNm
                    srtShokushuShn.dblShiyouryou = dblShiyouryo
                    srtShokushuShn.strShiyouryouTani = srtRow.strShiyouTani
                    srtShokushuShn.dblKanzan = srtRow.dblKanzan
                    srtRow.htShokushu = New Hashtable
                    srtRow.htShokushu.Add(Integer.Parse(CStr(prm_dtRow("食種区分"))), srtShokushuShn)

                    'アレルギーフラグ
                    srtRow.blnAlrFlg = False
                    ' Or evaluates both sides, so both flag columns must parse as integers. The
                    ' mark is printed only when the blnAlrMark condition is also on.
                    If Integer.Parse(CStr(prm_dtRow("アレルギーフラグ"))) = 1 Or Integer.Parse(CStr(prm_dtRow("複合食品アレルギーフラグ"))) = 1 Then srtRow.blnAlrFlg = True
            End Select

            Return srtRow

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データ設定
    ''' </summary>
    ''' <param name="prm_dt">取得データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            ' The *Bk variables hold the previous row's keys. Their starting values make the first
            ' row count as a change of dish, time division and date.
            Dim strKonDateBk As String = ""
            Dim intShisetsuBk As Integer = -1
            Dim intTimeKbnBk As Integer = -1
            Dim intShokushuBk As Integer = -1
            Dim intEdaBk As Integer = -1
            Dim intRyoriNoBk As Integer = -1
            Dim strRyoriNmBk As String = ""
            Dim strChouriDaiBk As String = ""
            Dim strChouriShoBk As String = ""
            Dim srtInfo As New srtPrintInfo
            Dim srtRow As New srtPrintInfoRow
            Dim listRow As New ArrayList
            Dim listShokushu As New ArrayList
            Dim lngMeisaiCnt As Long = 0
            Dim htWork As New Hashtable
            Dim blnFind As Boolean = False
            Dim strChouriBrnDBk As String = ""

            ' The working 食種 list is a clone, so blnPrint can be set per date. Writes replace list
            ' elements, which leaves the entries of pro_HgShokushuInfo at False.
            listShokushu = CType(Me.pro_HgShokushuInfo.Clone(), ArrayList)

            For intIdx As Integer = 0 To prm_dt.Rows.Count - 1
                Dim drRow As DataRow = prm_dt.Rows(intIdx)
                Dim strKonDate As String = drRow("献立日").ToString
                Dim intShisetsu As Integer = Integer.Parse(CStr(drRow("施設番号")))
                Dim intTimeKbn As Integer = Integer.Parse(CStr(drRow("時間区分")))
                Dim intShokushu As Integer = Integer.Parse(CStr(drRow("食種区分")))
                Dim intEda As Integer = Integer.Parse(CStr(drRow("献立枝番")))
                Dim intRyoriNo As Integer = Integer.Parse(CStr(drRow("料理番号")))
                Dim strRyoriNm As String = drRow("料理名").ToString
                Dim strChouriDai As String = drRow("調理形態大分類").ToString.PadLeft(2, "0"c)
                Dim strChouriSho As String = drRow("調理形態小分類").ToString.PadLeft(2, "0"c)
                ' The grouping key is the display order padded to four digits, e.g. 15 becomes
                ' 0015. This makes the SortedList's string order match numeric order.
                Dim strChouriBrnD As String = drRow("調理形態表示順").ToString.PadLeft(4, "0"c)

                '料理が変わったら前の料理分を時間区分情報へ格納
                If intShisetsu <> intShisetsuBk Or strKonDate <> strKonDateBk Or intTimeKbn <> intTimeKbnBk _
                   Or intShokushu <> intShokushuBk Or intEda <> intEdaBk Or intRyoriNo <> intRyoriNoBk _
                   Or strRyoriNm <> strRyoriNmBk Then
                    ' When any dish key changes, the rows collected for the previous dish move
                    ' into the previous time division's groups, using the previous 食種 and display
                    ' order. No move happens on the first row, where nothing has been collected.
                    ' This must run before srtInfo is replaced below.
                    If strKonDateBk <> "" Then
                        Me.subSetTimekbnInfo(intShokushuBk, strChouriBrnDBk, lngMeisaiCnt, listRow, srtInfo.PrintInfoGD, listShokushu)
                    End If
                End If

                '日付または時間区分が変わった場合
                If strKonDate <> strKonDateBk Or intTimeKbn <> intTimeKbnBk Then
                    ' The finished time division is queued only once one has been started. Its
                    ' PrintInfoGD is the same SortedList the move above just filled.
                    If intTimeKbnBk <> -1 Then Me.pro_PrintInfo.Add(srtInfo)
                    If strKonDate <> strKonDateBk Then
                        ' On a date change the whole previous date is written and a new sheet page
                        ' begins. All per-date state is then reset: the queued time divisions, the
                        ' detail count, and the 食種 list, which is re-cloned without flags.
                        If strKonDateBk <> "" Then
                            '日付が変わったら出力して改ページ
                            Me.subOutputData(strKonDateBk, lngMeisaiCnt, listShokushu)
                            Me.subNewPage("Sheet1")
                            Me.pro_PrintInfo.Clear()
                            listShokushu.Clear()
                            lngMeisaiCnt = 0
                            listShokushu = CType(Me.pro_HgShokushuInfo.Clone(), ArrayList)
                        End If
                    End If
                End If

                If strKonDate <> strKonDateBk Or intTimeKbn <> intTimeKbnBk Then
                    ' A new date or time division starts an empty group, keyed by the time
                    ' division text with its abbreviation as header.
                    srtInfo = Me.fncCreatePrintInfo(drRow("時間区分").ToString, drRow("時間区分略称").ToString)
                End If

                '料理行の追加
                If intShisetsu <> intShisetsuBk Or strKonDate <> strKonDateBk Or intTimeKbn <> intTimeKbnBk _
                   Or intShokushu <> intShokushuBk Or intEda <> intEdaBk Or intRyoriNo <> intRyoriNoBk _
                   Or strRyoriNm <> strRyoriNmBk Then
                    ' A dish key change adds a heading row first, so every dish list starts with
                    ' its ryo row. subSetTimekbnInfo relies on this when it matches dishes by
                    ' name.
                    srtRow = Me.fncCreatePrintInfoRow(c_data_kbn.ryo, drRow)
                    listRow.Add(srtRow)
                End If

                '同一食品があれば使用量を加算
                blnFind = False
                ' If the current dish already holds the same food with the same unit code and
                ' per-person grams for this 食種, the five usage values are added to it instead of
                ' creating a new line. E.g. two rows of one food at 50 g per person with usages
                ' 500 and 300 leave one line with 800.
                For intRow As Integer = 0 To listRow.Count - 1
                    Dim srtWkRow As srtPrintInfoRow = CType(listRow(intRow), srtPrintInfoRow)
                    If Integer.Parse(CStr(drRow("食品群"))) = srtWkRow.intShokuhinGun _
                       And Integer.Parse(CStr(drRow("食品コード"))) = srtWkRow.intShokuhinCode _
                       And drRow("食品枝番").ToString = srtWkRow.strShokuhinEda Then
                        ' srtWkRow is a copy, but its htShokushu is the same Hashtable as in
                        ' listRow, so removing and re-adding the updated entry is enough. The
                        ' row's own dblShiyouryo is not changed.
                        Dim srtWkShokushu As srtPrintInfoRowShokushu = CType(srtWkRow.htShokushu(intShokushu), srtPrintInfoRowShokushu)
                        If Integer.Parse(CStr(drRow("一人分量単位"))) = srtWkShokushu.intHitoriBunTanicd _
                           And Double.Parse(CStr(drRow("一人分量g"))) = srtWkShokushu.dblHitoriBunG Then
                            srtWkShokushu.dblShiyouryou = srtWkShokushu.dblShiyouryou + Double.Parse(CStr(drRow("使用量g1")))
                            srtWkShokushu.dblShiyouryou = srtWkShokushu.dblShiyouryou + Double.Parse(CStr(drRow("使用量g2")))
                            srtWkShokushu.dblShiyouryou = srtWkShokushu.dblShiyouryou + Double.Parse(CStr(drRow("使用量g3")))
                            srtWkShokushu.dblShiyouryou = srtWkShokushu.dblShiyouryou + Double.Parse(CStr(drRow("使用量g4")))
                            srtWkShokushu.dblShiyouryou = srtWkShokushu.dblShiyouryou + Double.Parse(CStr(drRow("使用量g5")))
                            srtWkRow.htShokushu.Remove(intShokushu)
                            srtWkRow.htShokushu.Add(intShokushu, srtWkShokushu)
                            blnFind = True
                        End If
                    End If
                    If blnFind Then Exit For
                Next

                '食品行の追加
                If Not blnFind Then
                    ' Without a match the food becomes a new line holding its own single 食種 entry.
                    srtRow = Me.fncCreatePrintInfoRow(c_data_kbn.shn, drRow)
                    listRow.Add(srtRow)
                End If

                intShisetsuBk = intShisetsu
                strKonDateBk = strKonDate
                intTimeKbnBk = intTimeKbn
                intShokushuBk = intShokushu
                intEdaBk = intEda
                intRyoriNoBk = intRyoriNo
                strRyoriNmBk = strRyoriNm
                strChouriDaiBk = strChouriDai
                strChouriShoBk = strChouriSho
                strChouriBrnDBk = strChouriBrnD

                ' When the progress step returns False the sub ends at once, skipping the final
                ' move and output below.
                If Not Me.fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            ' After the loop, the last dish, time division and date are still pending. They are
            ' flushed in the same order as on a change: rows into the group, the group into
            ' pro_PrintInfo, then output.
            Me.subSetTimekbnInfo(intShokushuBk, strChouriBrnDBk, lngMeisaiCnt, listRow, srtInfo.PrintInfoGD, listShokushu)
            Me.pro_PrintInfo.Add(srtInfo)
            Me.subOutputData(strKonDateBk, lngMeisaiCnt, listShokushu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 料理単位の明細を時間区分情報へ格納
    ''' </summary>
    ''' <param name="prm_intShokushu">食種区分</param>
    ''' <param name="prm_strChouriBrnD">調理形態表示順</param>
    ''' <param name="prm_lngMeisaiCnt">明細行数</param>
    ''' <param name="prm_ListPrintInfoRow">料理単位の明細</param>
    ''' <param name="prm_PrintInfoGD">調理形態毎の明細</param>
    ''' <param name="prm_ListPrintShokushu">食種情報</param>
    ''' <remarks></remarks>
    Protected Sub subSetTimekbnInfo(ByVal prm_intShokushu As Integer _
                                    , ByVal prm_strChouriBrnD As String _
                                    , ByRef prm_lngMeisaiCnt As Long _
                                    , ByRef prm_ListPrintInfoRow As ArrayList _
                                    , ByRef prm_PrintInfoGD As SortedList(Of String, ArrayList) _
                                    , ByRef prm_ListPrintShokushu As ArrayList)

        ' Merges one dish, a ryo row plus its shn rows, into the display-order group of the
        ' current time division. Either the group is new, or it exists without a dish of that
        ' name, or a same-named dish is already there and the new rows are folded into it.
        ' prm_lngMeisaiCnt counts the lines that will print, prm_ListPrintShokushu flags the 食種
        ' that appear, and the input list is cleared at the end for the next dish.
        Try
            Dim blnFind As Boolean = False
            Dim blnUpdate As Boolean = False
            Dim listGD As New ArrayList
            Dim listNew As New ArrayList
            Dim blnAdd As Boolean

            If prm_PrintInfoGD.ContainsKey(prm_strChouriBrnD) Then
                '同じ料理名が既にあるか
                Dim listGroup As ArrayList = prm_PrintInfoGD(prm_strChouriBrnD)
                ' Searches the group's dish lists for a heading with the same name. Only the first
                ' pair of ryo rows is compared, since the inner loop exits after it whatever the
                ' result. When a match is found, listGD points at the matching dish list.
                For intIdx As Integer = 0 To listGroup.Count - 1
                    listGD = CType(listGroup(intIdx), ArrayList)
                    For Each srtOldRow As srtPrintInfoRow In listGD
                        For Each srtNewRow As srtPrintInfoRow In prm_ListPrintInfoRow
                            If srtOldRow.intKbn = c_data_kbn.ryo And srtNewRow.intKbn = c_data_kbn.ryo Then
                                If srtOldRow.strKonNm = srtNewRow.strKonNm Then blnFind = True
                                Exit For
                            End If
                        Next
                        If blnFind Then Exit For
                    Next
                    If blnFind Then Exit For
                Next

                ' Rows are sorted by 食種 before dish, so a same-named dish can arrive later from
                ' another 食種. Folding it in gives one printed dish with a column per 食種.
                If blnFind Then
                    '既存の料理へ集計
                    For Each srtNewRow As srtPrintInfoRow In prm_ListPrintInfoRow
                        blnAdd = True
                        For intRow As Integer = 0 To listGD.Count - 1
                            Dim srtOldRow As srtPrintInfoRow = CType(listGD(intRow), srtPrintInfoRow)

                            '料理行：食数を加算
                            If srtNewRow.intKbn = c_data_kbn.ryo And srtNewRow.intKbn = srtOldRow.intKbn Then
                                For Each intKey As Integer In srtNewRow.htShokushu.Keys
                                    If srtOldRow.htShokushu.ContainsKey(intKey) Then
                                        Dim srtOldShs As srtPrintInfoRowShokushu = CType(srtOldRow.htShokushu(intKey), srtPrintInfoRowShokushu)
                                        Dim srtNewShs As srtPrintInfoRowShokushu = CType(srtNewRow.htShokushu(intKey), srtPrintInfoRowShokushu)
                                        srtOldShs.intShokusuu += srtNewShs.intShokusuu
                                        srtOldRow.htShokushu.Remove(intKey)
                                        srtOldRow.htShokushu.Add(intKey, srtOldShs)
                                    Else
                                        srtOldRow.htShokushu.Add(intKey, srtNewRow.htShokushu(intKey))
                                        For intShs As Integer = 0 To prm_ListPrintShokushu.Count - 1
                                            Dim srtShs As srtShokusuInfo = CType(prm_ListPrintShokushu(intShs), srtShokusuInfo)
                                            If srtShs.intShokushu = intKey Then
                                                srtShs.blnPrint = True
                                                prm_ListPrintShokushu(intShs) = srtShs
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                                blnAdd = False
                                listGD(intRow) = srtOldRow
                                Exit For
                            End If

                            '食品行：使用量を加算
                            If srtNewRow.intKbn = c_data_kbn.shn And srtNewRow.intKbn = srtOldRow.intKbn Then
                                If srtNewRow.intShokuhinGun = srtOldRow.intShokuhinGun _
                                   And srtNewRow.intShokuhinCode = srtOldRow.intShokuhinCode _
                                   And srtNewRow.strShokuhinEda = srtOldRow.strShokuhinEda Then
                                    For Each intKey As Integer In srtNewRow.htShokushu.Keys
                                        If srtOldRow.htShokushu.ContainsKey(intKey) Then
                                            Dim srtOldShs As srtPrintInfoRowShokushu = CType(srtOldRow.htShokushu(intKey), srtPrintInfoRowShokushu)
                                            Dim srtNewShs As srtPrintInfoRowShokushu = CType(srtNewRow.htShokushu(intKey), srtPrintInfoRowShokushu)
                                            ' E.g. an existing 50 g per person and a new 60 g per
                                            ' person for the same 食種 do not merge here. Unless
                                            ' another line of that food with 60 g exists, the new
                                            ' row is appended as its own line.
                                            If srtOldShs.intHitoriBunTanicd = srtNewShs.intHitoriBunTanicd _
                                               And srtOldShs.dblHitoriBunG = srtNewShs.dblHitoriBunG Then
                                                srtOldShs.dblShiyouryou = srtOldShs.dblShiyouryou + srtNewShs.dblShiyouryou
                                                srtOldRow.htShokushu.Remove(intKey)
                                                srtOldRow.htShokushu.Add(intKey, srtOldShs)
                                                blnAdd = False
                                            End If
                                        Else
                                            srtOldRow.htShokushu.Add(intKey, srtNewRow.htShokushu(intKey))
                                            srtOldRow.dblShiyouryo = srtOldRow.dblShiyouryo + srtNewRow.dblShiyouryo
                                            blnAdd = False
                                        End If
                                    Next
                                    If Not blnAdd Then
                                        listGD(intRow) = srtOldRow
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' Rows that found no partner are appended to the matched dish, and each
                        ' counts as one more line.
                        If blnAdd Then
                            listGD.Add(srtNewRow)
                            prm_lngMeisaiCnt += 1
                        End If
                    Next
                Else
                    '同じ調理形態に料理を追加
                    Dim listAdd As ArrayList = prm_PrintInfoGD(prm_strChouriBrnD)
                    listAdd.Add(prm_ListPrintInfoRow.Clone())
                    For intShs As Integer = 0 To prm_ListPrintShokushu.Count - 1
                        Dim srtShs As srtShokusuInfo = CType(prm_ListPrintShokushu(intShs), srtShokusuInfo)
                        If srtShs.intShokushu = prm_intShokushu Then
                            srtShs.blnPrint = True
                            prm_ListPrintShokushu(intShs) = srtShs
                            Exit For
                        End If
                    Next
                    prm_lngMeisaiCnt += prm_ListPrintInfoRow.Count
                End If
            Else
                '新しい調理形態として追加
                listNew.Add(prm_ListPrintInfoRow.Clone())
                prm_PrintInfoGD.Add(prm_strChouriBrnD, listNew)
                For intShs As Integer = 0 To prm_ListPrintShokushu.Count - 1
                    Dim srtShs As srtShokusuInfo = CType(prm_ListPrintShokushu(intShs), srtShokusuInfo)
                    If srtShs.intShokushu = prm_intShokushu Then
                        srtShs.blnPrint = True
                        prm_ListPrintShokushu(intShs) = srtShs
                        Exit For
                    End If
                Next
                prm_lngMeisaiCnt += prm_ListPrintInfoRow.Count
            End If

            ' The caller's list is emptied for the next dish. The groups hold clones, so the
            ' stored rows remain.
            prm_ListPrintInfoRow.Clear()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 1日分のデータ出力(食種4件毎にページを分ける)
    ''' </summary>
    ''' <param name="prm_strDateH">献立日</param>
    ''' <param name="prm_lngMeisaiCnt">明細行数</param>
    ''' <param name="prm_ListPrintShokushu">食種情報</param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_strDateH As String, ByVal prm_lngMeisaiCnt As Long, ByVal prm_ListPrintShokushu As ArrayList)

        Dim arrPageShokushu() As srtShokusuInfo

        Try
            Dim intPageMax As Integer = 0
            Dim intSyou As Integer = 0
            Dim intAmari As Integer = 0
            Dim intPage As Integer = 0
            Dim intStart As Integer = 0
            Dim intShsCnt As Integer = 0
            Dim intWork As Integer = -1
            Dim srtShs As New srtShokusuInfo
            Dim intCol As Integer = 0
            Dim listPrint As New ArrayList

            '印刷対象の食種のみ抽出
            For Each srtItem As srtShokusuInfo In prm_ListPrintShokushu
                If srtItem.blnPrint Then listPrint.Add(srtItem)
            Next

            ' Display totals are computed once for the whole date, before any page is written,
            ' since every page prints the same food lines.
            Me.subShiyouryouGoukei()

            ' The page count is the number of flagged 食種 divided by 4, rounded up. 6 flagged 食種
            ' give 1 remainder 2, so 2 pages: the first with 食種 0 to 3, the second with 4 and 5.
            ' With none flagged, nothing is written for the date.
            intSyou = listPrint.Count \ 4
            intAmari = listPrint.Count Mod 4
            intPageMax = CInt(IIf(intAmari > 0, intSyou + 1, intSyou))

            For intPage = 0 To intPageMax - 1
                If intPage > 0 Then Me.subNewPage("Sheet1")
                intStart = 4 * intPage
                ' Each page gets a fresh four-slot array. Slots left unfilled on the last page
                ' keep default values; their lookups in subOutputListData find no entry unless a
                ' 食種区分 of 0 exists, so those blocks stay empty.
                arrPageShokushu = New srtShokusuInfo(3) {}

                ' The sheet is extended for the full detail count on every page, because each page
                ' repeats all dish and food lines with different 食種 columns.
                Me.subPageFormat(CInt(prm_lngMeisaiCnt))
                ' The date, formatted by fncGetYmdJp, goes to column 1 of row 3.
                Me.subDataItemSet(1, 3, Me.pro_clsDate.fncGetYmdJp(prm_strDateH, True, True), False, _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                '食種名の出力
                intShsCnt = 0
                For intIdx As Integer = intStart To listPrint.Count - 1
                    srtShs = CType(listPrint(intIdx), srtShokusuInfo)
                    ' 食種 names go to row 5 at columns 5, 9, 13 and 17, the first column of each
                    ' four-column block.
                    intCol = 5 + intShsCnt * 4
                    Me.subDataItemSet(intCol, 5, srtShs.strShokushuNm, False, _
                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                    arrPageShokushu(intShsCnt) = srtShs
                    intShsCnt += 1
                    If intShsCnt = 4 Then Exit For
                Next

                Me.subOutputListData(prm_lngMeisaiCnt, intStart, arrPageShokushu)
                Me.subNewPageLine(6, 20, 58, CInt(prm_lngMeisaiCnt), 0, False)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 食品毎の表示用合計使用量を算出
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subShiyouryouGoukei()

        Dim decWork As Decimal = 0
        Dim decHasu As Decimal = 0
        Dim decTotal As Decimal = 0

        Try
            ' For each food line, the displayed total sums all of its 食種, not only those on the
            ' page. Each part is grams divided by the row's 使用量換算, rounded to two places by
            ' fncHasuShori in mode sisyagonyu before adding. This is the same rule
            ' subOutputListData applies to each 食種 cell.
            For Each srtInfo As srtPrintInfo In Me.pro_PrintInfo
                For Each kvp As KeyValuePair(Of String, ArrayList) In srtInfo.PrintInfoGD
                    For intIdx As Integer = 0 To kvp.Value.Count - 1
                        Dim listRow As ArrayList = CType(kvp.Value(intIdx), ArrayList)
                        Dim listNew As New ArrayList
                        For Each srtRow As srtPrintInfoRow In listRow
                            Select Case srtRow.intKbn
                                Case c_data_kbn.shn
                                    decTotal = 0
                                    For Each intKey As Integer In srtRow.htShokushu.Keys
                                        Dim srtShs As srtPrintInfoRowShokushu = CType(srtRow.htShokushu(intKey), srtPrintInfoRowShokushu)
                                        If Not IsNothing(srtShs.strHitoriBunTani) Then
                                            ' CStr and Decimal.Parse turn the doubles into
                                            ' decimals. A 使用量換算 of 0 makes the division throw, and
                                            ' the catch wraps that exception.
                                            decWork = Decimal.Parse(CStr(srtShs.dblShiyouryou)) / Decimal.Parse(CStr(srtRow.dblKanzan))
                                            ' A positive value below 0.005 becomes 0.01 so a small
                                            ' amount never shows as zero. E.g. 1250 g and 3 g with
                                            ' factor 1000 give 1.25 and 0.003, shown as 1.25 and
                                            ' 0.01, for a total of 1.26.
                                            If CDbl(decWork) < 0.005 And decWork > 0 Then
                                                decHasu = 0.01D
                                            Else
                                                decHasu = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decWork, 2)
                                            End If
                                            decTotal += decHasu
                                        End If
                                    Next
                                    srtRow.dblDispShiyouryou = CDbl(decTotal)
                            End Select
                            ' Every row, changed or not, goes into a new list that replaces the
                            ' old one. srtRow is a copy of a structure, so a dblDispShiyouryou set
                            ' on it would otherwise be lost.
                            listNew.Add(srtRow)
                        Next
                        kvp.Value(intIdx) = listNew
                    Next
                Next
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 明細の出力
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">明細行数</param>
    ''' <param name="prm_intStart">開始食種位置</param>
    ''' <param name="prm_arrPageShokushu">ページ内の食種</param>
    ''' <remarks></remarks>
    Protected Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long, ByVal prm_intStart As Integer, ByVal prm_arrPageShokushu() As srtShokusuInfo)

        Try
            Dim intCol As Integer = 0
            Dim intRow As Integer = 0
            Dim strData As String = ""
            Dim dblData As Double = 0
            Dim decWork As Decimal = 0
            Dim decData As Decimal = 0
            Dim intTimeCnt As Integer = 0
            Dim blnWork As Boolean = False
            Dim intStart As Integer = 0
            Dim intWork As Integer = 0

            ' Lines start at the detail start row. pro_intRowCnt carries the next free row from
            ' one time division to the next, so all time divisions of the date follow one another.
            Me.pro_intRowCnt = Me.fncGetRowStart()
            intStart = prm_intStart

            ' pro_PrintInfo lists the date's time divisions in the order they were met, which is
            ' the query's order of 使用時間区分.
            For Each srtInfo As srtPrintInfo In Me.pro_PrintInfo
                intRow = Me.pro_intRowCnt

                '時間区分
                intCol = 1
                strData = srtInfo.strHeader
                Me.subDataItemSet(intCol, intRow, strData, False, _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                ' Each time division begins with its abbreviation in column 1 and a top border
                ' across columns 1 to 20.
                Me.subSetLineTop(intCol, 20, intRow, _
                                 CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                                 CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)

                For Each kvp As KeyValuePair(Of String, ArrayList) In srtInfo.PrintInfoGD
                    For intIdx As Integer = 0 To kvp.Value.Count - 1
                        Dim listRow As ArrayList = CType(kvp.Value(intIdx), ArrayList)
                        For Each srtRow As srtPrintInfoRow In listRow
                            ' This runs before each line with the row that line will use. On the
                            ' first row of a continuation page, the time-division text is
                            ' therefore written into column 1 beside the line.
                            Me.subNewPageTimeKbn(intRow, 1, srtInfo.strHeader)

                            Select Case srtRow.intKbn
                                Case c_data_kbn.ryo
                                    '料理名
                                    intCol = 2
                                    ' Dish names are framed in 【】 and passed through
                                    ' fncConvMaeRyoName, then printed in column 2 with a top
                                    ' border over columns 2 to 20.
                                    strData = "【" & srtRow.strKonNm & "】"
                                    strData = Me.fncConvMaeRyoName(strData)
                                    Me.subDataItemSet(intCol, intRow, strData, False, _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                                    Me.subSetLineTop(intCol, 20, intRow, _
                                                     CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                                                     CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)

                                    '食数
                                    For intShs As Integer = 0 To prm_arrPageShokushu.Length - 1
                                        ' Meal counts print as <n食> in column 7+4i for page slot
                                        ' i. A 食種 missing from the dish yields a default entry
                                        ' with count 0, so nothing prints.
                                        Dim srtShs As srtPrintInfoRowShokushu = CType(srtRow.htShokushu(prm_arrPageShokushu(intShs).intShokushu), srtPrintInfoRowShokushu)
                                        If srtShs.intShokusuu > 0 Then
                                            intCol = 7 + 4 * intShs
                                            strData = "<" & CStr(srtShs.intShokusuu) & "食>"
                                            Me.subDataItemSet(intCol, intRow, strData, False, _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                                        End If
                                    Next

                                Case c_data_kbn.shn
                                    '食品名
                                    intCol = 2
                                    Dim strMark As String = "　"
                                    ' The allergy mark replaces the leading full-width space only
                                    ' when both the report condition and the row flag are on.
                                    If Me.pro_srtCdtn.blnAlrMark And srtRow.blnAlrFlg Then strMark = clsShard.pub_strAryMark
                                    strData = strMark & srtRow.strKonNm
                                    Me.subDataItemSet(intCol, intRow, strData, False, _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                    '合計使用量
                                    intCol = 3
                                    ' Column 3 shows the display total from subShiyouryouGoukei,
                                    ' and column 4 the usage unit name.
                                    decData = Decimal.Parse(CStr(srtRow.dblDispShiyouryou))
                                    Me.subDataItemSet(intCol, intRow, CDbl(decData), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                    '合計使用量単位
                                    intCol = 4
                                    strData = srtRow.strShiyouTani
                                    Me.subDataItemSet(intCol, intRow, strData, False, _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                      CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                    '食種毎
                                    For intShs As Integer = 0 To prm_arrPageShokushu.Length - 1
                                        Dim srtShs As srtPrintInfoRowShokushu = CType(srtRow.htShokushu(prm_arrPageShokushu(intShs).intShokushu), srtPrintInfoRowShokushu)
                                        ' A 食種 absent from the food line yields a default
                                        ' structure whose unit is Nothing, so its four cells stay
                                        ' blank.
                                        If Not IsNothing(srtShs.strHitoriBunTani) Then
                                            '一人分量g
                                            intCol = 5 + 4 * intShs
                                            dblData = srtShs.dblHitoriBunG
                                            Me.subDataItemSet(intCol, intRow, dblData, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                            '一人分量
                                            intCol = 6 + 4 * intShs
                                            ' When the per-person amount is 0 or less, only the
                                            ' unit name is shown.
                                            If srtShs.dblHitoriBun > 0 Then
                                                strData = String.Format("{0}{1}", srtShs.dblHitoriBun.ToString, srtShs.strHitoriBunTani)
                                            Else
                                                strData = srtShs.strHitoriBunTani
                                            End If
                                            Me.subDataItemSet(intCol, intRow, strData, False, _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                            '使用量
                                            intCol = 7 + 4 * intShs
                                            ' Usage is converted and rounded like the total: grams
                                            ' divided by 使用量換算, rounded to two places, and 0.01
                                            ' for positive values under 0.005.
                                            decWork = Decimal.Parse(CStr(srtShs.dblShiyouryou)) / Decimal.Parse(CStr(srtShs.dblKanzan))
                                            If CDbl(decWork) < 0.005 And decWork > 0 Then
                                                decData = 0.01D
                                            Else
                                                decData = Me.pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decWork, 2)
                                            End If
                                            Me.subDataItemSet(intCol, intRow, CDbl(decData), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                                            '使用量単位
                                            intCol = 8 + 4 * intShs
                                            strData = srtShs.strShiyouryouTani
                                            Me.subDataItemSet(intCol, intRow, strData, False, _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                                              CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                                        End If
                                    Next
                            End Select

                            intRow += 1
                        Next

                        ' The next row number is compared with the line count itself. E.g. with 30
                        ' lines, a dish ending before row 30 gets a separator over columns 2 to
                        ' 20, and one reaching row 30 or beyond does not.
                        If prm_lngMeisaiCnt > intRow Then
                            Me.subSetLineTop(2, 20, intRow, _
                                             CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                                             CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)
                        End If
                    Next
                Next

                intTimeCnt += 1
                ' The row after the last line becomes the start row for the next time division.
                Me.pro_intRowCnt = intRow
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 改ページ先頭行に時間区分を出力
    ''' </summary>
    ''' <param name="prm_intRowCnt">行</param>
    ''' <param name="prm_intPrintCol">列</param>
    ''' <param name="prm_strTimeKbn">時間区分</param>
    ''' <remarks></remarks>
    Protected Sub subNewPageTimeKbn(ByVal prm_intRowCnt As Integer, ByVal prm_intPrintCol As Integer, ByVal prm_strTimeKbn As String)

        Dim intAmari As Integer
        Dim intRow As Integer

        Try
            intRow = 0
            intAmari = 0

            ' Rows up to 63 need nothing. From 64 to 122, only row 65 leaves remainder 1 modulo
            ' 64. Above 122, the row minus 64 is taken modulo 58, so rows 123, 181, 239 and so on
            ' qualify. The text is written only on those rows, matching a first page that ends at
            ' row 64 followed by pages of 58 rows.
            If prm_intRowCnt < 64 Then
                Exit Sub
            ElseIf prm_intRowCnt > 122 Then
                intRow = prm_intRowCnt - 64
                intAmari = intRow Mod 58
            Else
                intRow = prm_intRowCnt
                intAmari = intRow Mod 64
            End If

            If intAmari = 1 Then
                Me.subDataItemSet(prm_intPrintCol, prm_intRowCnt, prm_strTimeKbn, False, _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor), _
                                  CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

End Class
