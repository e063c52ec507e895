' Builds and prints an order list for one order group, a date range and a supplier filter, using
' the report hooks of clsBasePrint. subSetCondition stores every condition in pro_srtCdtn, and the
' query and header hooks read only that structure, so it has to be filled before the report runs.
' fncOvrInitBefore fixes the first detail row, and subOvrDataSet reads it back through
' fncGetRowStart. fncOvrGetDataTable first fills an order-group work table, then runs one
' aggregated query whose rows arrive sorted by supplier and food. subOvrDataSet walks those rows
' and breaks pages, and subOutputData writes one row's cells.
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintHacchuuList
    Inherits clsBasePrint

#Region "変数定義"

    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>パラメータ情報</summary>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Filled only by subSetCondition. Both date strings are sliced as 8-character yyyyMMdd text in
    ''' the header and compared as strings in the SQL BETWEEN, so that format is assumed throughout.
    ''' </summary>
    Protected Structure srtCdtn
        ''' <summary>発注グループ</summary>
        Dim srtHacchuGrp As CdtnSub_No

        ''' <summary>対象期間</summary>
        Dim srtDate As CdtnSub_RangeDt

        ''' <summary>発注業者</summary>
        Dim srtGyousya As CdtnSub_No

        ''' <summary>印刷種類</summary>
        Dim printKind As clsEnum.e_print_kind
    End Structure

#End Region

