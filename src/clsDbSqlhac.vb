Imports System.Text.RegularExpressions

''' <summary>
''' Builds SQL query text for a data kind chosen by the caller. Nothing here opens a connection or
''' runs a query, so the returned string is only as valid as the filter fragments passed in. The
''' common kinds are handled in fncGetSqlString, and any other kind goes to fncGetSqlSisetu, which a
''' derived class may override.
''' </summary>
Public Class clsDbSqlhac
    ''' <summary>
    ''' Returns the SQL text for prm_data_kind. Each string parameter may carry several
    ''' tab-separated fields. This method reads only the first field of prm_strWhere and hands the
    ''' full split arrays to fncGetSqlSisetu. That first field must be a bare condition without the
    ''' WHERE keyword, because the keyword is added here. If the kind matches no branch and the
    ''' package kind is not sisetsu, the result is an empty string.
    ''' </summary>
    Function fncGetSqlString(prm_data_kind As clsEnum.e_data_kind, _
                             Optional ByVal prm_strSelect As String = "", _
                             Optional ByVal prm_strWhere As String = "", _
                             Optional ByVal prm_strTblNm As String = "", _
                             Optional prm_strFlg As String = "") As String

        ' Splitting an empty string still yields a one-element array holding an empty string, so
        ' index 0 exists even when a parameter is omitted. Indexes 1 and up exist only if the
        ' caller put tabs in the string.
        Dim strSelect() As String = prm_strSelect.Split(ControlChars.Tab)
        Dim strWhere() As String = prm_strWhere.Split(ControlChars.Tab)
        Dim strTblNm() As String = prm_strTblNm.Split(ControlChars.Tab)
        Dim strFlg() As String = prm_strFlg.Split(ControlChars.Tab)
        Dim strSql As String = ""
        Dim strWk_where As String = ""

        Dim strWhere1 As String
        Dim strWhere2 As String
        Dim strWork_place As String

        Dim strTblNmW As String = ""

        ' Turns the first filter field into a full WHERE clause that ends in a line break.
        ' Example: "施設番号=1" becomes "WHERE 施設番号=1" followed by a new line. An empty field leaves
        ' the clause empty, so the simple kinds below then read every row.
        If strWhere(0).Length > 0 Then
            strWk_where = "WHERE " & strWhere(0) & Environment.NewLine
        Else
            strWk_where = ""
        End If
        Select Case prm_data_kind
            ' Produces one row per T_献立予定食品 row plus one extra row per lot unit defined in M_食品.
            ' Five SELECTs are joined with UNION. Block 0 gives every row with ロット番号 0 and blank
            ' lot columns. Blocks 1 to 4 give ロット番号 1 to 4, but only where MS.ロット単位N is not empty.
            ' Example: a food whose M_食品 row has ロット単位1 and ロット単位3 set comes back as three rows,
            ' numbered 0, 1 and 3.
            Case clsEnum.e_data_kind.all_cmn_08_01
                ' Every MS column is wrapped in a null check because MS is LEFT JOINed. A T_献立予定食品
                ' row with no M_食品 match still returns 0 or '' in these columns instead of NULL.
                strSql = "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end ) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end ) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end ) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end) as 発注単位," & Environment.NewLine
                ' A UNION takes its result column names from the first SELECT. The later blocks'
                ' aliases ロット単位1..4 and ロット換算1..4 therefore surface as ロット単位 and ロット換算. All five
                ' blocks must keep the same column count and order.
                strSql = strSql & " 0 as ロット番号," & Environment.NewLine
                strSql = strSql & " '' as ロット単位," & Environment.NewLine
                strSql = strSql & " 0 as ロット換算" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                ' The same {0} slot appears in all five blocks and is filled once by the
                ' String.Format at the end, so one filter applies to every block.
                strSql = strSql & " {0} " & Environment.NewLine
                ' UNION, not UNION ALL, removes fully identical rows. Rows from different blocks
                ' never collide, because each block carries its own ロット番号.
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 1 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位1 is null then '' else MS.ロット単位1 end) as ロット単位1," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算1 is null then 0 else MS.ロット換算1 end) as ロット換算1" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                ' This AND is appended straight after {0}, so {0} must already be a WHERE clause.
                ' That is why the final Format substitutes WHERE 1=1 when no filter was given. The
                ' test sits in WHERE rather than in the join, so rows without an M_食品 match (NULL
                ' lot unit) drop out of this block.
                strSql = strSql & " AND MS.ロット単位1 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 2 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位2 is null then '' else MS.ロット単位2 end) as ロット単位2," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算2 is null then 0 else MS.ロット換算2 end) as ロット換算2" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位2 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 3 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位3 is null then '' else MS.ロット単位3 end) as ロット単位3," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算3 is null then 0 else MS.ロット換算3 end) as ロット換算3" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位3 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 4 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位4 is null then '' else MS.ロット単位4 end) as ロット単位4," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算4 is null then 0 else MS.ロット換算4 end) as ロット換算4" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位4 <>''"
                ' The ORDER BY uses result column names without an alias, as a UNION requires.
                ' With ロット番号 last, the lot rows of one T_献立予定食品 row stay together in ascending lot
                ' order.
                strSql = strSql & " ORDER BY 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号,連番,個付フラグ,個付番号,ロット番号" & Environment.NewLine
                ' Example: with no filter, each {0} becomes "WHERE 1=1", so block 1 reads "WHERE
                ' 1=1 AND MS.ロット単位1 <>''". With a filter, it reads "WHERE <filter> AND MS.ロット単位1
                ' <>''".
                strSql = String.Format(strSql, If(strWk_where.Length > 0, strWk_where, "WHERE 1=1" & Environment.NewLine))

            ' Builds the same five-block lot expansion as all_cmn_08_01. The only difference is
            ' the ORDER BY, which leaves out 個付フラグ, so sorting goes directly from 連番 to 個付番号.
            Case clsEnum.e_data_kind.all_cmn_08_02

                strSql = "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 0 as ロット番号," & Environment.NewLine
                strSql = strSql & " '' as ロット単位," & Environment.NewLine
                strSql = strSql & " 0 as ロット換算" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 1 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位1 is null then '' else MS.ロット単位1 end) as ロット単位1," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算1 is null then 0 else MS.ロット換算1 end) as ロット換算1" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位1 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 2 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位2 is null then '' else MS.ロット単位2 end) as ロット単位2," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算2 is null then 0 else MS.ロット換算2 end) as ロット換算2" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位2 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 3 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位3 is null then '' else MS.ロット単位3 end) as ロット単位3," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算3 is null then 0 else MS.ロット換算3 end) as ロット換算3" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位3 <>''"
                strSql = strSql & " union "

                strSql = strSql & "SELECT TSY.*, " & Environment.NewLine
                strSql = strSql & " (case when MS.発注区分 is null then 0 else MS.発注区分 end) as 発注区分, " & Environment.NewLine
                strSql = strSql & " (case when MS.納品日指定 is null then 0 else MS.納品日指定 end) as 納品日指定, (case when MS.納品日時刻時 is null then 0 else MS.納品日時刻時 end) as 納品日時刻時," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日時刻分 is null then 0 else MS.納品日時刻分 end) as 納品日時刻分, (case when MS.規格 is null then '' else MS.規格 end ) as 規格," & Environment.NewLine
                strSql = strSql & " (case when MS.産地コード is null then 0 else MS.産地コード end) as 産地コード," & Environment.NewLine
                strSql = strSql & " (case when MS.納品日区分 is null then 0 else MS.納品日区分 end) as 納品日区分," & Environment.NewLine
                strSql = strSql & " (case when MS.発注単位 is null then 0 else MS.発注単位 end ) as 発注単位," & Environment.NewLine
                strSql = strSql & " 4 as ロット番号," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット単位4 is null then '' else MS.ロット単位4 end) as ロット単位4," & Environment.NewLine
                strSql = strSql & " (case when MS.ロット換算4 is null then 0 else MS.ロット換算4 end) as ロット換算4" & Environment.NewLine
                strSql = strSql & " FROM T_献立予定食品 TSY LEFT JOIN" & Environment.NewLine
                strSql = strSql & "   M_食品 MS ON TSY.食品群 = MS.食品群 AND TSY.食品コード = MS.食品コード AND " & Environment.NewLine
                strSql = strSql & "   TSY.食品枝番 = MS.食品枝番 " & Environment.NewLine
                strSql = strSql & " {0} " & Environment.NewLine
                strSql = strSql & " AND MS.ロット単位4 <>''"
                strSql = strSql & " ORDER BY 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号,連番,個付番号,ロット番号" & Environment.NewLine
                strSql = String.Format(strSql, If(strWk_where.Length > 0, strWk_where, "WHERE 1=1" & Environment.NewLine))

            ' Returns only T_発注 columns. Because T_発注 is on the right of a RIGHT JOIN, every T_発注
            ' row is kept whether or not a matching T_献立予定食品 row exists. A filter on T_献立予定食品
            ' columns drops the unmatched rows, since those columns are NULL for them.
            Case clsEnum.e_data_kind.all_cmn_05
                strSql = "SELECT T_発注.* "
                strSql = strSql & "FROM   T_献立予定食品  RIGHT JOIN "
                strSql = strSql & "T_発注 ON T_献立予定食品.施設番号 = T_発注.施設番号 AND  "
                strSql = strSql & "T_献立予定食品.時間区分 = T_発注.時間区分 And T_献立予定食品.食種区分 = T_発注.食種区分 And "
                strSql = strSql & "T_献立予定食品.献立枝番 = T_発注.献立枝番 And T_献立予定食品.献立日 = T_発注.献立日 And "
                strSql = strSql & "T_献立予定食品.連番 = T_発注.連番 And T_献立予定食品.個付番号 = T_発注.個付番号 And "
                strSql = strSql & "T_献立予定食品.献立日 = T_発注.献立日 "
                strSql = strSql & " {0} "
                strSql = strSql & " ORDER BY 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号,連番,個付番号"
                ' Here and in the simple kinds that follow, the clause is inserted as is, so an
                ' empty filter leaves no WHERE at all.
                strSql = String.Format(strSql, strWk_where)

            ' Plain read of T_献立予定食品 with the optional filter and no ORDER BY, so row order is
            ' whatever the database returns.
            Case clsEnum.e_data_kind.all_cmn_06
                strSql = "SELECT * FROM T_献立予定食品 "
                strSql = strSql & " {0} "
                strSql = String.Format(strSql, strWk_where)

            ' Same table as all_cmn_06, but sorted by the key columns so rows of one 献立 line come
            ' together.
            Case clsEnum.e_data_kind.all_cmn_07
                strSql = "SELECT * "
                strSql = strSql & "FROM T_献立予定食品 "
                strSql = strSql & " {0} "
                strSql = strSql & " ORDER BY 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号,連番,個付番号"
                strSql = String.Format(strSql, strWk_where)

            ' Reads T_発注 with the shared filter. Unlike the T_献立予定食品 kinds, its ORDER BY has no
            ' 料理番号.
            Case clsEnum.e_data_kind.all_cmn_08
                strSql = "SELECT * FROM T_発注 "
                strSql = strSql & " {0} "
                strSql = strSql & " ORDER BY 施設番号,時間区分,食種区分,献立枝番,献立日,連番,個付番号"
                strSql = String.Format(strSql, strWk_where)

            ' Returns each T_献立予定食品 row with its whole M_食品 row (MS.*) plus null-checked copies of
            ' M_食品, M_業者, M_個付設定 and M_個付単位 values. Every join is a LEFT JOIN, so a row missing
            ' any of these still appears, with '' or 0 in the wrapped columns.
            Case clsEnum.e_data_kind.all_cmn_21

                strSql = "SELECT TKY.* , MS.* "
                strSql = strSql & ",(case when MS.発注区分 IS NULL THEN '' ELSE MS.発注区分 END) as 食品発注区分 "
                strSql = strSql & " ,(case when MS.規格 IS NULL THEN '' ELSE MS.規格 END) as 規格 "
                strSql = strSql & " ,(case when MS.呼び名 IS NULL THEN '' ELSE MS.呼び名 END) as 呼び名 "
                strSql = strSql & " ,(case when GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END) as 業者略称 "
                strSql = strSql & " ,(case when MS.発注まるめ IS NULL THEN 0 ELSE MS.発注まるめ END) as 発注まるめ"
                strSql = strSql & " ,(case when MS.発注まるめ桁 IS NULL THEN 0 ELSE MS.発注まるめ桁 END) as 発注まるめ桁 "
                strSql = strSql & " ,(case when MS.単位1 is null then '' else MS.単位1 end) as 食品単位1"
                strSql = strSql & " ,(case when MS.単位2 is null then '' else MS.単位2 end) as 食品単位2"
                strSql = strSql & " ,(case when MS.単位3 is null then '' else MS.単位3 end) as 食品単位3"
                strSql = strSql & " ,(case when MS.単位4 is null then '' else MS.単位4 end) as 食品単位4"
                strSql = strSql & " ,(case when MS.換算1 is null then 0 else MS.換算1 end ) as 食品換算1"
                strSql = strSql & " ,(case when MS.換算2 is null then 0 else MS.換算2 end ) as 食品換算2"
                strSql = strSql & " ,(case when MS.換算3 is null then 0 else MS.換算3 end ) as 食品換算3"
                strSql = strSql & " ,(case when MS.換算4 is null then 0 else MS.換算4 end ) as 食品換算4"
                strSql = strSql & " ,(case when MS.単価1 is null then 0 else MS.単価1 end ) as 食品単価1"
                strSql = strSql & " ,(case when MS.単価2 is null then 0 else MS.単価2 end ) as 食品単価2"
                strSql = strSql & " ,(case when MS.単価3 is null then 0 else MS.単価3 end ) as 食品単価3"
                strSql = strSql & " ,(case when MS.単価4 is null then 0 else MS.単価4 end ) as 食品単価4"
                strSql = strSql & " ,(case when TKY.使用量単位 is null then 0 else TKY.使用量単位 end) as 使用量単位"
                strSql = strSql & " ,(case when TKY.使用量1 is null then 0 else TKY.使用量1 end ) as 使用量1"
                strSql = strSql & " ,(case when TKY.使用量2 is null then 0 else TKY.使用量2 end ) as 使用量2"
                strSql = strSql & " ,(case when KO.個付表示名 is null then '' else KO.個付表示名 end ) as 学年"
                ' Maps the code in 発注量単位 to the matching unit name from M_食品. Example: '2' returns
                ' MS.単位2, and any value other than '1' to '4' returns ''. The code is compared as
                ' text. Unlike the wrapped columns above, a missing M_食品 row gives NULL here
                ' rather than ''.
                strSql = strSql & ",(CASE TKY.発注量単位 "
                strSql = strSql & "		WHEN '1' THEN MS.単位1"
                strSql = strSql & "		WHEN '2' THEN MS.単位2 "
                strSql = strSql & "		WHEN '3' THEN MS.単位3"
                strSql = strSql & "		WHEN '4' THEN MS.単位4"
                strSql = strSql & "		ELSE ''  "
                strSql = strSql & " End) as 発注単位文字1"
                ' Same mapping for 使用量単位. That column is also the key used to join M_個付単位 below,
                ' so one value drives both 使用単位文字1 and 個付単位名.
                strSql = strSql & ",(CASE TKY.使用量単位 "
                strSql = strSql & "		WHEN '1' THEN MS.単位1"
                strSql = strSql & "		WHEN '2' THEN MS.単位2 "
                strSql = strSql & "		WHEN '3' THEN MS.単位3"
                strSql = strSql & "		WHEN '4' THEN MS.単位4"
                strSql = strSql & "		ELSE '' "
                strSql = strSql & " End) as 使用単位文字1"
                strSql = strSql & " ,(case when KOT.個付単位名 is null then '' else KOT.個付単位名 end ) as 個付単位名"
                strSql = strSql & " FROM T_献立予定食品 TKY"
                strSql = strSql & "  LEFT JOIN M_食品 MS ON TKY.食品群 = MS.食品群 AND TKY.食品コード = MS.食品コード AND TKY.食品枝番 = MS.食品枝番 "
                strSql = strSql & "  LEFT JOIN M_業者 GYO ON GYO.業者コード=TKY.発注業者コード "
                ' M_個付設定 supplies 個付表示名, which is output under the alias 学年. An 個付番号 with no
                ' M_個付設定 row gives ''.
                strSql = strSql & "  LEFT JOIN M_個付設定 KO ON KO.個付番号 =TKY.個付番号 "
                strSql = strSql & "  LEFT JOIN M_個付単位 KOT ON KOT.個付単位コード =TKY.使用量単位"
                strSql = strSql & " {0} "
                ' Here 献立日 is sorted before 献立枝番, whereas the all_cmn_08 kinds sort 献立枝番 first.
                strSql = strSql & " ORDER BY 施設番号, 時間区分, 食種区分, 献立日, 献立枝番,  料理番号,料理内表示番号,個付番号 "
                strSql = String.Format(strSql, strWk_where)

            ' Differs from all_cmn_21 in three ways: it omits MS.*, it adds 産地略称 from M_産地 and
            ' 納品日指定 from M_食品, and its 発注単位文字1 mapping also covers the lot units.
            Case clsEnum.e_data_kind.all_cmn_20

                strSql = "SELECT TYK.* ,"
                strSql = strSql & "    (case when MS.発注区分 IS NULL THEN '' ELSE MS.発注区分 END) as 食品発注区分  ,"
                strSql = strSql & "    (case when MS.規格 IS NULL THEN '' ELSE MS.規格 END) as 規格  ,"
                strSql = strSql & "    (case when MS.呼び名 IS NULL THEN '' ELSE MS.呼び名 END) as 呼び名  ,"
                strSql = strSql & "    (case when GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END) as 業者略称  ,"
                strSql = strSql & "    (case when SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END) as 産地略称  ,"
                strSql = strSql & "    (case when MS.発注まるめ IS NULL THEN 0 ELSE MS.発注まるめ END) as 発注まるめ ,"
                strSql = strSql & "    (case when MS.発注まるめ桁 IS NULL THEN 0 ELSE MS.発注まるめ桁 END) as 発注まるめ桁  ,"
                strSql = strSql & "    (case when MS.納品日指定 IS NULL THEN 0 ELSE MS.納品日指定 END) as 納品日指定  ,"
                strSql = strSql & "    (case when MS.単位1 is null then '' else MS.単位1 end) as 食品単位1 ,"
                strSql = strSql & "    (case when MS.単位2 is null then '' else MS.単位2 end) as 食品単位2 ,"
                strSql = strSql & "    (case when MS.単位3 is null then '' else MS.単位3 end) as 食品単位3 ,"
                strSql = strSql & "    (case when MS.単位4 is null then '' else MS.単位4 end) as 食品単位4 ,"
                strSql = strSql & "    (case when MS.換算1 is null then 0 else MS.換算1 end ) as 食品換算1 ,"
                strSql = strSql & "    (case when MS.換算2 is null then 0 else MS.換算2 end ) as 食品換算2 ,"
                strSql = strSql & "    (case when MS.換算3 is null then 0 else MS.換算3 end ) as 食品換算3 ,"
                strSql = strSql & "    (case when MS.換算4 is null then 0 else MS.換算4 end ) as 食品換算4 ,"
                strSql = strSql & "    (case when MS.単価1 is null then 0 else MS.単価1 end ) as 食品単価1 ,"
                strSql = strSql & "    (case when MS.単価2  is null then 0 else MS.単価2 end ) as 食品単価2 ,"
                strSql = strSql & "    (case when MS.単価3 is null then 0 else MS.単価3 end ) as 食品単価3 ,"
                strSql = strSql & "    (case when MS.単価4 is null then 0 else MS.単価4 end ) as 食品単価4 ,"
                strSql = strSql & "    (case when TYK.使用量単位 is null then 0 else TYK.使用量単位 end) as 使用量単位 ,"
                strSql = strSql & "    (case when TYK.使用量1 is null then 0 else TYK.使用量1 end ) as 使用量1 ,"
                strSql = strSql & "    (case when TYK.使用量2 is null then 0 else TYK.使用量2 end ) as 使用量2 ,"
                strSql = strSql & "    (case when KO.個付表示名 is null then '' else KO.個付表示名 end ) as 学年,"
                ' Codes '1' to '4' map to 単位1 to 単位4, and codes '5' to '8' map to ロット単位1 to
                ' ロット単位4. Example: 発注量単位 '6' returns MS.ロット単位2. The 使用量単位 mapping on the next line
                ' stops at '4'.
                strSql = strSql & "    (CASE TYK.発注量単位   WHEN '1' THEN MS.単位1  WHEN '2' THEN MS.単位2   WHEN '3' THEN MS.単位3  WHEN '4' THEN MS.単位4  WHEN '5' THEN MS.ロット単位1  WHEN '6' THEN MS.ロット単位2  WHEN '7' THEN MS.ロット単位3  WHEN '8' THEN MS.ロット単位4  ELSE ''   End) as 発注単位文字1,"
                strSql = strSql & "    (CASE TYK.使用量単位   WHEN '1' THEN MS.単位1  WHEN '2' THEN MS.単位2   WHEN '3' THEN MS.単位3  WHEN '4' THEN MS.単位4  ELSE ''  End) AS 使用単位文字1 ,"
                strSql = strSql & "    (case when KOT.個付単位名 is null then '' else KOT.個付単位名 end ) as 個付単位名 "
                strSql = strSql & "FROM T_献立予定食品 TYK LEFT JOIN  M_食品 MS "
                strSql = strSql & "    ON TYK.食品群 = MS.食品群 AND TYK.食品コード = MS.食品コード AND TYK.食品枝番 = MS.食品枝番"
                strSql = strSql & "    LEFT JOIN M_業者 GYO ON GYO.業者コード=TYK.発注業者コード"
                strSql = strSql & "    LEFT JOIN M_産地 SAN ON SAN.産地コード=TYK.産地コード"
                strSql = strSql & "    LEFT JOIN M_個付設定 KO ON KO.個付番号 =TYK.個付番号"
                strSql = strSql & "    LEFT JOIN M_個付単位 KOT ON KOT.個付単位コード =TYK.使用量単位"
                strSql = strSql & " {0}  "
                ' Rows are sorted by 施設番号, 時間区分 and 食種区分, then by the food key and the order-group
                ' columns. All rows sharing a food key and 発注グループ番号 therefore sit together before
                ' 献立枝番 and 献立日 are considered.
                strSql = strSql & " ORDER BY "
                strSql = strSql & "施設番号,"
                strSql = strSql & "時間区分,"
                strSql = strSql & "食種区分,"
                strSql = strSql & "食品群,"
                strSql = strSql & "食品コード,"
                strSql = strSql & "食品枝番,"
                strSql = strSql & "発注グループ年,"
                strSql = strSql & "発注グループ番号,"
                strSql = strSql & "一括合算,"
                strSql = strSql & "献立枝番,"
                strSql = strSql & "献立日,"
                strSql = strSql & "納品日,"
                strSql = strSql & "連番,"
                strSql = strSql & "個付フラグ,"
                strSql = strSql & "個付番号"
                strSql = String.Format(strSql, strWk_where)

            ' Same columns as all_cmn_21 plus 産地略称 from M_産地 and 納品日指定 from M_食品. The ORDER BY
            ' matches all_cmn_21.
            Case clsEnum.e_data_kind.all_cmn_19
                '一応表だけでも引っ張っておく

                strSql = "SELECT TKY.* , MS.* "
                strSql = strSql & ",(case when MS.発注区分 IS NULL THEN '' ELSE MS.発注区分 END) as 食品発注区分 "
                strSql = strSql & " ,(case when MS.規格 IS NULL THEN '' ELSE MS.規格 END) as 規格 "
                strSql = strSql & " ,(case when MS.呼び名 IS NULL THEN '' ELSE MS.呼び名 END) as 呼び名 "
                strSql = strSql & " ,(case when GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END) as 業者略称 "
                strSql = strSql & " ,(case when SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END) as 産地略称 "
                strSql = strSql & " ,(case when MS.発注まるめ IS NULL THEN 0 ELSE MS.発注まるめ END) as 発注まるめ"
                strSql = strSql & " ,(case when MS.発注まるめ桁 IS NULL THEN 0 ELSE MS.発注まるめ桁 END) as 発注まるめ桁 "
                strSql = strSql & " ,(case when MS.納品日指定 IS NULL THEN 0 ELSE MS.納品日指定 END) as 納品日指定"
                strSql = strSql & " ,(case when MS.単位1 is null then '' else MS.単位1 end) as 食品単位1"
                strSql = strSql & " ,(case when MS.単位2 is null then '' else MS.単位2 end) as 食品単位2"
                strSql = strSql & " ,(case when MS.単位3 is null then '' else MS.単位3 end) as 食品単位3"
                strSql = strSql & " ,(case when MS.単位4 is null then '' else MS.単位4 end) as 食品単位4"
                strSql = strSql & " ,(case when MS.換算1 is null then 0 else MS.換算1 end ) as 食品換算1"
                strSql = strSql & " ,(case when MS.換算2 is null then 0 else MS.換算2 end ) as 食品換算2"
                strSql = strSql & " ,(case when MS.換算3 is null then 0 else MS.換算3 end ) as 食品換算3"
                strSql = strSql & " ,(case when MS.換算4 is null then 0 else MS.換算4 end ) as 食品換算4"
                strSql = strSql & " ,(case when MS.単価1 is null then 0 else MS.単価1 end ) as 食品単価1"
                strSql = strSql & " ,(case when MS.単価2 is null then 0 else MS.単価2 end ) as 食品単価2"
                strSql = strSql & " ,(case when MS.単価3 is null then 0 else MS.単価3 end ) as 食品単価3"
                strSql = strSql & " ,(case when MS.単価4 is null then 0 else MS.単価4 end ) as 食品単価4"
                strSql = strSql & " ,(case when TKY.使用量単位 is null then 0 else TKY.使用量単位 end) as 使用量単位"
                strSql = strSql & " ,(case when TKY.使用量1 is null then 0 else TKY.使用量1 end ) as 使用量1"
                strSql = strSql & " ,(case when TKY.使用量2 is null then 0 else TKY.使用量2 end ) as 使用量2"
                strSql = strSql & " ,(case when KO.個付表示名 is null then '' else KO.個付表示名 end ) as 学年"
                strSql = strSql & ",(CASE TKY.発注量単位 "
                strSql = strSql & "		WHEN '1' THEN MS.単位1"
                strSql = strSql & "		WHEN '2' THEN MS.単位2 "
                strSql = strSql & "		WHEN '3' THEN MS.単位3"
                strSql = strSql & "		WHEN '4' THEN MS.単位4"
                strSql = strSql & "		ELSE ''  "
                strSql = strSql & " End) as 発注単位文字1"
                strSql = strSql & ",(CASE TKY.使用量単位 "
                strSql = strSql & "		WHEN '1' THEN MS.単位1"
                strSql = strSql & "		WHEN '2' THEN MS.単位2 "
                strSql = strSql & "		WHEN '3' THEN MS.単位3"
                strSql = strSql & "		WHEN '4' THEN MS.単位4"
                strSql = strSql & "		ELSE '' "
                strSql = strSql & " End) as 使用単位文字1"
                strSql = strSql & " ,(case when KOT.個付単位名 is null then '' else KOT.個付単位名 end ) as 個付単位名"
                strSql = strSql & " FROM T_献立予定食品 TKY"
                strSql = strSql & "  LEFT JOIN M_食品 MS ON TKY.食品群 = MS.食品群 AND TKY.食品コード = MS.食品コード AND TKY.食品枝番 = MS.食品枝番 "
                strSql = strSql & "  LEFT JOIN M_業者 GYO ON GYO.業者コード=TKY.発注業者コード "
                strSql = strSql & "  LEFT JOIN M_産地 SAN ON SAN.産地コード=TKY.産地コード "
                strSql = strSql & "  LEFT JOIN M_個付設定 KO ON KO.個付番号 =TKY.個付番号 "
                strSql = strSql & "  LEFT JOIN M_個付単位 KOT ON KOT.個付単位コード =TKY.使用量単位"
                strSql = strSql & " {0} "
                strSql = strSql & " ORDER BY 施設番号, 時間区分, 食種区分, 献立日,献立枝番, 料理番号,料理内表示番号,個付番号 "
                strSql = String.Format(strSql, strWk_where)

            ' Produces exactly the same text as all_cmn_06.
            Case clsEnum.e_data_kind.all_cmn_23
                '一応表だけでも引っ張っておく

                strSql = "SELECT * FROM T_献立予定食品 "
                strSql = strSql & " {0} "
                strSql = String.Format(strSql, strWk_where)

            ' Returns a single row holding the total of 使用量1 over the filtered rows. When no row
            ' matches, SQL SUM returns NULL rather than 0, so the caller must handle a null 合計.
            Case clsEnum.e_data_kind.all_cmn_24
                '一応表だけでも引っ張っておく

                strSql = "SELECT SUM(使用量1) AS 合計  FROM T_献立予定食品  "
                strSql = strSql & " {0} "
                strSql = String.Format(strSql, strWk_where)

            Case Else
                ' Other kinds reach fncGetSqlSisetu only when the shared package setting is
                ' sisetsu. For any other package kind, strSql stays empty and an empty string is
                ' returned.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' Passes the full split arrays, not just field 0, because fncGetSqlSisetu
                    ' reads further filter and flag fields by index. It also passes the WHERE
                    ' clause already built above.
                    strSql = fncGetSqlSisetu(prm_data_kind, strSelect, strWhere, strTblNm, strFlg, strWk_where)
                End If

        End Select
        Return strSql
    End Function

    ''' <summary>
    ''' Builds the sisetu query kinds and returns an empty string for any other kind. It indexes
    ''' strPrmWhere and strPrmFlg directly, so the caller's tab-separated strings must hold enough
    ''' fields, or an index error is raised. sisetu_cmn_08_02 reads filter fields 1–2 and flag
    ''' fields 1–2. sisetu_cmn_23_02 reads filter fields 1–4. sisetu_cmn_23_03 reads filter fields
    ''' 1–2. prm_work_where is the WHERE clause built by fncGetSqlString from filter field 0.
    ''' </summary>
    Protected Overridable Function fncGetSqlSisetu(prm_data_kind As clsEnum.e_data_kind, _
                                      strPrmSelect() As String, _
                                      strPrmWhere() As String, _
                                      strPrmTblNm() As String, _
                                      strPrmFlg() As String, _
                                      prm_work_where As String) As String

        Dim strSql As String = ""
        Dim strWldWk_where As String = prm_work_where
        Dim strWhere1 As String = ""
        Dim strWhere2 As String = ""
        Dim strWork_place As String = ""
        Dim strWhere3 As String = ""
        Dim strWhere4 As String = ""
        ' Used only to obtain the name of the W_在庫集計 table through fncChgWkTblNm in the stock
        ' kinds below.
        Dim clsMainDB As New clsDbMain
        Select Case prm_data_kind
            ' Builds one list for an order group. An inner UNION ALL gathers T_献立予定食品 rows from
            ' the plain and prefixed tables, plus rows derived from W_使用量計算. These are joined to
            ' M_食品, M_食品業者割当, M_発注グループ設定 and W_使用量計算. An outer level adds ソート区分, total grams and
            ' names. Placeholders filled at the end: {0} is the main filter with alias prefixes,
            ' {1} is filter field 1, {2} is clsShard.pub_strWkPlace, and {4} is the main filter
            ' with only the T_献立予定食品 prefix swapped.
            Case clsEnum.e_data_kind.sisetu_cmn_08_02

                strWhere1 = strPrmWhere(1)
                strWhere2 = strPrmWhere(2)
                ' This is taken before the next line rewrites strWldWk_where. This copy changes
                ' only the T_献立予定食品 prefix and leaves any M_施設 or T_献立予定 prefixes as they were.
                strWork_place = strWldWk_where.Replace("T_献立予定食品.", "KS.")

                ' The filters name full tables, but the query uses aliases, so each prefix is
                ' swapped by plain text replacement. Example: "T_献立予定食品.献立日" becomes "KS.献立日" and
                ' "M_施設.施設番号" becomes "SI.施設番号". Matching text inside a string literal would be
                ' rewritten too.
                strWldWk_where = strWldWk_where.Replace("M_施設.", "SI.").Replace("T_献立予定食品.", "KS.").Replace("T_献立予定.", "KT.")
                strWhere1 = strWhere1.Replace("M_施設.", "SI.").Replace("T_献立予定食品.", "KS.").Replace("T_献立予定.", "KT.")
                ' Filter field 1 is the only one where an M_食品 prefix is turned into SH. It is
                ' placed in the WHERE that sits after the SH join.
                strWhere1 = strWhere1.Replace("M_食品.", "SH.")
                strSql = "SELECT A.* " & Environment.NewLine

                ' Computes ソート区分, with 4 as the status tested. A status-4 row gets 2 when 食種区分 is
                ' 0 and 1 for any other 食種区分. A row with another status gets 0 when 献立日 equals
                ' 使用日, and 3 otherwise.
                strSql = strSql & String.Format(", CASE ステータス WHEN {0} THEN CASE WHEN 食種区分=0 THEN 2 ELSE 1 END ELSE CASE WHEN 献立日=使用日 THEN 0 ELSE 3 END END ソート区分", 4) & Environment.NewLine

                ' 合計発注量g adds the five gram columns chosen in the inner query. Those come from
                ' W_使用量計算 whenever a row there matched.
                strSql = strSql & ",発注量g1 + 発注量g2 + 発注量g3 + 発注量g4 + 発注量g5 [合計発注量g]  " & Environment.NewLine

                ' These three lookups join on the 業者コード, 産地コード and 使用時間区分 resolved in the inner
                ' query, so they reflect the CASE choices made there rather than the raw T_献立予定食品
                ' values.
                strSql = strSql & ", CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称]  " & Environment.NewLine
                strSql = strSql & ", CASE WHEN S.産地略称 IS NULL THEN '' ELSE S.産地略称 END [産地略称]  " & Environment.NewLine
                strSql = strSql & ", CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [使用時間区分略称]  " & Environment.NewLine

                strSql = strSql & "FROM (  " & Environment.NewLine
                strSql = strSql & "SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & Environment.NewLine
                strSql = strSql & "	, KS.個付番号, KS.ロット番号, KS.料理番号, KS.料理内表示番号 " & Environment.NewLine
                ' Example: 料理番号 3 becomes 300 for ordinary rows but stays 3 for a status-4 row
                ' with a non-zero 食種区分. The two groups therefore fall into separate numeric ranges
                ' when sorted.
                strSql = strSql & "	, CASE WHEN ステータス=" & 4 & " AND KS.食種区分<>0 THEN KS.料理番号 ELSE KS.料理番号*100 END [ソート用料理番号] " & Environment.NewLine
                strSql = strSql & "	, KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量単位, KS.使用量単位 " & Environment.NewLine
                strSql = strSql & "	, KS.使用量1, KS.使用量2 , KS.使用量3 , KS.使用量4,  KS.使用量5  " & Environment.NewLine
                strSql = strSql & "	, KS.発注量 [発注量1], KS.発注量2 , KS.発注量3 , KS.発注量4 , KS.発注量5  " & Environment.NewLine
                strSql = strSql & " , KS.ステータス, KS.発注登録区分, KS.備考, KS.在庫使用量 " & Environment.NewLine
                strSql = strSql & " , KS.一括合算, KS.発注グループ年, KS.発注グループ番号 " & Environment.NewLine
                ' The 編集発注量 column is passed out under the name 個人主食変更有無.
                strSql = strSql & " , KS.編集発注量 [個人主食変更有無] " & Environment.NewLine
                ' When a W_使用量計算 row matched (UC.施設番号 not null), the gram values come from
                ' UC.使用量gN. Otherwise they come from the KS order grams. The first column reads
                ' KS.発注量g without a digit, while the others read 発注量g2 to 発注量g5.
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.発注量g  ELSE UC.使用量g1 END [発注量g1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.発注量g2 ELSE UC.使用量g2 END [発注量g2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.発注量g3 ELSE UC.使用量g3 END [発注量g3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.発注量g4 ELSE UC.使用量g4 END [発注量g4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.発注量g5 ELSE UC.使用量g5 END [発注量g5]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.使用量1+KS.使用量2+KS.使用量3+KS.使用量4+KS.使用量5 ELSE UC.合計使用量 END [合計使用量]  " & Environment.NewLine
                ' The count is grams divided by 一人分量g and multiplied by 一人分量. It is computed only
                ' when a UC row matched and both 一人分量単位 and 一人分量g are positive, which keeps the
                ' division off zero. Example: 使用量g1 600, 一人分量g 50 and 一人分量 1 give 12. With 一人分量g 0
                ' the result is 0.
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL AND UC.一人分量単位>0 AND UC.一人分量g>0 THEN UC.使用量g1/UC.一人分量g*UC.一人分量 ELSE 0 END [使用個数1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL AND UC.一人分量単位>0 AND UC.一人分量g>0 THEN UC.使用量g2/UC.一人分量g*UC.一人分量 ELSE 0 END [使用個数2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL AND UC.一人分量単位>0 AND UC.一人分量g>0 THEN UC.使用量g3/UC.一人分量g*UC.一人分量 ELSE 0 END [使用個数3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL AND UC.一人分量単位>0 AND UC.一人分量g>0 THEN UC.使用量g4/UC.一人分量g*UC.一人分量 ELSE 0 END [使用個数4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL AND UC.一人分量単位>0 AND UC.一人分量g>0 THEN UC.使用量g5/UC.一人分量g*UC.一人分量 ELSE 0 END [使用個数5]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN UC.施設番号 IS NOT NULL THEN UC.料理名 ELSE '' END [料理名]  " & Environment.NewLine
                ' When flag field 1 is "0", rows with 発注登録区分 2 take 納品日, 納品時刻, price, 業者コード, 発注量単位
                ' and 産地コード from their own stored KS columns. Other rows fall back to M_食品 or
                ' M_食品業者割当 values. Any other flag value skips these overrides entirely.
                If strPrmFlg(1) = "0" Then
                    '個人表示の場合
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN KS.納品日 ELSE '' END [納品日] " & Environment.NewLine
                    ' Example: a row with 発注登録区分 2 and 納品時刻 "0930" yields "09". Other rows get '0'
                    ' when SH is missing or its 納品時刻区分 is 0, and SH.納品時刻時 otherwise.
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN SUBSTRING(KS.納品時刻,1,2) " & Environment.NewLine
                    strSql = strSql & "	            ELSE CASE WHEN SH.食品群 IS NULL OR SH.納品時刻区分=0 THEN '0' ELSE SH.納品時刻時 END END [納品時刻] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN KS.発注量単価 ELSE KS.使用量単価 END [単価] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN KS.発注業者コード " & Environment.NewLine
                    strSql = strSql & "        ELSE CASE WHEN SGW.業者コード IS NULL THEN 0 ELSE SGW.業者コード END END [業者コード] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN KS.発注量単位  " & Environment.NewLine
                    ' For rows without 発注登録区分 2, the unit depends on three cases. It is 1 when SH
                    ' is missing. It is SH.発注単位 when 一人分量単位 is 0 or 1. Otherwise it is 一人分量単位
                    ' itself. Example: 一人分量単位 3 with an SH row gives 3.
                    strSql = strSql & "	            ELSE CASE WHEN SH.食品群 IS NULL THEN 1 " & Environment.NewLine
                    strSql = strSql & "						  ELSE CASE WHEN KS.一人分量単位=0 OR KS.一人分量単位=1 THEN SH.発注単位  " & Environment.NewLine
                    strSql = strSql & "								    ELSE KS.一人分量単位 END END END [発注量単位]  " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN KS.発注登録区分=2 THEN KS.産地コード " & Environment.NewLine
                    strSql = strSql & "	            ELSE CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.産地コード END END [産地コード] " & Environment.NewLine
                    ' The order of precedence for 使用日 is: KS.使用日 if not blank, then UC.使用日 when a
                    ' UC row matched, then 献立日. 使用時間区分 on the next line follows the same order,
                    ' treating values of 0 or less as unset.
                    strSql = strSql & "	, CASE WHEN KS.使用日<>'' THEN KS.使用日 ELSE CASE WHEN UC.施設番号 IS NULL THEN KS.献立日 ELSE UC.使用日 END END [使用日] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN KS.使用時間区分>0 THEN KS.使用時間区分 ELSE CASE WHEN UC.施設番号 IS NULL THEN KS.時間区分 ELSE UC.使用時間区分 END END [使用時間区分] " & Environment.NewLine
                Else
                    ' In this layout 納品日 is always blank, and price, 業者コード, 発注量単位 and 産地コード come
                    ' only from KS.使用量単価, SH or SGW.
                    strSql = strSql & "	, '' [納品日] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL OR SH.納品時刻区分=0 THEN '0' ELSE SH.納品時刻時 END [納品時刻] " & Environment.NewLine
                    strSql = strSql & "	, KS.使用量単価 [単価] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN SGW.業者コード IS NULL THEN 0 ELSE SGW.業者コード END [業者コード] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 " & Environment.NewLine
                    strSql = strSql & "		 ELSE CASE WHEN KS.一人分量単位=0 OR KS.一人分量単位=1 THEN SH.発注単位  " & Environment.NewLine
                    strSql = strSql & "			       ELSE KS.一人分量単位 END END [発注量単位]  " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.産地コード END [産地コード] " & Environment.NewLine
                    ' The row's own 使用日 and 使用時間区分 are ignored here. Only a matched UC row can
                    ' replace 献立日 and 時間区分.
                    strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.献立日 ELSE UC.使用日 END [使用日] " & Environment.NewLine
                    strSql = strSql & "	, CASE WHEN UC.施設番号 IS NULL THEN KS.時間区分 ELSE UC.使用時間区分 END [使用時間区分] " & Environment.NewLine
                End If
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注単位 END [食品発注単位]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注まるめ END [発注まるめ]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注まるめ桁 END [発注まるめ桁]  " & Environment.NewLine
                ' Fixed values are used when SH is missing: 単位1 'Kg' with 換算1 1000, the other 換算
                ' and ロット換算 1, prices 0, and other units ''. These columns are therefore not NULL
                ' for such rows.
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 'Kg' ELSE SH.単位1 END [単位1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位2 END [単位2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位3 END [単位3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位4 END [単位4]  " & Environment.NewLine

                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1000 ELSE SH.換算1 END [換算1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算2 END [換算2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算3 END [換算3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算4 END [換算4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価1 END [単価1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価2 END [単価2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価3 END [単価3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価4 END [単価4]  " & Environment.NewLine

                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位1 END [ロット単位1] " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位2 END [ロット単位2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位3 END [ロット単位3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位4 END [ロット単位4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算1 END [ロット換算1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算2 END [ロット換算2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算3 END [ロット換算3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算4 END [ロット換算4]  " & Environment.NewLine

                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価1 END [ロット単価1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価2 END [ロット単価2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価3 END [ロット単価3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価4 END [ロット単価4]  " & Environment.NewLine

                ' A food with no M_食品 row is shown with a marker built from its key. Example: 食品群
                ' 1, 食品コード 23 and 食品枝番 'A' give '*****食品未存在:1-23-A*****'.
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '*****食品未存在:'+CAST(KS.食品群 AS NVARCHAR(3))+'-'+CAST(KS.食品コード AS NVARCHAR(3))+'-'+KS.食品枝番+'*****' ELSE SH.呼び名  END [呼び名]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.規格 END [規格]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.在庫区分 END [在庫区分]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [時間区分略称]  " & Environment.NewLine

                ' This template is formatted on its own before being appended. Its placeholders
                ' are used up there and cannot clash with {0}–{4} of the outer Format.
                Dim strNouhinSitei As String = ""
                strNouhinSitei = "	, CASE WHEN SH.食品群 IS NULL THEN 0  " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "     ELSE CASE WHEN SH.納品日指定<>0 THEN SH.納品日指定 " & Environment.NewLine
                ' UC.使用時間区分 is NULL for rows with no UC match. For those rows the first two range
                ' tests are never true, and only the third setting can apply.
                strNouhinSitei = strNouhinSitei & "          ELSE CASE WHEN ((HGP.納品日範囲設定={0} AND UC.使用時間区分={3}) " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "	                    OR (HGP.納品日範囲設定={1} AND UC.使用時間区分 BETWEEN {3} AND {4}) " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "	                    OR (HGP.納品日範囲設定={2})) AND SH.発注区分={5} THEN HGP.納品日指定 " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "	            ELSE SH.納品日指定 END " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "	       END " & Environment.NewLine
                strNouhinSitei = strNouhinSitei & "     END [納品日指定] "

                ' With the arguments 1, 2, 3, 1, 3, 0, the rule works as follows. No SH row gives
                ' 0. A non-zero SH.納品日指定 is kept as is. Otherwise, when SH.発注区分 is 0, HGP.納品日指定 is
                ' used if 納品日範囲設定 is 1 and 使用時間区分 is 1, if it is 2 and 使用時間区分 is 1 to 3, or if it
                ' is 3. In every other case the row keeps SH.納品日指定, which is 0 at that point.
                strSql = strSql & String.Format(strNouhinSitei, 1, 2, 3, 1, 3, 0) & Environment.NewLine

                ' 在庫締日 comes straight from M_発注グループ設定. 食種表示順 comes from M_施設食種 and falls back to
                ' 0.
                strSql = strSql & "	, HGP.在庫締日 " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SSS.表示順 IS NULL THEN 0 ELSE SSS.表示順 END [食種表示順] " & Environment.NewLine
                ' The status list depends on flag field 1: (0,1,3) for "0" and (0,1) otherwise.
                ' Status-4 rows enter only through the branches added further down.
                Dim strWork_place_sta As String = ""
                If strPrmFlg(1) = "0" Then
                    strWork_place_sta = String.Format("({0},{1},{2})", 0, 1, 3)
                    '個人表示の場合
                    strSql = strSql & "FROM (" & Environment.NewLine
                    strSql = strSql & "  SELECT KS.* " & Environment.NewLine
                    strSql = strSql & "  FROM T_献立予定食品 KS " & Environment.NewLine
                    ' strPrmFlg(2) is concatenated into the SQL as is, so it must be a bare value.
                    ' The whole text later passes through String.Format, so neither this value nor
                    ' other concatenated text may contain braces.
                    strSql = strSql & "  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 AND SI.発注グループ番号=" & strPrmFlg(2) & Environment.NewLine
                    ' A row is kept only if T_献立カレンダー has a 時間区分 0 entry for the same 施設番号, 食種区分,
                    ' 献立枝番 and 献立日 with 実施フラグ 1.
                    strSql = strSql & "  INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                    strSql = strSql & "  ON KC.施設番号 = KS.施設番号 " & Environment.NewLine
                    strSql = strSql & "    AND KC.時間区分 = 0" & Environment.NewLine
                    strSql = strSql & "    AND KC.食種区分 = KS.食種区分 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立枝番 = KS.献立枝番 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立日   = KS.献立日 " & Environment.NewLine
                    strSql = strSql & "    AND KC.実施フラグ=1 " & Environment.NewLine
                    ' {4} must start with WHERE for the following AND to read correctly. When the
                    ' main filter is empty, these AND terms attach to the calendar join's ON
                    ' clause instead. For an inner join, that keeps the same rows. 発注グループ年 ''
                    ' limits this branch to rows with no order-group year set.
                    strSql = strSql & "  {4} AND 発注グループ年='' AND ステータス IN " & strWork_place_sta & Environment.NewLine
                    strSql = strSql & "  UNION ALL " & Environment.NewLine
                    ' This second source is the same table under the {2} prefix, with the same
                    ' calendar test and status list but without the 発注グループ番号, 発注グループ年 and
                    ' main-filter conditions.
                    strSql = strSql & "  SELECT KS.* " & Environment.NewLine
                    strSql = strSql & "  FROM [{2}T_献立予定食品]  KS " & Environment.NewLine
                    strSql = strSql & "  INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                    strSql = strSql & "  ON KC.施設番号 = KS.施設番号 " & Environment.NewLine
                    strSql = strSql & "    AND KC.時間区分 = 0" & Environment.NewLine
                    strSql = strSql & "    AND KC.食種区分 = KS.食種区分 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立枝番 = KS.献立枝番 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立日   = KS.献立日 " & Environment.NewLine
                    strSql = strSql & "    AND KC.実施フラグ=1 " & Environment.NewLine
                    strSql = strSql & "  WHERE ステータス IN " & strWork_place_sta & Environment.NewLine
                Else
                    ' Outside the "0" layout, only the unprefixed T_献立予定食品 is read at this point,
                    ' with statuses 0 and 1 under the same calendar and order-group conditions.
                    strWork_place_sta = String.Format("({0},{1})", 0, 1)
                    strSql = strSql & "FROM (" & Environment.NewLine
                    strSql = strSql & "  SELECT KS.* " & Environment.NewLine
                    strSql = strSql & "  FROM T_献立予定食品 KS " & Environment.NewLine
                    strSql = strSql & "  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 AND SI.発注グループ番号=" & strPrmFlg(2) & Environment.NewLine
                    strSql = strSql & "  INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                    strSql = strSql & "  ON KC.施設番号 = KS.施設番号 " & Environment.NewLine
                    strSql = strSql & "    AND KC.時間区分 = 0" & Environment.NewLine
                    strSql = strSql & "    AND KC.食種区分 = KS.食種区分 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立枝番 = KS.献立枝番 " & Environment.NewLine
                    strSql = strSql & "    AND KC.献立日   = KS.献立日 " & Environment.NewLine
                    strSql = strSql & "    AND KC.実施フラグ=1 " & Environment.NewLine
                    strSql = strSql & "  {4} AND ステータス IN " & strWork_place_sta & Environment.NewLine

                End If

                ' Builds status-4 rows from the prefixed W_使用量計算 where 個人主食料理番号 is above 0, padded
                ' with constants to stand in for T_献立予定食品 rows. UNION ALL matches columns by
                ' position. This list must therefore keep the same number and order of columns as
                ' the KS.* it is combined with.
                Dim strWkTbl As String = ""
                strWkTbl = "  SELECT UC.施設番号, UC.時間区分, UC.食種区分, UC.献立枝番, UC.献立日 " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,UC.連番, 0 [個付番号], 0 [ロット番号], UC.料理番号, 0 [個付フラグ], 0 [個付内容量] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,UC.食品群, UC.食品コード, UC.食品枝番 " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,UC.一人分量単位, UC.使用量単位, UC.一人分量, UC.一人分量g " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [使用量1],0 [一人分量2],0 [一人分量g2],0 [使用量2],0 [使用量3],0 [使用量4],0 [使用量5] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [使用量単価],'' [使用日], 0 [使用時間区分] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [業者コード], 0 [熱損耗フラグ], 0 [切り方コード] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,'' [納品日], '' [納品時間] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,UC.使用量g1,UC.使用量g2 ,UC.使用量g3 ,UC.使用量g4 ,UC.使用量g5 " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [発注量],0 [発注量2],0 [発注量3],0 [発注量4],0 [発注量5] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [発注量単位],0 [発注量単価],0 [発注業者コード],0 [在庫使用量],0 [編集発注量],0 [産地コード] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [納品量],0 [納品量2],0 [納品量3],0 [納品量4],0 [納品量5] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,0 [納品量単位] ,0 [納品単価], 0 [納品業者コード], 0 [納品産地コード] " & Environment.NewLine
                strWkTbl = strWkTbl & "  ,'' [備考],0 [一括合算],'' [発注グループ年], 0 [発注グループ番号] " & Environment.NewLine
                ' Status 4 is the value that ソート区分 and ソート用料理番号 test for in the outer levels.
                strWkTbl = strWkTbl & "  ,0 [発注登録区分], 0 [購入実績フラグ]," & 4 & " [ステータス] " & Environment.NewLine
                strWkTbl = strWkTbl & "  , UC.料理内表示番号, '' [更新ユーザー名], '' [更新日付] " & Environment.NewLine
                strWkTbl = strWkTbl & "  FROM [{2}W_使用量計算] UC " & Environment.NewLine
                strWkTbl = strWkTbl & "  WHERE UC.個人主食料理番号>0 " & Environment.NewLine
                If strPrmFlg(1) = "0" Then
                    ' In the "0" layout, status-4 rows with 発注登録区分 2 are added from two sources.
                    ' The first is the unprefixed table under filter {0} with 発注グループ年 ''. The
                    ' second is the prefixed table, kept only where its 発注グループ年 and 発注グループ番号
                    ' appear in the prefixed W_発注グループ.
                    strSql = strSql & "  UNION ALL " & Environment.NewLine
                    strSql = strSql & "  SELECT KS.* FROM T_献立予定食品 KS " & Environment.NewLine
                    strSql = strSql & "  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 AND SI.発注グループ番号=" & strPrmFlg(2) & Environment.NewLine
                    ' {0} is the main filter with alias prefixes. It must start with WHERE,
                    ' because AND follows directly.
                    strSql = strSql & "  {0} AND 発注グループ年='' AND ステータス=" & 4 & Environment.NewLine
                    strSql = strSql & "    AND KS.発注登録区分=" & 2 & Environment.NewLine
                    strSql = strSql & "  UNION ALL " & Environment.NewLine
                    strSql = strSql & "  SELECT KS.* FROM [{2}T_献立予定食品] KS " & Environment.NewLine
                    strSql = strSql & "  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 AND SI.発注グループ番号=" & strPrmFlg(2) & Environment.NewLine
                    strSql = strSql & "  INNER JOIN [{2}W_発注グループ] WHG " & Environment.NewLine
                    strSql = strSql & "  ON  KS.発注グループ年 = WHG.発注グループ年 " & Environment.NewLine
                    strSql = strSql & "  AND KS.発注グループ番号 = WHG.発注グループ番号 " & Environment.NewLine
                    strSql = strSql & "  WHERE ステータス=" & 4 & Environment.NewLine
                    strSql = strSql & "    AND KS.発注登録区分=" & 2 & Environment.NewLine
                    strSql = strSql & "  UNION ALL " & Environment.NewLine
                    ' The W_使用量計算 rows are appended last. The next statement continues strWkTbl's
                    ' WHERE, so it adds UC.発注登録区分 0 to the 個人主食料理番号 test.
                    strSql = strSql & strWkTbl
                    '　　　使用量計算後は発注登録されたデーター入力された個人分主食を表示しない
                    strSql = strSql & "    AND UC.発注登録区分=" & 0 & Environment.NewLine
                Else
                    strSql = strSql & "  UNION ALL " & Environment.NewLine
                    strSql = strSql & strWkTbl
                End If
                ' The combined rows are named KS again, so the KS.x expressions in the column list
                ' above resolve against the union.
                strSql = strSql & "  ) KS " & Environment.NewLine
                strSql = strSql & "INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 " & Environment.NewLine
                ' These are inner joins. A row drops out if its facility has no M_発注グループ設定 entry
                ' or its 時間区分 has no M_時間区分 entry.
                strSql = strSql & "INNER JOIN M_発注グループ設定 HGP ON HGP.発注グループ番号 = SI.発注グループ番号 " & Environment.NewLine
                strSql = strSql & "INNER JOIN M_時間区分 TM ON TM.時間区分 = KS.時間区分 " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_施設食種 SSS ON KS.施設番号=SSS.施設番号 AND KS.食種区分=SSS.食種区分 " & Environment.NewLine
                ' UC is matched on 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 and 連番, but not on 個付番号 or ロット番号.
                ' Rows that differ only in those two columns share one UC row. The status-4 rows
                ' built from W_使用量計算 match the row they came from.
                strSql = strSql & "LEFT JOIN [{2}W_使用量計算] UC " & Environment.NewLine
                strSql = strSql & "ON KS.施設番号 = UC.施設番号 " & Environment.NewLine
                strSql = strSql & "    AND KS.時間区分 = UC.時間区分 " & Environment.NewLine
                strSql = strSql & "    AND KS.食種区分 = UC.食種区分 " & Environment.NewLine
                strSql = strSql & "    AND KS.献立枝番 = UC.献立枝番 " & Environment.NewLine
                strSql = strSql & "    AND KS.献立日   = UC.献立日 " & Environment.NewLine
                strSql = strSql & "    AND KS.連番 = UC.連番 " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & Environment.NewLine
                ' An M_食品業者割当 row is picked per food key and per 発注グループ番号 of the row's facility.
                strSql = strSql & "LEFT JOIN M_食品業者割当 SGW " & Environment.NewLine
                strSql = strSql & "  ON  KS.食品群 = SGW.食品群 AND KS.食品コード = SGW.食品コード AND KS.食品枝番 = SGW.食品枝番 " & Environment.NewLine
                strSql = strSql & " AND  SI.発注グループ番号 = SGW.発注グループ番号 " & Environment.NewLine
                ' {1} is filter field 1 with prefixes swapped. It is the whole WHERE condition
                ' here, so it must not be empty.
                strSql = strSql & "WHERE {1} ) A " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_業者 G ON G.業者コード = A.業者コード " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_産地 S ON S.産地コード = A.産地コード " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_時間区分 TM ON TM.時間区分 = A.使用時間区分 " & Environment.NewLine
                ' Filter field 2 applies to the finished rows of A, so it must use output column
                ' names such as 業者略称 or ソート区分, not table prefixes. It is concatenated before
                ' String.Format, so it must not contain braces.
                If strWhere2.Length > 0 Then
                    strSql = strSql & "WHERE " & strWhere2 & Environment.NewLine
                End If
                ' pub_strWkPlace goes inside square brackets in front of each prefixed table name,
                ' so the prefix and the name form one bracketed identifier.
                strSql = String.Format(strSql, strWldWk_where, strWhere1, clsShard.pub_strWkPlace, strWhere2, strWork_place)

            ' Lists M_食品 rows with 在庫区分 1 together with stock values. T_在庫 is joined four times,
            ' as ZKT00, ZKT99, ZKN00 and ZKN99, and each alias is restricted by its own filter
            ' field 1 to 4. A per-food sum from W_在庫集計 is joined as well.
            Case clsEnum.e_data_kind.sisetu_cmn_23_02

                ' This replaces the bare text M_食品, not only the prefix, with SH. The result {0}
                ' is applied outside the derived table A.
                strWork_place = strWldWk_where.Replace("M_食品", "SH")
                ' Each filter field is renamed to its alias, prefixed with AND and placed in that
                ' alias's join condition, not in WHERE. It narrows which T_在庫 row is matched,
                ' never which foods are listed. Example: field 1 "T_在庫.年月日=X" becomes "AND
                ' ZKT00.年月日=X". An empty field adds nothing, so any T_在庫 row of that food matches.
                strWhere1 = strPrmWhere(1).Replace("T_在庫", "ZKT00")
                '現在庫
                strWhere1 = IIf(strWhere1.Length = 0, "", "AND ") & strWhere1
                strWhere2 = strPrmWhere(2).Replace("T_在庫", "ZKT99")
                '翌在庫
                strWhere2 = IIf(strWhere2.Length = 0, "", "AND ") & strWhere2
                strWhere3 = strPrmWhere(3).Replace("T_在庫", "ZKN00")
                '前在庫
                strWhere3 = IIf(strWhere3.Length = 0, "", "AND ") & strWhere3
                strWhere4 = strPrmWhere(4).Replace("T_在庫", "ZKN99")
                '当在庫
                strWhere4 = IIf(strWhere4.Length = 0, "", "AND ") & strWhere4
                strSql = "SELECT * FROM ( " & Environment.NewLine
                strSql = strSql & "  SELECT SH.食品群, SH.食品コード, SH.食品枝番, SH.呼び名 " & Environment.NewLine
                ' -1 marks a food with no ZKT00 match, which separates it from a stored 在庫単位 of 0.
                strSql = strSql & " , CASE WHEN ZKT00.食品群 IS NULL THEN -1 ELSE ZKT00.在庫単位 END [当月繰越在庫単位] " & Environment.NewLine
                ' The two flags are 1 when a ZKT99 or ZKN99 row matched, and 0 otherwise.
                strSql = strSql & " , CASE WHEN ZKT99.食品群 IS NULL THEN 0  ELSE 1              END [当月棚卸済フラグ] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKN99.食品群 IS NULL THEN 0  ELSE 1              END [翌月棚卸済フラグ] " & Environment.NewLine
                ' 予定在庫g is purchases minus issues plus adjustment. Example: 5000 bought, 3200
                ' issued and -100 adjusted give 1700. A food with no W_在庫集計 rows gets 0.
                strSql = strSql & " , CASE WHEN WZT.食品群 IS NULL THEN 0  ELSE (WZT.購入量g - WZT.払出量g + WZT.在庫調整量g) END [予定在庫g] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT99.食品群 IS NULL THEN 0  ELSE ZKT99.在庫単位 END [棚卸在庫単位] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT99.食品群 IS NULL THEN 0  ELSE ZKT99.在庫量   END [棚卸在庫量] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT99.食品群 IS NULL THEN 0  ELSE ZKT99.在庫量g  END [棚卸在庫量g] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKN00.食品群 IS NULL THEN 0  ELSE ZKN00.在庫単位 END [繰越在庫単位] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKN00.食品群 IS NULL THEN 0  ELSE ZKN00.在庫量   END [繰越在庫量] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKN00.食品群 IS NULL THEN 0  ELSE ZKN00.在庫量g  END [繰越在庫量g] " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 'Kg' ELSE SH.単位1 END [単位1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位2 END [単位2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位3 END [単位3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位4 END [単位4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1000 ELSE SH.換算1 END [換算1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算2 END [換算2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算3 END [換算3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算4 END [換算4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価1 END [単価1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価2 END [単価2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価3 END [単価3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価4 END [単価4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位1 END [ロット単位1] " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位2 END [ロット単位2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位3 END [ロット単位3]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位4 END [ロット単位4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算1 END [ロット換算1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算2 END [ロット換算2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算3 END [ロット換算3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算4 END [ロット換算4]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価1 END [ロット単価1]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価2 END [ロット単価2]  " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価3 END [ロット単価3]  " & Environment.NewLine
                strSql = strSql & " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価4 END [ロット単価4]  " & Environment.NewLine
                strSql = strSql & "FROM M_食品 SH " & Environment.NewLine
                strSql = strSql & "LEFT JOIN T_在庫 ZKT00 " & Environment.NewLine
                strSql = strSql & "  ON ZKT00.食品群=SH.食品群 AND ZKT00.食品コード=SH.食品コード AND ZKT00.食品枝番=SH.食品枝番 {1} " & Environment.NewLine
                strSql = strSql & "LEFT JOIN T_在庫 ZKT99 " & Environment.NewLine
                strSql = strSql & "  ON ZKT99.食品群=SH.食品群 AND ZKT99.食品コード=SH.食品コード AND ZKT99.食品枝番=SH.食品枝番 {2} " & Environment.NewLine
                strSql = strSql & "LEFT JOIN T_在庫 ZKN00 " & Environment.NewLine
                strSql = strSql & "  ON ZKN00.食品群=SH.食品群 AND ZKN00.食品コード=SH.食品コード AND ZKN00.食品枝番=SH.食品枝番 {3} " & Environment.NewLine
                strSql = strSql & "LEFT JOIN T_在庫 ZKN99 " & Environment.NewLine
                strSql = strSql & "  ON ZKN99.食品群=SH.食品群 AND ZKN99.食品コード=SH.食品コード AND ZKN99.食品枝番=SH.食品枝番 {4} " & Environment.NewLine
                strSql = strSql & "LEFT JOIN " & Environment.NewLine
                ' W_在庫集計 is summed per food key, adding the 入所者 and 職員 columns together.
                ' fncChgWkTblNm supplies the table name actually read.
                strSql = strSql & "     (SELECT 食品群,食品コード,食品枝番" & Environment.NewLine
                strSql = strSql & "            ,SUM(購入量g_入所者) + SUM(購入量g_職員) [購入量g]" & Environment.NewLine
                strSql = strSql & "            ,SUM(払出量g_入所者) + SUM(払出量g_職員) [払出量g]" & Environment.NewLine
                strSql = strSql & "            ,SUM(在庫調整量g) [在庫調整量g]" & Environment.NewLine
                strSql = strSql & "       FROM " & clsMainDB.fncChgWkTblNm("W_在庫集計") & Environment.NewLine
                strSql = strSql & "       GROUP BY 食品群, 食品コード, 食品枝番) WZT " & Environment.NewLine
                strSql = strSql & "  ON WZT.食品群=SH.食品群 AND WZT.食品コード=SH.食品コード AND WZT.食品枝番=SH.食品枝番 " & Environment.NewLine
                ' SH is the driving table, so each food appears once for every combination of
                ' matched T_在庫 rows under the four aliases.
                strSql = strSql & "WHERE SH.在庫区分=1 " & Environment.NewLine
                strSql = strSql & ") A " & Environment.NewLine
                strSql = strSql & "{0} "
                strSql = strSql & "ORDER BY 食品群, 食品コード, 食品枝番 "
                ' Fills {0} with the outer filter and {1}–{4} with the AND conditions for ZKT00,
                ' ZKT99, ZKN00 and ZKN99 in that order.
                strSql = String.Format(strSql, strWork_place, strWhere1, strWhere2, strWhere3, strWhere4)

            ' Lists M_食品 rows with 在庫区分 1 that have no T_在庫 row with '00' at positions 7–8 of 年月日
            ' matching filter field 2. Each listed food also carries its ZKT00 values, matched
            ' under filter field 1.
            Case clsEnum.e_data_kind.sisetu_cmn_23_03

                strWork_place = strWldWk_where.Replace("M_食品", "SH")
                strWhere1 = strPrmWhere(1).Replace("T_在庫", "ZKT00")
                '現在庫
                strWhere1 = IIf(strWhere1.Length = 0, "", "AND ") & strWhere1
                strWhere2 = strPrmWhere(2).Replace("T_在庫", "ZKA00")
                '翌在庫
                strWhere2 = IIf(strWhere2.Length = 0, "", "AND ") & strWhere2
                strSql = "SELECT * FROM ( " & Environment.NewLine
                strSql = strSql & "  SELECT SH.食品群, SH.食品コード, SH.食品枝番, SH.呼び名 " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT00.食品群 IS NULL THEN 0  ELSE 1              END [当月棚卸済フラグ] " & Environment.NewLine
                ' The 繰越 columns are 0 when no ZKT00 row matched. 当月棚卸済フラグ on the previous line
                ' tells a missing row apart from stored zeros.
                strSql = strSql & " , CASE WHEN ZKT00.食品群 IS NULL THEN 0  ELSE ZKT00.在庫単位 END [繰越在庫単位] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT00.食品群 IS NULL THEN 0  ELSE ZKT00.在庫量   END [繰越在庫量] " & Environment.NewLine
                strSql = strSql & " , CASE WHEN ZKT00.食品群 IS NULL THEN 0  ELSE ZKT00.在庫量g  END [繰越在庫量g] " & Environment.NewLine
                strSql = strSql & "	, SH.単位1 , SH.単位2, SH.単位3, SH.単位4  " & Environment.NewLine
                strSql = strSql & "	, SH.換算1 , SH.換算2, SH.換算3, SH.換算4  " & Environment.NewLine
                strSql = strSql & "	, SH.単価1 , SH.単価2, SH.単価3, SH.単価4  " & Environment.NewLine
                strSql = strSql & "	, SH.発注単位 " & Environment.NewLine
                strSql = strSql & "FROM M_食品 SH " & Environment.NewLine
                strSql = strSql & "LEFT JOIN T_在庫 ZKT00 " & Environment.NewLine
                strSql = strSql & "  ON ZKT00.食品群=SH.食品群 AND ZKT00.食品コード=SH.食品コード AND ZKT00.食品枝番=SH.食品枝番 {1} " & Environment.NewLine
                ' ZKA00 holds only the '00' rows. The IS NULL test below keeps foods for which
                ' none of them matched. A tighter filter field 2 therefore lets more foods
                ' through.
                strSql = strSql & "LEFT JOIN (SELECT * FROM T_在庫  WHERE SUBSTRING(年月日,7,2)='00') ZKA00 " & Environment.NewLine
                strSql = strSql & "  ON ZKA00.食品群=SH.食品群 AND ZKA00.食品コード=SH.食品コード AND ZKA00.食品枝番=SH.食品枝番 {2} " & Environment.NewLine
                strSql = strSql & "WHERE SH.在庫区分=1 " & Environment.NewLine
                strSql = strSql & "  AND ZKA00.食品群 IS NULL " & Environment.NewLine
                strSql = strSql & ") A " & Environment.NewLine
                strSql = strSql & "{0} "
                strSql = strSql & "ORDER BY 食品群, 食品コード, 食品枝番 "
                strSql = String.Format(strSql, strWork_place, strWhere1, strWhere2, strWhere3)

            ' Returns T_在庫 rows and W_在庫集計 rows as one list, each joined to its M_食品 row. Because
            ' this join is inner, rows whose food key has no M_食品 entry drop out.
            Case clsEnum.e_data_kind.sisetu_cmn_23_06
                strWork_place = strWldWk_where.Replace("M_食品", "SH")
                strSql = strSql & "SELECT DY.* " & Environment.NewLine
                strSql = strSql & " , SH.食品群, SH.食品コード, SH.食品枝番, SH.呼び名 " & Environment.NewLine
                strSql = strSql & "	, SH.単位1 , SH.単位2, SH.単位3, SH.単位4  " & Environment.NewLine
                strSql = strSql & "	, SH.換算1 , SH.換算2, SH.換算3, SH.換算4  " & Environment.NewLine
                strSql = strSql & "	, SH.単価1 , SH.単価2, SH.単価3, SH.単価4  " & Environment.NewLine
                strSql = strSql & "FROM (" & Environment.NewLine
                strSql = strSql & "	SELECT " & Environment.NewLine
                ' T_在庫 dates are collapsed: '00' at positions 7–8 becomes '00000000', and anything
                ' else becomes '99999999'. Compared as strings, these sort before and after any
                ' other eight-digit string of digits in the ORDER BY.
                strSql = strSql & "	   CASE SUBSTRING(年月日,7,2) WHEN '00' THEN '00000000' ELSE '99999999' END [年月日]" & Environment.NewLine
                strSql = strSql & " , 食品群, 食品コード, 食品枝番, 在庫単位, 備考 " & Environment.NewLine
                ' A T_在庫 row contributes 0 purchases and issues. Its 在庫量g is carried as 在庫調整量g, so
                ' both branches line up column by column in the UNION ALL.
                strSql = strSql & "	, 0 [購入量g_入所者], 0 [購入量g_職員], 0 [払出量g_入所者], 0 [払出量g_職員], 在庫量g [在庫調整量g] " & Environment.NewLine
                strSql = strSql & " FROM T_在庫 " & Environment.NewLine
                ' {0} filters only the T_在庫 branch. W_在庫集計 rows are never filtered here.
                strSql = strSql & "{0} "
                strSql = strSql & "UNION ALL " & Environment.NewLine
                strSql = strSql & "	SELECT 年月日, 食品群, 食品コード, 食品枝番, 在庫単位, 備考 " & Environment.NewLine
                strSql = strSql & "	, 購入量g_入所者, 購入量g_職員, 払出量g_入所者, 払出量g_職員, 在庫調整量g " & Environment.NewLine
                strSql = strSql & "	FROM " & clsMainDB.fncChgWkTblNm("W_在庫集計") & Environment.NewLine
                strSql = strSql & ") DY " & Environment.NewLine
                strSql = strSql & "INNER JOIN M_食品 SH " & Environment.NewLine
                strSql = strSql & "  ON DY.食品群=SH.食品群 AND DY.食品コード=SH.食品コード AND DY.食品枝番=SH.食品枝番 " & Environment.NewLine
                ' Sorting by the collapsed 年月日 first groups all rows of one date together, ahead
                ' of the food key.
                strSql = strSql & "ORDER BY DY.年月日, DY.食品群, DY.食品コード, DY.食品枝番 "
                strSql = String.Format(strSql, strWork_place)
        End Select
        Return strSql
    End Function

End Class
