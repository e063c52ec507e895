''' <summary>
''' Builds SQL text for two request kinds: cooking-style subcategories paired with their
''' major-category names, and a list of table names. Only element 0 of the tab-split WHERE argument
''' is used, and only the first kind uses it. Unmatched kinds return "".
''' </summary>
Public Class clsDbSqlOth

    ''' <summary>
    ''' SQL文字列取得処理
    ''' </summary>
    ''' <param name="emGyoumuKind">業務区分</param>
    ''' <param name="prm_strSelect">SELECT句</param>
    ''' <param name="prm_strWhere">WHERE句</param>
    ''' <param name="prm_strTblNm">テーブル名称</param>
    ''' <returns>sql "Sql文字列"</returns>
    ''' <remarks>各画面で指定されたクエリを組み込む</remarks>
    Public Function fncGetSqlString(ByVal emGyoumuKind As clsEnum.e_data_kind, _
                                    Optional ByVal prm_strSelect As String = "", _
                                    Optional ByVal prm_strWhere As String = "", _
                                    Optional ByVal prm_strTblNm As String = "", _
                                    Optional ByVal prm_strFlg As String = "") As String
        Dim sql As String = ""
        Dim strSel() As String          'SELECT句引数
        Dim strWhr() As String          'WHERE句引数
        Dim strTbl() As String          'テーブル名
        Dim strFlg() As String          'フラグ群
        Dim strWhrKariJoken As String = ""
        strSel = prm_strSelect.Split(vbTab)
        strWhr = prm_strWhere.Split(vbTab)
        strTbl = prm_strTblNm.Split(vbTab)
        strFlg = prm_strFlg.Split(vbTab)

        ' For example, "TSM.表示順 < 10" becomes "WHERE TSM.表示順 < 10" plus a newline, and "" leaves
        ' the placeholder empty.
        strWhrKariJoken = If(strWhr(0).Length > 0, _
                             "WHERE " + strWhr(0) + System.Environment.NewLine, "")

        Select Case emGyoumuKind
            Case clsEnum.e_data_kind.o_ryo_sel     '予定献立詳細 料理の調理形態小分類リスト
                ' M_調理形態 is joined to itself: TDM rows with 小分類 0 serve as major-category headers,
                ' and TSM rows with a positive 小分類 attach to them by 大分類. Conditions must qualify
                ' columns with TDM or TSM, because both sides share column names.
                sql = _
                    "SELECT TDM.調理形態表示名 AS 大分類表示名称, TSM.調理形態表示名 AS 小分類表示名称, TDM.表示順 [大分類表示順], TSM.表示順 [小分類表示順]" + System.Environment.NewLine + _
                    ", TSM.調理形態大分類, TSM.調理形態小分類 " + System.Environment.NewLine + _
                    "FROM M_調理形態 AS TDM " + System.Environment.NewLine + _
                    "INNER JOIN M_調理形態 AS TSM  " + System.Environment.NewLine + _
                    "ON  TDM.調理形態大分類 = TSM.調理形態大分類  " + System.Environment.NewLine + _
                    "AND TDM.調理形態小分類 = 0  " + System.Environment.NewLine + _
                    "AND TSM.調理形態小分類 > 0  " + System.Environment.NewLine + _
                    "{0} " + _
                    "ORDER BY TSM.表示順 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case clsEnum.e_data_kind.o_tbllst
                ' This case takes no argument and lists TABLE_NAME values filtered on TABLE_TYPE.
                sql = "SELECT TABLE_NAME " + System.Environment.NewLine + _
                      "FROM INFORMATION_SCHEMA.TABLES  " + System.Environment.NewLine + _
                      "WHERE TABLE_TYPE = 'TABLE'  " + System.Environment.NewLine
        End Select

        Return sql

    End Function

End Class
