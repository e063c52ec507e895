' Builds SQL text for meal-planning work and runs some of it. The pieces are WHERE fragments over
' the menu key columns, UPDATE statements that recompute per-person amounts for actual-menu foods,
' and DELETE/INSERT batches that refill two allergy work tables. Other helpers look up facility
' numbers and stock rows, and check for or drop tables and indexes. Statements are put together
' with String.Format and run through clsDbMain: fncGetQueryData returns a DataTable, and fncDbExec
' runs an array of statements. Text values placed inside quoted literals go through
' fncEscSqlLiteral first, while numeric values are inserted as given.
Option Explicit On 

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SqlClient
Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum
Imports System.Text
Imports System.Reflection


Partial Public Class clsCommon

#Region "給食作業用WHERE（クエリ）文作成"

    ''' <summary>
    ''' Returns a WHERE body without the WHERE keyword. Each column name is preceded by a literal
    ''' "{0}" that survives this method, so the caller must String.Format the result with a column
    ''' prefix, such as an alias, or with an empty string. A Nothing argument drops that condition.
    ''' The facility condition always comes first and is always present. For example, facility 1,
    ''' time 2, other keys Nothing, date_from "A" and date_to "" give "{0}施設番号=1 AND {0}時間区分=2 AND
    ''' {0}献立日 &gt;='A'".
    ''' </summary>
    Private Function fncGetHachuKaijoWhereBase(ByVal prm_sisetu_no As String, ByVal prm_time_kbn As String, ByVal prm_ssyu_kbn As String, ByVal prm_eda_no As String _
                                               , ByVal prm_date As String, Optional ByVal prm_date_from As String = "", Optional ByVal prm_date_to As String = "" _
                                               , Optional ByVal prm_ryo_no As String = Nothing, Optional ByVal prm_renban As String = Nothing) As String
        Dim strSQLWhereBase As String = ""

        strSQLWhereBase = "{0}" & String.Format("施設番号={0}", prm_sisetu_no)
        If IsNothing(prm_time_kbn) = False Then strSQLWhereBase += " AND {0}" & String.Format("時間区分={0}", prm_time_kbn)
        If IsNothing(prm_ssyu_kbn) = False Then strSQLWhereBase += " AND {0}" & String.Format("食種区分={0}", prm_ssyu_kbn)
        If IsNothing(prm_eda_no) = False Then strSQLWhereBase += " AND {0}" & String.Format("献立枝番={0}", prm_eda_no)

        ' A single date is used only when prm_date is set and prm_date_from is empty. Otherwise an
        ' empty prm_date_to gives an open-ended ">=" range, and a non-empty one gives BETWEEN,
        ' which includes both ends.
        If IsNothing(prm_date) = False AndAlso prm_date_from.Length = 0 Then
            strSQLWhereBase += " AND {0}" & String.Format("献立日='{0}'", fncEscSqlLiteral(prm_date))
        Else
            If prm_date_to.Length = 0 Then
                strSQLWhereBase += " AND {0}" & String.Format("献立日 >='{0}'", fncEscSqlLiteral(prm_date_from))
            Else
                strSQLWhereBase += " AND {0}" & String.Format("献立日 BETWEEN '{0}' AND '{1}'", fncEscSqlLiteral(prm_date_from), fncEscSqlLiteral(prm_date_to))
            End If
        End If

        If IsNothing(prm_ryo_no) = False Then strSQLWhereBase += " AND {0}" & String.Format("料理番号={0}", prm_ryo_no)
        If IsNothing(prm_renban) = False Then strSQLWhereBase += " AND {0}" & String.Format("連番={0}", prm_renban)

        Return strSQLWhereBase

    End Function 'fncGetHachuKaijoWhereBase

    ''' <summary>
    ''' Same conditions as fncGetHachuKaijoWhereBase, in a different order. The date condition comes
    ''' first with no leading " AND ". The facility number is optional like the other keys, so a
    ''' Nothing facility gives a date-only filter.
    ''' </summary>
    Private Function fncGetHachuKaijoWhereBase2(ByVal prm_sisetu_no As String, ByVal prm_time_kbn As String, ByVal prm_ssyu_kbn As String, ByVal prm_eda_no As String _
                                                , ByVal prm_date As String, Optional ByVal prm_date_from As String = "", Optional ByVal prm_date_to As String = "" _
                                                , Optional ByVal prm_ryo_no As String = Nothing, Optional ByVal prm_renban As String = Nothing) As String
        Dim strSQLWhereBase As String = ""

        If IsNothing(prm_date) = False AndAlso prm_date_from.Length = 0 Then
            strSQLWhereBase += "{0}" & String.Format("献立日='{0}'", fncEscSqlLiteral(prm_date))
        Else
            If prm_date_to.Length = 0 Then
                strSQLWhereBase += "{0}" & String.Format("献立日 >='{0}'", fncEscSqlLiteral(prm_date_from))
            Else
                strSQLWhereBase += "{0}" & String.Format("献立日 BETWEEN '{0}' AND '{1}'", fncEscSqlLiteral(prm_date_from), fncEscSqlLiteral(prm_date_to))
            End If
        End If

        If IsNothing(prm_sisetu_no) = False Then strSQLWhereBase += " AND {0}" & String.Format("施設番号={0}", prm_sisetu_no)
        If IsNothing(prm_time_kbn) = False Then strSQLWhereBase += " AND {0}" & String.Format("時間区分={0}", prm_time_kbn)
        If IsNothing(prm_ssyu_kbn) = False Then strSQLWhereBase += " AND {0}" & String.Format("食種区分={0}", prm_ssyu_kbn)
        If IsNothing(prm_eda_no) = False Then strSQLWhereBase += " AND {0}" & String.Format("献立枝番={0}", prm_eda_no)

        If IsNothing(prm_ryo_no) = False Then strSQLWhereBase += " AND {0}" & String.Format("料理番号={0}", prm_ryo_no)
        If IsNothing(prm_renban) = False Then strSQLWhereBase += " AND {0}" & String.Format("連番={0}", prm_renban)

        Return strSQLWhereBase

    End Function 'fncGetHachuKaijoWhereBase2

    ''' <summary>
    ''' SQL文字列リテラル内に埋め込む値の単一引用符を二重化する
    ''' </summary>
    Private Shared Function fncEscSqlLiteral(ByVal prm_value As String) As String
        ' Nothing is passed through unchanged, so callers get Nothing back rather than an
        ' exception.
        If prm_value Is Nothing Then Return prm_value
        Return prm_value.Replace("'", "''")
    End Function 'fncEscSqlLiteral

    ''' <summary>
    ''' 施設以外の予算使用フラグ立っている数を返す
    ''' </summary>
    ''' <remarks>予算使用を複数立てる場合は要変更</remarks>
    ''' <history>
    ''' 　v2.4.0.3　2014/07/23　予算使用フラグで他の施設の全データが読み込まれる
    ''' </history>
    Public Function fncGetYosanBaseSisetu() As Integer

        ' Facility 1 is the fallback when no facility has the budget-base flag set.
        Dim intSisetsu As Integer = 1
        Dim objDb As clsDbMain
        Dim strSqlsub As String
        Dim dtSisetsu As DataTable

        Try
            objDb = New clsDbMain
            strSqlsub = "M_施設.予算基本フラグ=1"

            ' Reads M_施設 rows with 予算基本フラグ=1 through the generic table reader. Only the first
            ' returned row is used, so when several facilities are flagged, the result depends on
            ' the row order the reader returns.
            dtSisetsu = objDb.fncGetTblData(e_data_kind.m_sisetsu, , strSqlsub, , , , )
            Using dtSisetsu
                If dtSisetsu.Rows.Count > 0 Then
                    intSisetsu = dtSisetsu.Rows(0).Item("施設番号")
                End If
            End Using

        Catch ex As ThrowException
            ' A ThrowException is rethrown unchanged. Any other exception is wrapped with the
            ' declaring class and method name so the caller receives one exception type.
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString _
            , MethodBase.GetCurrentMethod.Name)
        End Try

        Return intSisetsu

    End Function


    ''' <summary>
    ''' 食品の棚卸しチェック 完全版 2017/09/02
    ''' </summary>
    Public Function fncChkTanaorosi(ByVal prm_hachu_grp_no As Integer, ByVal prm_this_month As String, ByVal prm_shn_gun As Integer, ByVal prm_shn_code As Integer, ByVal prm_shn_eda As String) As Boolean
        Dim obj As New clsDbMain
        Dim rtnb As Boolean = False

        Dim strSql As String = "SELECT * FROM T_在庫 "
        ' The 年月日 key is the given month string with "00" appended. The month and branch text are
        ' escaped, and the group, food-group and food-code numbers are inserted directly.
        Dim strSqlsub As String = String.Format("WHERE 発注集計グループ={0} AND 年月日='{1}00' AND 食品群={2} AND 食品コード={3} AND 食品枝番='{4}'", prm_hachu_grp_no, fncEscSqlLiteral(prm_this_month), prm_shn_gun, prm_shn_code, fncEscSqlLiteral(prm_shn_eda))
        Using dt As DataTable = obj.fncGetQueryData(strSql & strSqlsub, , )
            ' True only when exactly one stock row matches. Zero rows, or duplicate rows for the
            ' same key, both give False.
            If dt.Rows.Count = 1 Then
                rtnb = True
            End If
        End Using
        Return rtnb
    End Function

    ''' <summary>
    ''' ログイン時に施設が存在するかをチェックする
    ''' </summary>
    ''' <param name="prm_intSisetu"> 施設番号</param>
    ''' <remarks>
    ''' 作成履歴
    ''' 　１．２．３．２　２０１３／０８／２３　施設選択時に前回の施設情報があれば引き継がれる
    ''' </remarks>
    Public Function fncLoginSisetuChk(ByVal prm_intSisetu As Integer) As Integer

        ' Returns the requested facility number unchanged when M_施設 contains it.
        Dim intSisetu As Integer = prm_intSisetu
        Dim objDb As New clsDbMain
        Dim strSql As String
        Dim intCheck As Integer = 0

        strSql = String.Format("SELECT * FROM M_施設 WHERE 施設番号 = {0}", prm_intSisetu)
        Using dt As DataTable = objDb.fncGetQueryData(strSql)
            intCheck = dt.Rows.Count
        End Using

        ' If the facility is missing, falls back to the lowest facility number. The CASE turns the
        ' NULL that MIN gives on an empty table into 0, so an empty M_施設 yields 0 rather than a
        ' DBNull conversion error.
        If intCheck = 0 Then
            strSql = String.Format("SELECT CASE WHEN MIN(施設番号) IS NULL THEN 0 ELSE MIN(施設番号) END [施設番号] FROM M_施設")
            Using dt As DataTable = objDb.fncGetQueryData(strSql)
                intSisetu = dt.Rows(0).Item("施設番号")
            End Using
        End If

        Return intSisetu

    End Function


    ''' <summary>
    ''' 発注変更時SQLを作成して返す（施設毎のデフォルト入数）
    ''' </summary>
    ''' <param name="prm_strSql">SQL分</param>
    ''' <param name="prm_intSqlIdx">SQL分配列番号</param>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">枝番</param>
    ''' <param name="prm_date">献立日（発注日）</param>
    Public Sub subGetJskHbngUpdSqlSisetu(ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer _
                                , ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer _
                                , ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no As Integer _
                                , ByVal prm_date As String)

        ' Appends one UPDATE per non-個付 food row to prm_strSql. prm_intSqlIdx is incremented
        ' before each ReDim Preserve, so it must hold the last used index on entry, for example -1
        ' for an empty array. It holds the new last index on return.
        Try

            Dim clsCom As clsCommon
            Dim objDb As clsDbMain
            Dim stbSql As StringBuilder
            Dim srShs() As srtShs = Nothing

            clsCom = New clsCommon

            ' Only the first returned element is read. Its jitu_nin divides the usage into
            ' per-person amounts and its kan_nin divides grams. An empty result would fail at
            ' srShs(0).
            srShs = clsCom.fncGetShsKbn(prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no _
                    , prm_date, clsEnum.e_kon_kind.jisseki, False)

            objDb = New clsDbMain
            stbSql = New StringBuilder

            Dim strWhere As String = ""
            Dim strWhere2 As String = ""
            Dim strKSselect As String = ""
            Dim strRenban As String = ""

            Dim strWhereBase As String = "WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' "

            Dim strUpd As String = "UPDATE T_献立実績食品 SET 一人分量1={0}, 一人分量g1={1} "

            strWhereBase = String.Format(strWhereBase _
                                         , prm_sisetu_no _
                                         , prm_time_kbn _
                                         , prm_ssyu_kbn _
                                         , prm_eda_no _
                                         , fncEscSqlLiteral(prm_date) _
                                         )

            ' With no actual headcount, every row's amounts are written as 0, which also avoids
            ' dividing by jitu_nin.
            If srShs(0).jitu_nin > 0 Then

                strKSselect += "SELECT * "
                strKSselect += ", CASE WHEN 一人分量単位=0 THEN 0 ELSE 一人分量 END [純一人分量] " & Environment.NewLine
                ' Unit 0 is gram-based: the gram amount is the usage grams shared over the
                ' converted headcount and reduced by the waste rate, or 0 when the converted
                ' headcount is 0. Other units convert the per-person amount back to grams.
                strKSselect += ", CASE WHEN 一人分量単位=0 AND {1}=0 THEN 0 WHEN 一人分量単位=0 THEN ROUND(使用量g/ {1} * ((100-廃棄率) / 100),2) " & Environment.NewLine
                strKSselect += "  		 ELSE ROUND(一人分量 * 一人分量単位換算,2) END [純一人分量g] " & Environment.NewLine
                strKSselect += "FROM ( " & Environment.NewLine
                strKSselect += "	SELECT 連番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 廃棄率, 旧使用量1, 一人分量単位換算, 使用量単位換算 " & Environment.NewLine
                strKSselect += "	, 旧使用量1 * 使用量単位換算 [使用量g] " & Environment.NewLine
                ' Per-person amount is usage converted to grams, divided by the per-person unit
                ' factor, then divided by the actual headcount, rounding to 2 places at each step.
                ' For example, usage 3 with usage factor 1000, per-person factor 1 and 30 people
                ' gives 3000 / 1 = 3000, then 3000 / 30 = 100.
                strKSselect += "	, ROUND(ROUND(旧使用量1 * 使用量単位換算 / 一人分量単位換算,2) / {2}, 2)  [一人分量] " & Environment.NewLine
                strKSselect += "	FROM ( " & Environment.NewLine
                strKSselect += "		SELECT KS.連番, KS.個付番号 , KS.個付フラグ, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
                ' A waste rate of 100 is treated as 0, so the later (100-廃棄率) factor never becomes
                ' zero from that value.
                strKSselect += "		, CASE WHEN SH.廃棄率 =100 THEN 0 ELSE SH.廃棄率 END [廃棄率] " & Environment.NewLine
                strKSselect += "		, KS.一人分量単位, KS.使用量単位, KS.一人分量1, KS.一人分量g1, KS.一人分量2, KS.一人分量g2 " & Environment.NewLine
                strKSselect += "		, 使用量1 [旧使用量1], 使用量2 [旧使用量2] " & Environment.NewLine
                ' The per-person factor defaults to 1 for units outside 1–4 and is used as a
                ' divisor above. The usage factor defaults to 0, which makes usage grams 0 for
                ' such units.
                strKSselect += "		, CASE 一人分量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 ELSE 1 END [一人分量単位換算] " & Environment.NewLine
                strKSselect += "		, CASE 使用量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 ELSE 0 END [使用量単位換算] " & Environment.NewLine
                strKSselect += "		FROM T_献立実績食品 KS " & Environment.NewLine
                strKSselect += "		LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番 " & Environment.NewLine
                strKSselect += "      {0} AND 個付フラグ=0 " & Environment.NewLine
                strKSselect += "  ) A " & Environment.NewLine
                strKSselect += ") B " & Environment.NewLine

                ' Fills the template placeholders: {0} is the key WHERE clause, {1} is the
                ' converted headcount kan_nin, and {2} is the actual headcount jitu_nin.
                strKSselect = String.Format(strKSselect, strWhereBase, srShs(0).kan_nin, srShs(0).jitu_nin)

            Else
                strKSselect += "SELECT 連番, 0 [純一人分量], 0 [純一人分量g] "
                strKSselect += "FROM T_献立実績食品 KS " & Environment.NewLine
                strKSselect += "{0} AND 個付フラグ=0 "
                strKSselect = String.Format(strKSselect, strWhereBase)
            End If

            ' The shared key WHERE clause is narrowed to one 連番 per row, so each UPDATE touches
            ' only the row it was computed from.
            strRenban = strWhereBase & " AND 連番={0} "

            Using oBaseDt As DataTable = objDb.fncGetQueryData(strKSselect)

                For i As Integer = 0 To oBaseDt.Rows.Count - 1


                    With oBaseDt.Rows(i)

                        stbSql.Length = 0
                        stbSql.Clear()

                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        ' Writes the computed values back into the first amount columns, 一人分量1 and
                        ' 一人分量g1, only. The statements are collected here but not executed.
                        stbSql.Append(String.Format(strUpd, .Item("純一人分量"), .Item("純一人分量g")))
                        stbSql.Append(String.Format(strRenban, .Item("連番")))
                        prm_strSql(prm_intSqlIdx) = stbSql.ToString

                    End With

                Next i

            End Using

        Catch ex As ThrowException
            ' Records this method's class and name on the ThrowException before rethrowing it,
            ' adding to its call path.
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString _
                , MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString _
            , MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '食品アレルギー情報ワークテーブルセット 2019/03/14
    Public Sub subSetWkAlr()
        ' Queues four statements and runs them in one fncDbExec call, so both work tables are
        ' cleared before they are refilled. Each work table name is prefixed with pub_strWkPlace.
        Dim iRecs As Integer
        Dim strSql() As String
        Dim strTblName As String = ""
        Dim objDb As clsDbMain
        Dim clsCom As clsCommon

        Dim intType As Integer = -1

        objDb = New clsDbMain
        clsCom = New clsCommon

        iRecs = 0

        strTblName = pub_strWkPlace & "W_食品アレルギー"

        intType = -1
        strSql = Nothing

        intType = intType + 1
        ReDim Preserve strSql(intType)

        strSql(intType) = String.Format("DELETE FROM [{0}]", strTblName)

        intType = intType + 1
        ReDim Preserve strSql(intType)
        strSql(intType) = String.Format("INSERT INTO [{0}]", strTblName)
        ' Lists each food key once (GROUP BY) that has at least one allergy item whose 表示フラグ is 1.
        strSql(intType) += "SELECT AL.食品群, AL.食品コード, AL.食品枝番 "
        strSql(intType) += "FROM M_アレルギー食品 AL "
        strSql(intType) += "INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
        strSql(intType) += "GROUP BY AL.食品群, AL.食品コード, AL.食品枝番 "

        'ワークテーブル　ワークフルパス
        strTblName = clsShard.pub_strWkPlace & "W_複合食品アレルギー"

        intType = intType + 1
        ReDim Preserve strSql(intType)

        strSql(intType) = String.Format("DELETE FROM [{0}]", strTblName)

        intType = intType + 1
        ReDim Preserve strSql(intType)
        strSql(intType) = String.Format("INSERT INTO [{0}]", strTblName)
        ' Lists each composite food once when any of its component foods has a displayed allergy
        ' item.
        strSql(intType) += "	SELECT FS.食品群, FS.食品コード, FS.食品枝番 "
        strSql(intType) += "	FROM M_複合食品 FS "
        strSql(intType) += "	INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番 "
        strSql(intType) += "	INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
        strSql(intType) += "	GROUP BY FS.食品群, FS.食品コード, FS.食品枝番 "

        objDb.fncDbExec(strSql)

    End Sub


    ''' <summary>
    ''' テーブルまたはインデックスが存在するかチェック
    ''' </summary>
    ''' <param name="prm_tbl_name">チェックするテーブル名</param>
    ''' <param name="prm_con_str">使用するコネクション文字列</param>
    ''' <param name="prm_db_kind">接続タイプ</param>
    ''' <returns>True;存在する　False;存在しない</returns>
    Public Function fncChkTableExists(ByVal prm_tbl_name As String, Optional ByVal prm_con_str As String = "" _
    , Optional ByVal prm_db_kind As clsEnum.e_db_kind = e_db_kind.Nothing) As Boolean

        Dim objDb As clsDbMain
        Dim st_typ As clsEnum.e_data_kind
        Dim blnRet As Boolean = False
        Dim strTblTyp As String = ""

        objDb = New clsDbMain

        ' An unspecified database kind falls back to pub_DbKind, and the same kind is passed on to
        ' the query.
        st_typ = If(prm_db_kind = e_db_kind.Nothing, pub_DbKind, prm_db_kind)

        If st_typ = e_db_kind.PostGreSQL Then
            '大文字とかまじっているとテーブルが無いと言われます
            strTblTyp = String.Format("SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_NAME = '{0}') AND ( TABLE_TYPE = 'TABLE' )", fncEscSqlLiteral(prm_tbl_name))

        Else
            ' For other database kinds, checks sysobjects for a user table with the given name, so
            ' views and other object types do not count.
            strTblTyp = String.Format("SELECT * FROM dbo.sysobjects WHERE id = object_id('{0}') AND OBJECTPROPERTY( id, N'IsUserTable' ) = 1", fncEscSqlLiteral(prm_tbl_name))
        End If

        Using oDt As DataTable = objDb.fncGetQueryData(strTblTyp, prm_con_str, st_typ)
            ' True only when exactly one matching row comes back.
            If oDt.Rows.Count = 1 Then blnRet = True
        End Using

        Return blnRet

    End Function 'fncChkTableExists

    ''' <summary>
    ''' テーブルを削除します
    ''' </summary>
    ''' <param name="prm_tbl_name">削除するテーブル名を指定します</param>
    ''' <param name="prm_con_str">使用するコネクション文字列を指定します</param>
    ''' <param name="prm_db_kind">接続タイプを指定します</param>
    Public Sub subDropWkTable(ByVal prm_tbl_name As String, Optional ByVal prm_con_str As String = "" _
    , Optional ByVal prm_db_kind As clsEnum.e_db_kind = e_db_kind.Nothing)

        Dim objDB As New clsDbMain
        Dim strDrop(0) As String

        ' The DROP is attempted only after the existence check, using the same connection string
        ' and database kind.
        If fncChkTableExists(prm_tbl_name, prm_con_str, prm_db_kind) Then
            Try
                strDrop(0) = String.Format("DROP TABLE [{0}]", prm_tbl_name)
                ' Any exception from the DROP is caught and discarded, so the method returns
                ' normally whether or not the table was removed.
                objDB.fncDbExec(strDrop, prm_con_str, , , , prm_db_kind)
            Catch ex As Exception
            End Try
        End If

    End Sub 'subDropWkTable

    ''' <summary>
    ''' インデックスを削除します
    ''' </summary>
    ''' <param name="prm_tbl_name">削除するテーブル名を指定します</param>
    ''' <param name="prm_idx_name">削除するインデックス名を指定します</param>
    Public Sub subDropWkIdx(ByVal prm_tbl_name As String, ByVal prm_idx_name As String)

        Dim objDB As New clsDbMain
        Dim strDrop(0) As String

        ' Checks that the table exists using the default connection and database kind, since none
        ' are passed in.
        If fncChkTableExists(prm_tbl_name) Then
            Try
                ' Uses the bracketed table.index form of DROP INDEX. As with the table drop, any
                ' failure is ignored.
                strDrop(0) = String.Format("DROP INDEX [{0}].[{1}]", prm_tbl_name, prm_idx_name)
                objDB.fncDbExec(strDrop)
            Catch ex As Exception
            End Try
        End If

    End Sub 'subDropWkIdx

#End Region

End Class 'clsCommon
