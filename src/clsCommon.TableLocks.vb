' Records and removes lock entries in the T_ステータス管理 table on SQL Server. fncTableLock turns each
' element that has a non-blank table name into an INSERT … SELECT of its key fields plus the user
' and a shared update time. fncTableLockDelete turns each such element into a DELETE whose WHERE
' clause holds only the non-empty fields. Both methods collect their statements into one array and
' pass it to a single clsDbMain.fncDbExec call, which is skipped when no element qualified. The
' menu date is stored as a "first,last" day pair built by fncGetTableLockDateData, and the delete
' matches rows whose pair overlaps the given range. Text values pass through fncSqlText and
' numeric values through fncSqlNumber before they are placed in the SQL.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class clsCommon

#Region "テーブルロック処理"

    ''' <summary>
    ''' テーブルロック処理
    ''' </summary>
    ''' <param name="prm_StatusKanri">更新用データ配列</param>
    ''' <returns>True:成功 False:失敗</returns>
    Public Function fncTableLock(ByRef prm_StatusKanri() As clsShard.strStatusKanri) As Boolean

        ' One clsDbMain instance supplies both the update time and the statement execution.
        Dim rtnObj As New clsDbMain
        Dim Ret As Boolean = False
        Dim c As Integer = 0
        Dim strSql() As String = Nothing
        Dim stridx As Integer = -1
        Dim updateDay As String = Nothing
        Dim fncData As String = ""

        ' Read once before the loop, so every row inserted by this call carries the same update
        ' time.
        updateDay = rtnObj.fncGetUpdTime

        Try

            ' UBound throws for a Nothing array, and that failure leaves through the generic
            ' Catch, wrapped as a ThrowException.
            For c = 0 To UBound(prm_StatusKanri) Step 1

                ' Elements whose table name is blank or only spaces add no statement. strSql grows
                ' by one slot only for kept elements, so its indexes do not follow those of
                ' prm_StatusKanri.
                If Trim(prm_StatusKanri(c).table_nm) <> "" Then

                    stridx += 1
                    ReDim Preserve strSql(stridx)

                    ' This tail is appended before String.Format runs, so braces in the user name
                    ' or update time are doubled below to stay literal.
                    fncData = String.Format(",'{0}','{1}'" _
                                            , fncSqlText(prm_StatusKanri(c).user_nm) _
                                            , fncSqlText(updateDay)
                                            )

                    ' The template fills {0}–{13} with the key columns, and fncData then adds the
                    ' user name and update time as two more quoted literals, giving 16 selected
                    ' values per row.
                    strSql(stridx) = "INSERT INTO T_ステータス管理 " & Environment.NewLine
                    strSql(stridx) += "SELECT '{0}' [テーブル名]  " & Environment.NewLine
                    strSql(stridx) += "      ,'{1}' [ユーザ名] " & Environment.NewLine
                    strSql(stridx) += "      , {2}  [施設番号] " & Environment.NewLine
                    strSql(stridx) += "      , {3}  [献立原案番号] " & Environment.NewLine
                    strSql(stridx) += "      , {4}  [食種区分] " & Environment.NewLine
                    strSql(stridx) += "      , {5}  [献立枝番] " & Environment.NewLine
                    strSql(stridx) += "      ,'{6}'  [献立日] " & Environment.NewLine
                    strSql(stridx) += "      , {7}  [食品群] " & Environment.NewLine
                    strSql(stridx) += "      , {8}  [食品コード] " & Environment.NewLine
                    strSql(stridx) += "      ,'{9}'  [食品枝番] " & Environment.NewLine
                    strSql(stridx) += "      , {10}  [調理形態大分類] " & Environment.NewLine
                    strSql(stridx) += "      , {11}  [調理形態小分類] " & Environment.NewLine
                    strSql(stridx) += "      , {12}  [料理番号] " & Environment.NewLine
                    strSql(stridx) += "      , {13}  [個人コード] " & Environment.NewLine
                    strSql(stridx) += fncData.Replace("{", "{{").Replace("}", "}}")

                    With prm_StatusKanri(c)
                        ' Blank numeric fields become 0, except 献立枝番, which becomes -1; blank 献立日
                        ' and 食品枝番 become the empty literal ''. If() evaluates fncSqlNumber only
                        ' for non-empty values, but IIf evaluates both branches, so
                        ' fncGetTableLockDateData and fncSqlText also run on empty or Nothing
                        ' values. A non-numeric value such as "1a" makes fncSqlNumber throw
                        ' FormatException before any statement is executed, for every element.
                        strSql(stridx) = String.Format(strSql(stridx) _
                                                        , fncSqlText(.table_nm) _
                                                        , fncSqlText(.user_nm) _
                                                        , If(.sisetu_no <> "", fncSqlNumber(.sisetu_no), "0") _
                                                        , If(.kon_gen_no <> "", fncSqlNumber(.kon_gen_no), "0") _
                                                        , If(.shokusyu_kbn <> "", fncSqlNumber(.shokusyu_kbn), "0") _
                                                        , If(.kon_eda <> "", fncSqlNumber(.kon_eda), "-1") _
                                                        , IIf(.kon_day <> "", fncSqlText(fncGetTableLockDateData(.kon_day)), "") _
                                                        , If(.shnGun <> "", fncSqlNumber(.shnGun), "0") _
                                                        , If(.shnCode <> "", fncSqlNumber(.shnCode), "0") _
                                                        , IIf(.shnEda <> "", fncSqlText(.shnEda), "") _
                                                        , If(.chori_daibunrui <> "", fncSqlNumber(.chori_daibunrui), "0") _
                                                        , If(.chori_syobunrui <> "", fncSqlNumber(.chori_syobunrui), "0") _
                                                        , If(.ryo_no <> "", fncSqlNumber(.ryo_no), "0") _
                                                        , If(.kojin_code <> "", fncSqlNumber(.kojin_code), "0") _
                                                        )
                    End With
                End If
            Next c


            ' strSql stays Nothing when every element was skipped, so no database call is made and
            ' the method still returns True.
            If Not IsNothing(strSql) Then

                rtnObj.fncDbExec(strSql, "", Nothing, 1, 10, clsEnum.e_db_kind.sqlserver)
            End If

            ' Failures never produce False here: every error leaves as a ThrowException, so the
            ' method either returns True or throws.
            Return True

        Catch ex As clsShard.ThrowException
            ' An incoming ThrowException gets this class and method added through subAddKeiro and
            ' is rethrown. Any other exception is wrapped in a new ThrowException that carries the
            ' same location.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' テーブルロック処理(削除)
    ''' </summary>
    ''' <param name="prm_StatusKanri">更新用データ配列</param>
    ''' <returns>True:成功 False:失敗</returns>
    Public Function fncTableLockDelete(ByRef prm_StatusKanri() As clsShard.strStatusKanri) As Boolean

        Dim rtnObj As New clsDbMain
        Dim objDate As New clsDate
        Dim Ret As Boolean = False
        Dim c As Integer = 0
        Dim strSql() As String = Nothing
        Dim stridx As Integer = -1
        Dim Target_Day As String = String.Empty
        Dim Target_FDay As String = String.Empty
        Dim Target_LDay As String = String.Empty

        Try

            For c = 0 To UBound(prm_StatusKanri) Step 1

                If Trim(prm_StatusKanri(c).table_nm) <> "" Then

                    stridx += 1
                    ReDim Preserve strSql(stridx)

                    ' Each condition is appended with a trailing " AND ", and the final one is
                    ' trimmed below. A blank field adds no condition, so it matches any value in
                    ' that column.
                    strSql(stridx) = "DELETE FROM T_ステータス管理 "
                    strSql(stridx) += "WHERE "
                    ' The entry check above guarantees a non-empty table name, so this condition
                    ' is always present.
                    strSql(stridx) += IIf(prm_StatusKanri(c).table_nm <> "", "テーブル名 = '" & fncSqlText(prm_StatusKanri(c).table_nm) & "' AND ", "")
                    strSql(stridx) += IIf(prm_StatusKanri(c).user_nm <> "", "ユーザー名 = '" & fncSqlText(prm_StatusKanri(c).user_nm) & "' AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).sisetu_no <> "", "施設番号 = " & fncSqlNumber(prm_StatusKanri(c).sisetu_no) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).kon_gen_no <> "", "献立原案番号 = " & fncSqlNumber(prm_StatusKanri(c).kon_gen_no) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).shokusyu_kbn <> "", "食種区分 = " & fncSqlNumber(prm_StatusKanri(c).shokusyu_kbn) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).kon_eda <> "", "献立枝番 = " & fncSqlNumber(prm_StatusKanri(c).kon_eda) & " AND ", "")


                    ' 献立日 as written by fncTableLock holds a "first,last" pair of yyyyMMdd values,
                    ' so characters 1–8 are the first day and 10–17 the last. NOT (F > last OR L <
                    ' first) deletes every row whose stored range overlaps F..L at all. For
                    ' example, a stored pair that covers a whole month is removed when the delete
                    ' names any single day in that month.
                    If prm_StatusKanri(c).kon_day <> "" Then
                        Target_Day = prm_StatusKanri(c).kon_day

                        ' A 17-character value is already a "first,last" pair, an 8-character
                        ' value is one day used as both ends, and a 6-character yyyyMM value spans
                        ' day 01 to the month's last day. Any other length leaves both bounds as
                        ' an earlier element set them, or empty on the first one, and an empty
                        ' bound makes fncSqlNumber throw.
                        Select Case Len(Target_Day)
                            Case 17
                                Target_FDay = Left(Target_Day, 8)
                                Target_LDay = Right(Target_Day, 8)
                            Case 8
                                Target_FDay = Target_Day
                                Target_LDay = Target_Day
                            Case 6
                                Target_FDay = Target_Day & "01"
                                Target_LDay = objDate.fncGetMonthLastDay(Target_Day, clsEnum.e_date_type.text, "yyyyMMdd")
                        End Select

                        strSql(stridx) += " NOT (" & fncSqlNumber(Target_FDay) & " > SUBSTRING(献立日,10,8) OR " & _
                                          fncSqlNumber(Target_LDay) & " < SUBSTRING(献立日,1,8)) AND "
                    Else
                        strSql(stridx) += ""
                    End If

                    strSql(stridx) += If(prm_StatusKanri(c).shnGun <> "", "食品群 = " & fncSqlNumber(prm_StatusKanri(c).shnGun) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).shnCode <> "", "食品コード = " & fncSqlNumber(prm_StatusKanri(c).shnCode) & " AND ", "")
                    strSql(stridx) += IIf(prm_StatusKanri(c).shnEda <> "", "食品枝番 = '" & fncSqlText(prm_StatusKanri(c).shnEda) & "' AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).chori_daibunrui <> "", "調理形態大分類 = " & fncSqlNumber(prm_StatusKanri(c).chori_daibunrui) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).chori_syobunrui <> "", "調理形態小分類 = " & fncSqlNumber(prm_StatusKanri(c).chori_syobunrui) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).ryo_no <> "", "料理番号 = " & fncSqlNumber(prm_StatusKanri(c).ryo_no) & " AND ", "")
                    strSql(stridx) += If(prm_StatusKanri(c).kojin_code <> "", "個人コード = " & fncSqlNumber(prm_StatusKanri(c).kojin_code) & " AND ", "")

                    ' Removing four characters drops the final "AND " and leaves a trailing space.
                    ' The six-character branch strips a bare "WHERE " when no condition was added.
                    If "WHERE " <> Right(strSql(stridx), 6) Then
                        strSql(stridx) = Left(strSql(stridx), Len(strSql(stridx)) - 4)
                    Else
                        strSql(stridx) = Left(strSql(stridx), Len(strSql(stridx)) - 6)
                    End If

                End If
            Next c


            If Not IsNothing(strSql) Then

                rtnObj.fncDbExec(strSql, "", Nothing, 1, 10, clsEnum.e_db_kind.sqlserver)
            End If

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

        Return Ret

    End Function


    ''' <summary>
    ''' テーブルロック更新用日付文字列取得
    ''' </summary>
    Private Function fncGetTableLockDateData(ByVal prm_strDate As String) As String

        Dim Ret = String.Empty
        Dim rtnstr As String = String.Empty
        Dim objDate As New clsDate

        Try

            rtnstr = prm_strDate

            ' An 8-character day D becomes "D,D", and a 6-character month M becomes "M01,"
            ' followed by the month's last day. Both results are 17 characters, matching the
            ' layout that fncTableLockDelete reads with SUBSTRING. Any other length, including
            ' empty, is returned as given.
            Select Case Len(rtnstr)
                Case 8
                    rtnstr = rtnstr & "," & rtnstr
                Case 6
                    rtnstr = rtnstr & "01" & "," & objDate.fncGetMonthLastDay(rtnstr, clsEnum.e_date_type.text, "yyyyMMdd") '最初の日～最後の日
            End Select

            Ret = rtnstr

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                              "")
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' SQL文字列リテラル用の値取得
    ''' </summary>
    Private Function fncSqlText(ByVal prm_value As String) As String
        ' IIf in the callers evaluates this method even for unset fields, so Nothing is passed
        ' back instead of failing on Replace.
        If prm_value Is Nothing Then
            Return prm_value
        End If
        ' Doubling single quotes keeps the value inside its quoted literal; for example, a'b
        ' becomes a''b.
        Return prm_value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' SQL数値リテラル用の値取得
    ''' </summary>
    Private Function fncSqlNumber(ByVal prm_value As String) As String
        Dim num As Decimal
        ' This only validates the value. Leading and trailing spaces, a sign and a decimal point
        ' are allowed, but thousands separators and exponents are not, so " -3.5 " passes while
        ' "1,000" or "1e3" throws.
        If Not Decimal.TryParse(prm_value, _
                                Globalization.NumberStyles.AllowLeadingWhite Or _
                                Globalization.NumberStyles.AllowTrailingWhite Or _
                                Globalization.NumberStyles.AllowLeadingSign Or _
                                Globalization.NumberStyles.AllowDecimalPoint, _
                                Globalization.CultureInfo.InvariantCulture, num) Then
            Throw New FormatException("数値ではありません: " & prm_value)
        End If
        ' The original text, spaces included, is returned rather than the parsed Decimal, so " 12"
        ' is placed in the SQL as " 12".
        Return prm_value
    End Function

#End Region


End Class