#Region "列挙体定義"

    ''' <summary>
    ''' リストの行位置指定用定数
    ''' </summary>
    Private Enum c_list As Integer
        ''' <summary>
        ''' The header code starts from a literal row 1 rather than reading this value.
        ''' </summary>
        row_start_header = 1                        ''ヘッダ部：開始行
        ''' <summary>
        ''' Passed to subSetRowStart in fncOvrInitBefore and read back through fncGetRowStart, so
        ''' detail output begins on sheet row 6 of every page.
        ''' </summary>
        row_start_item = 6                          '明細部：開始行
        ''' <summary>
        ''' subOvrDataSet starts a new page once the row passes 47, so rows 6 to 47 give 42 detail
        ''' lines per page.
        ''' </summary>
        row_max = 47                                '明細部：最大行
        col_max = 18                                'リストの列数
        ''' <summary>
        ''' Evaluates to 41 (47 − 6).
        ''' </summary>
        row_item_max = CInt(c_list.row_max - CInt(c_list.row_start_item))
    End Enum

    ''' <summary>
    ''' ヘッダ部のカラム位置指定用定数
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 5                                   'タイトル
        ''' <summary>
        ''' Shares column 1 with taisyo_date; the two are written on different rows (2 and 3).
        ''' </summary>
        shisetsu = 1                                '施設名
        taisyo_date = 1                             '対象期間
        print_date = 19                              '印字日付
        ouin = 12                                    '押印枠（左）
        ''' <summary>
        ''' Passed as the horizontal increment argument of subHeadItemSetOuin_S.
        ''' </summary>
        ouin_offx = 0                               '押印枠（横増分）
    End Enum

    ''' <summary>
    ''' リスト部のカラム位置指定用定数
    ''' </summary>
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' Detail column positions used by subOutputData, one cell per field of the query row.
        ''' </summary>
        gyou_nm = 1     '業者
        shn_nm = 3     '食品名
        mae_thori = 6     '前処理
        naiyouryou = 7     '内容量
        hacchuu_ryou = 8     '発注量
        hacchuu_tani = 9     '発注単位
        tanka = 10    '単価
        kondate_first = 11    '初出献立日
        santi = 12    '産地
        bikou = 14    '備考
    End Enum

#End Region

    ''' <summary>
    ''' The helper object is created with a reference to this print instance.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Supplier code rule, applied in fncOvrGetDataTable: a positive value selects that supplier, 0
    ''' selects rows with any non-zero supplier, -1 selects rows with supplier code 0, and any other
    ''' negative value adds no supplier filter.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intHacchuGrpNo As Integer,
                               ByVal prm_strHacchuGrpNm As String,
                               ByVal prm_strDateS As String,
                               ByVal prm_strDateE As String,
                               ByVal prm_intGyoshaCode As Integer,
                               ByVal prm_strGyoshaName As String,
                               ByVal prm_printkind As clsEnum.e_print_kind)
        pro_srtCdtn.srtHacchuGrp.intNo = prm_intHacchuGrpNo
        pro_srtCdtn.srtHacchuGrp.strNm = prm_strHacchuGrpNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.srtGyousya.intNo = prm_intGyoshaCode
        pro_srtCdtn.srtGyousya.strNm = prm_strGyoshaName
        pro_srtCdtn.printKind = prm_printkind
    End Sub

    '********************************************************************************
    ' 機能　　：　初期処理（オーバーライド先）
    ' 返り値　：　True  - 処理成功
    '             False - 処理失敗
    '********************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Without this call fncGetRowStart would not return row 6 to subOvrDataSet.
            Call subSetRowStart(CInt(c_list.row_start_item))

            fncOvrInitBefore = True

        Catch ue As clsShard.ThrowException
            ' A ThrowException already raised lower down gets this class and method added to its
            ' route and is rethrown unchanged. Any other exception is wrapped in a new
            ' ThrowException that carries the same route data. Every method here follows this
            ' pattern.
            ue.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' subInsWokrHachuGrp fills the W_発注グループ work table for the group number and period. The
        ' second UNION branch of the query below joins that table, so this call must come before
        ' the query runs.
        Try

            ':::::::::::::::::::::::発注墨用ワーク作成:::::::::::::::::::::::
            pro_clsCom.subInsWokrHachuGrp(pro_srtCdtn.srtHacchuGrp.intNo,
                                          pro_srtCdtn.srtDate.strS,
                                          pro_srtCdtn.srtDate.strE,
                                          True,
                                          "",
                                          "",
                                          -1,
                                          -1,
                                          False)
            ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
            Dim strSQL_sitsu_wstSIT As String = ""
            Dim strSQL_sitsu_jisshinoutSIT As String = ""

            ' Builds placeholder {0}: the facility's order group number plus the usage-date range.
            ' Single quotes in the date strings are doubled so they cannot end the SQL literal
            ' early.
            strSQL_sitsu_wstSIT &= String.Format("M_施設.発注グループ番号={0} ",
                                            pro_srtCdtn.srtHacchuGrp.intNo)                 'グループ番号

            strSQL_sitsu_wstSIT &= String.Format("AND T_献立予定食品.使用日 BETWEEN '{0}' AND '{1}' ",
                                                Replace(pro_srtCdtn.srtDate.strS, "'", "''"),
                                                Replace(pro_srtCdtn.srtDate.strE, "'", "''"))                   '対象期間

            ' Builds placeholder {1}. Examples: code 5 gives " AND …発注業者コード = 5 ", code 0 gives
            ' "<> 0", code -1 gives "= 0", and code -2 leaves the fragment empty.
            Select Case True
                Case pro_srtCdtn.srtGyousya.intNo > 0
                    strSQL_sitsu_jisshinoutSIT &= String.Format(" AND T_献立予定食品.発注業者コード = {0} ",
                                                                    pro_srtCdtn.srtGyousya.intNo)           '発注業者
                Case pro_srtCdtn.srtGyousya.intNo = 0
                    strSQL_sitsu_jisshinoutSIT &= String.Format(" AND T_献立予定食品.発注業者コード <> 0 ")  '発注業者
                Case pro_srtCdtn.srtGyousya.intNo = -1
                    strSQL_sitsu_jisshinoutSIT &= String.Format(" AND T_献立予定食品.発注業者コード = 0 ")      '発注業者
            End Select

            ' Rewrites table names to the aliases of the inner query, turning "M_施設.発注グループ番号" into
            ' "MS.発注グループ番号". The dot is included in the "T_献立予定食品." pattern so only qualified
            ' column references change.
            strSQL_sitsu_wstSIT = strSQL_sitsu_wstSIT.Replace("T_献立予定食品.", "KS.") _
                                    .Replace("M_施設", "MS") _
                                    .Replace("M_食品", "SM") _
                                    .Replace("M_業者", "GYO") _
                                    .Replace("M_産地", "SAN")

            ' This fragment only ever names the menu-food table, so only the KS alias is needed.
            strSQL_sitsu_jisshinoutSIT = strSQL_sitsu_jisshinoutSIT.Replace("T_献立予定食品.", "KS.")

            Dim strQuery_sel As String = ""
            ' The outer select takes the grouped rows (GB) and adds display text from the masters.
            ' A food missing from M_食品 is shown as "食品未存在:" followed by its group, code and branch
            ' joined with hyphens.
            strQuery_sel &= " SELECT GB.* " & System.Environment.NewLine
            strQuery_sel &= " , CASE WHEN SM.呼び名 IS NULL THEN '食品未存在:'+CAST(GB.食品群 AS NVARCHAR(3))+'-'+CAST(GB.食品コード AS NVARCHAR(3))+'-'+GB.食品枝番 ELSE SM.呼び名 END [食品名] " & System.Environment.NewLine
            ' Unit codes 1 to 4 take 単位1 to 単位4 and codes 5 to 8 take ロット単位1 to ロット単位4. Any other
            ' code, or a NULL master value, gives an empty name.
            strQuery_sel &= " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット単位1 IS NULL THEN '' ELSE SM.ロット単位1 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット単位2 IS NULL THEN '' ELSE SM.ロット単位2 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット単位3 IS NULL THEN '' ELSE SM.ロット単位3 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット単位4 IS NULL THEN '' ELSE SM.ロット単位4 END) " & System.Environment.NewLine
            strQuery_sel &= "        ELSE '' END AS 発注量単位名 " & System.Environment.NewLine
            ' 内容量 uses the same code mapping over the 換算 columns. It falls back to 1 when the
            ' master value is NULL or the code is outside 1 to 8.
            strQuery_sel &= " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 1 ELSE SM.換算1 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 1 ELSE SM.換算2 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 1 ELSE SM.換算3 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 1 ELSE SM.換算4 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット換算1 IS NULL THEN 1 ELSE SM.ロット換算1 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット換算2 IS NULL THEN 1 ELSE SM.ロット換算2 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット換算3 IS NULL THEN 1 ELSE SM.ロット換算3 END) " & System.Environment.NewLine
            strQuery_sel &= "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット換算4 IS NULL THEN 1 ELSE SM.ロット換算4 END) " & System.Environment.NewLine
            strQuery_sel &= "        ELSE 1 END AS 内容量 " & System.Environment.NewLine
            ' Mapping NULL to an empty string keeps the supplier and origin cells blank for codes
            ' with no master row, such as supplier code 0.
            strQuery_sel &= " , CASE WHEN GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END [業者略称] " & System.Environment.NewLine
            strQuery_sel &= " , CASE WHEN SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END [産地略称] " & System.Environment.NewLine
            ' The inner aggregate collapses rows that share supplier, food key, unit, unit price
            ' and origin. The earliest 使用日 in each group becomes 献立日.
            strQuery_sel &= " FROM (SELECT " & System.Environment.NewLine
            strQuery_sel &= "   MIN(KS.使用日) AS 献立日 " & System.Environment.NewLine
            ' MIN over '*' and '' yields '*' only when every row in the group has 献立日 different
            ' from 使用日, because the empty string sorts first.
            strQuery_sel &= " , MIN(CASE WHEN KS.献立日<>KS.使用日 THEN '*' ELSE '' END) [前調理記号] " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品群 " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品コード " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品枝番 " & System.Environment.NewLine
            strQuery_sel &= " , KS.発注量単位 " & System.Environment.NewLine
            strQuery_sel &= " , KS.発注量単価 " & System.Environment.NewLine
            strQuery_sel &= " , KS.発注業者コード " & System.Environment.NewLine
            strQuery_sel &= " , KS.産地コード " & System.Environment.NewLine
            ' All five quantity columns are summed. If any SUM is NULL, the whole total is NULL,
            ' and the >0 filter below then drops that group.
            strQuery_sel &= " , (SUM(KS.発注量)+SUM(KS.発注量2)+SUM(KS.発注量3)+SUM(KS.発注量4)+SUM(KS.発注量5)) AS 発注量合計 " & System.Environment.NewLine
            strQuery_sel &= " FROM (  " & System.Environment.NewLine
            ' First branch: rows not yet given an order-group year (発注グループ年 = ''), chosen by the
            ' facility's group number, the usage-date range, the supplier filter and 発注登録区分 2.
            strQuery_sel &= "   SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
            strQuery_sel &= "   WHERE {0} " & System.Environment.NewLine
            strQuery_sel &= "   {1} " & System.Environment.NewLine
            strQuery_sel &= "    AND KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
            strQuery_sel &= "    AND KS.発注グループ年='' " & System.Environment.NewLine
            strQuery_sel &= "   UNION ALL  " & System.Environment.NewLine
            ' Second branch: rows whose group year and number match the work table. Here only
            ' 発注登録区分 and the supplier filter apply, with no date condition. The table prefix comes
            ' from clsShard.pub_strWkPlace.
            strQuery_sel &= "   SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
            strQuery_sel &= String.Format("  INNER JOIN [{0}W_発注グループ] WHG ", clsShard.pub_strWkPlace) & System.Environment.NewLine
            strQuery_sel &= "    ON  KS.発注グループ年 = WHG.発注グループ年 " & System.Environment.NewLine
            strQuery_sel &= "    AND KS.発注グループ番号 = WHG.発注グループ番号 " & System.Environment.NewLine
            strQuery_sel &= "   WHERE KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
            ' No line break is appended here, but the next fragment begins with a space, so the
            ' SQL tokens stay separated.
            strQuery_sel &= "     {1} "
            strQuery_sel &= " ) KS  " & System.Environment.NewLine

            ' The grouping key decides which order lines merge into one printed row. Changing it
            ' changes both the totals and the row count.
            strQuery_sel &= " GROUP BY  " & System.Environment.NewLine
            strQuery_sel &= "   KS.発注業者コード " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品群 " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品コード " & System.Environment.NewLine
            strQuery_sel &= " , KS.食品枝番 " & System.Environment.NewLine
            strQuery_sel &= " , KS.発注量単位 " & System.Environment.NewLine
            strQuery_sel &= " , KS.発注量単価 " & System.Environment.NewLine
            strQuery_sel &= " , KS.産地コード ) GB LEFT JOIN M_食品 SM ON GB.食品群 = SM.食品群 " & System.Environment.NewLine
            strQuery_sel &= "                                         AND GB.食品コード = SM.食品コード " & System.Environment.NewLine
            strQuery_sel &= "                                         AND GB.食品枝番 = SM.食品枝番 " & System.Environment.NewLine
            strQuery_sel &= "                      LEFT JOIN M_業者 GYO ON GB.発注業者コード = GYO.業者コード " & System.Environment.NewLine
            strQuery_sel &= "                      LEFT JOIN M_産地 SAN ON GB.産地コード = SAN.産地コード " & System.Environment.NewLine
            ' Drops groups whose total is zero, negative or NULL, so they never reach the sheet.
            strQuery_sel &= " WHERE GB.発注量合計>0  " & System.Environment.NewLine
            ' The sort begins with the supplier code, so each supplier's foods print together in
            ' food-key order.
            strQuery_sel &= " ORDER BY " & System.Environment.NewLine
            strQuery_sel &= "   GB.発注業者コード " & System.Environment.NewLine
            strQuery_sel &= " , GB.食品群 " & System.Environment.NewLine
            strQuery_sel &= " , GB.食品コード " & System.Environment.NewLine
            strQuery_sel &= " , GB.食品枝番 " & System.Environment.NewLine
            strQuery_sel &= " , GB.前調理記号 " & System.Environment.NewLine
            strQuery_sel &= " , GB.発注量単位 " & System.Environment.NewLine
            strQuery_sel &= " , GB.発注量単価 " & System.Environment.NewLine
            strQuery_sel &= " , GB.産地コード " & System.Environment.NewLine

            ' {1} appears twice in the template, so the supplier filter reaches both UNION
            ' branches, while {0} applies only to the first.
            strQuery_sel = String.Format(strQuery_sel, strSQL_sitsu_wstSIT, strSQL_sitsu_jisshinoutSIT)

            '抽出
            Return pro_clsDb.fncGetQueryData(strQuery_sel)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Row 1 holds the title and the stamp frame, row 2 the order group name, and row 3 the period
    ''' and the print date.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try

            Dim int_row As Integer = 1

            '----------------------------------------------------------
            ' タイトル
            '----------------------------------------------------------

            Call subHeadItemSetTitle(c_header_col.title, int_row)

            '----------------------------------------------------------
            ' 押印枠
            '----------------------------------------------------------
            Call subHeadItemSetOuin_S(c_header_col.ouin,
                                      int_row,
                                      0,
                                      c_header_col.ouin_offx)

            '----------------------------------------------------------
            ' 施設名 / 発注グループ名
            '----------------------------------------------------------
            int_row += 1
            subHeadItemSetItem(c_header_col.shisetsu, int_row, pro_srtCdtn.srtHacchuGrp.strNm)

            '----------------------------------------------------------
            ' 対象期間
            '----------------------------------------------------------
            int_row += 1
            ' The dates must be at least 8 characters, or Substring throws and the catch wraps the
            ' error. A leading zero of the month or day becomes a space to keep the width fixed:
            ' month "04" prints as " 4", while "12" is unchanged.
            subHeadItemSetItem(c_header_col.taisyo_date, int_row, String.Format("{0}年{1}月{2}日 ～ {3}年{4}月{5}日",
                                                                                 pro_srtCdtn.srtDate.strS.Substring(0, 4),
                                                                                 IIf(pro_srtCdtn.srtDate.strS.Substring(4, 1) = "0", " ", pro_srtCdtn.srtDate.strS.Substring(4, 1)) & pro_srtCdtn.srtDate.strS.Substring(5, 1),
                                                                                 IIf(pro_srtCdtn.srtDate.strS.Substring(6, 1) = "0", " ", pro_srtCdtn.srtDate.strS.Substring(6, 1)) & pro_srtCdtn.srtDate.strS.Substring(7, 1),
                                                                                 pro_srtCdtn.srtDate.strE.Substring(0, 4),
                                                                                 IIf(pro_srtCdtn.srtDate.strE.Substring(4, 1) = "0", " ", pro_srtCdtn.srtDate.strE.Substring(4, 1)) & pro_srtCdtn.srtDate.strE.Substring(5, 1),
                                                                                 IIf(pro_srtCdtn.srtDate.strE.Substring(6, 1) = "0", " ", pro_srtCdtn.srtDate.strE.Substring(6, 1)) & pro_srtCdtn.srtDate.strE.Substring(7, 1)))
            '----------------------------------------------------------
            ' 印字日付
            '----------------------------------------------------------

            Call subHeadItemSetPrintDate(c_header_col.print_date, int_row)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' リストのデータ行設定
    ''' </summary>
    ''' <param name="prm_dt">対象データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim int_row As Integer = 0

        Try

            ' Starts at the row set in fncOvrInitBefore (6).
            int_row = fncGetRowStart()

            For int_idx_line As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow

                dr = prm_dt.Rows(int_idx_line)

                '改ページセット
                If int_row > c_list.row_max Then
                    ' A page break is triggered when the next row would be 48: "Sheet1" is copied
                    ' to a new page and output restarts at row 6, so the 43rd record prints on row
                    ' 6 of page 2.
                    Call subNewPage("Sheet1")

                    int_row = fncGetRowStart()
                End If

                '明細部の出力（1食品ごと）
                With dr
                    '行データセット
                    Call subOutputData(dr, int_row)

                End With

                ' After each row the progress bar is advanced. If fncPrgrsBarCountUp returns False
                ' the Sub returns at once, the remaining rows are not printed and no error is
                ' raised.
                int_row += 1

                '--------------------
                ' ﾌﾟﾛｸﾞﾚｽﾊﾞｰが止まったら終了
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 明細データ出力
    ''' </summary>
    ''' <param name="prm_dr">対象行データ</param>
    ''' <param name="prm_intRow">出力行位置</param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_dr As DataRow, ByVal prm_intRow As Integer)
        Dim strVal As String = ""
        Dim decVal As Decimal = 0
        Dim decVal2 As Decimal = 0
        Dim intCol As Integer = 0

        Try

            '' 業者
            intCol = c_list_col.gyou_nm
            ' The SQL has already turned a missing supplier name into an empty string, so ToString
            ' never yields a null here.
            strVal = prm_dr("業者略称").ToString
            subDataItemSet(intCol, prm_intRow, strVal, False)

            '' 食品名
            intCol = c_list_col.shn_nm
            strVal = prm_dr("食品名").ToString
            subDataItemSet(intCol, prm_intRow, strVal, False)

            '' 前処理
            intCol = c_list_col.mae_thori
            ' Holds '*' or an empty string, taken from the MIN in the query.
            strVal = prm_dr("前調理記号").ToString
            subDataItemSet(intCol, prm_intRow, strVal, False)

            ''内容量
            If Integer.Parse(prm_dr("発注量単位")) > 1 Then
                ' 内容量 is written only when the unit code is greater than 1, so a row with unit
                ' code 1 leaves this cell empty.
                intCol = c_list_col.naiyouryou
                decVal = Decimal.Parse(prm_dr("内容量"))
                subDataItemSet(intCol, prm_intRow, Convert.ToDouble(decVal))
            End If

            '' 発注量
            intCol = c_list_col.hacchuu_ryou
            ' decVal2 keeps the unrounded total, and decVal is reused to hold the rounded value
            ' that goes to the sheet.
            decVal2 = Decimal.Parse(prm_dr("発注量合計"))
            decVal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal2, 2) '第2位までに四捨五入
            subDataItemSet(intCol, prm_intRow, Convert.ToDouble(decVal))

            '' 発注量単位
            intCol = c_list_col.hacchuu_tani
            strVal = prm_dr("発注量単位名").ToString
            subDataItemSet(intCol, prm_intRow, strVal, False)

            '' 単価
            intCol = c_list_col.tanka
            ' The unit price is part of the grouping key, so one food can appear on several rows
            ' with different prices.
            decVal = Decimal.Parse(prm_dr("発注量単価"))
            subDataItemSet(intCol, prm_intRow, Convert.ToDouble(decVal))

            '' 使用日（献立日）
            intCol = c_list_col.kondate_first
            ' 献立日 is read as yyyyMMdd and printed as month/day without leading zeros: month "04"
            ' and day "05" become "4/5", because Integer.Parse drops the zeros.
            strVal = String.Format("{0}/{1}", Integer.Parse(prm_dr("献立日").ToString.Substring(4, 2)), Integer.Parse(prm_dr("献立日").ToString.Substring(6, 2)))
            subDataItemSet(intCol, prm_intRow, strVal, False)

            '' 産地
            intCol = c_list_col.santi
            ' Origin abbreviation, already mapped from NULL to an empty string in the query.
            strVal = prm_dr("産地略称").ToString
            subDataItemSet(intCol, prm_intRow, strVal, False)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
