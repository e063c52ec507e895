' Prepares the clearing of planned meal counts and of actual menu and meal-count records, and
' loads people for individual menu meal counts. The two confirmation functions walk parallel
' filter arrays and probe the tables with batched UNION ALL SELECTs. They show a Yes/No prompt
' only when something matches and return Ignore otherwise. The two Sub procedures append DELETE
' statements to a caller-owned SQL array: one per index for planned counts, four per index for
' actuals. All four take their count from the first non-Nothing array, read every other supplied
' array at the same index, and use the returned WHERE text as a format string whose {0} receives a
' table alias. fncGetKojinDt builds tab-separated condition blocks for a person query, then
' rewrites the W_個人献立 work table with one row per returned 個人コード.
Option Strict On
Option Explicit On

Imports System.Text

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win

Partial Public Class clsCommon

#Region "食数予定クリア"

    ''' <summary>
    ''' 予定食数初期化確認メッセージ表示
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設NoArray</param>
    ''' <param name="prm_time_kbn">時間区分Array</param>
    ''' <param name="prm_ssyu_kbn">食種NoArray</param>
    ''' <param name="prm_eda_no">献立枝番Array</param>
    ''' <param name="prm_date">献立日Array</param>
    ''' <param name="prm_date_from">献立日From</param>
    ''' <param name="prm_date_to">献立日To</param>
    Public Function fncShowMsgYtiSsuClearSisetu(
                ByVal prm_sisetu_no() As Integer,
                ByVal prm_time_kbn() As Integer,
                ByVal prm_ssyu_kbn() As Integer,
                ByVal prm_eda_no() As Integer,
                ByVal prm_date() As String,
                Optional ByVal prm_date_from As String = "",
                Optional ByVal prm_date_to As String = "") As DialogResult

        ' Starts as Yes, but the Try either replaces it with the prompt's answer or with Ignore,
        ' or throws, so the caller sees Yes only when the user actually answers Yes.
        Dim DialogResult_Renamed As DialogResult = Windows.Forms.DialogResult.Yes

        Try

            Dim cBASEDB As New clsDbMain
            Dim sb As New Text.StringBuilder
            Dim n As New Text.StringBuilder
            Dim SqlIdx As Integer
            Dim cnt As Integer
            Dim KjnDtExist_flg As Boolean
            Dim strWhere As String
            Dim com_sinro As String
            Dim com_jikan As String
            Dim com_syu As String
            Dim com_eda As String
            Dim com_date As String
            Dim kjn_dt As DataTable

            'for条件
            SqlIdx = 0
            ' The loop's upper index comes from the first array that is not Nothing, checked in
            ' this order. Every other supplied array is read at the same index, so each must have
            ' at least that many elements. With all arrays Nothing the bound stays 0 and one probe
            ' runs with only the date range. An empty first array gives -1, so no probe runs and
            ' the result is Ignore.
            If Not IsNothing(prm_sisetu_no) Then
                SqlIdx = prm_sisetu_no.Length - 1
            ElseIf Not IsNothing(prm_time_kbn) Then
                SqlIdx = prm_time_kbn.Length - 1
            ElseIf Not IsNothing(prm_ssyu_kbn) Then
                SqlIdx = prm_ssyu_kbn.Length - 1
            ElseIf Not IsNothing(prm_eda_no) Then
                SqlIdx = prm_eda_no.Length - 1
            ElseIf Not IsNothing(prm_date) Then
                SqlIdx = prm_date.Length - 1
            End If
            cnt = 0

            'データ有りFlag
            KjnDtExist_flg = False

            strWhere = ""

            With cBASEDB
                Dim db As New clsDbSqlShs
                com_date = ""
                'クエリメイン
                Dim MainSql2 As String = "SELECT 献立日 FROM T_食数予定 YS "
                com_sinro = Nothing
                com_jikan = Nothing
                com_syu = Nothing
                com_eda = Nothing
                com_date = Nothing
                sb.Length = 0
                sb.Clear()

                ' Stops as soon as a batch returns a row (flag set, then Exit Do) or once every
                ' index has been appended.
                Do While (KjnDtExist_flg = False AndAlso cnt <= SqlIdx)

                    '施設Noの指定がある場合
                    If Not IsNothing(prm_sisetu_no) Then
                        ' A missing array gives Nothing for that value; a present one gives its
                        ' element at the current index as text.
                        com_sinro = CStr(prm_sisetu_no(cnt))
                    Else
                        com_sinro = Nothing
                    End If

                    '時間区分の指定がある場合
                    If Not IsNothing(prm_time_kbn) Then
                        com_jikan = CStr(prm_time_kbn(cnt))
                    Else
                        com_jikan = Nothing
                    End If

                    '食種Noの指定がある場合
                    If Not IsNothing(prm_ssyu_kbn) Then
                        com_syu = CStr(prm_ssyu_kbn(cnt))
                    Else
                        com_syu = Nothing
                    End If


                    '枝番の指定がある場合
                    If Not IsNothing(prm_eda_no) Then
                        com_eda = CStr(prm_eda_no(cnt))
                    Else
                        com_eda = Nothing
                    End If

                    '献立予定日の指定がある場合
                    If Not IsNothing(prm_date) Then
                        com_date = prm_date(cnt)
                    Else
                        com_date = Nothing
                    End If

                    ' The five per-index values and the shared From/To range go to
                    ' fncGetHachuKaijoWhereBase2, with the last two arguments always Nothing. The
                    ' returned text is treated as a format string, with {0} replaced by the table
                    ' alias.
                    strWhere = fncGetHachuKaijoWhereBase2(
                                    com_sinro,
                                    com_jikan,
                                    com_syu,
                                    com_eda,
                                    com_date,
                                    prm_date_from,
                                    prm_date_to,
                                    Nothing,
                                    Nothing)

                    ' UNION ALL goes only between SELECTs, never before the first one of a batch,
                    ' because the builder is emptied after each batch runs.
                    If sb.Length > 0 Then
                        sb.Append("UNION ALL").Append(Environment.NewLine)
                    End If

                    sb.Append(MainSql2)
                    sb.Append("WHERE ").Append(String.Format(strWhere, "YS.")).Append(Environment.NewLine)

                    ' Sends the accumulated query every 20 indexes and at the last index. Example:
                    ' 45 indexes (SqlIdx 44) run at cnt 19, 39 and 44, which gives batches of 20,
                    ' 20 and 5 SELECTs.
                    If (cnt + 1) Mod 20 = 0 OrElse cnt = SqlIdx Then
                        '食数データの有無(なければSP実行しない)
                        kjn_dt = cBASEDB.fncGetQueryData(sb.ToString, "", )
                        ' Exit Do inside this Try still passes through Finally, so the DataTable
                        ' is disposed whether or not a row was found.
                        Try
                            If kjn_dt.Rows.Count > 0 Then
                                KjnDtExist_flg = True
                                Exit Do
                            End If
                        Finally
                            If Not kjn_dt Is Nothing Then kjn_dt.Dispose()
                        End Try
                        ' Reset so the next batch starts with an empty builder and the UNION ALL
                        ' check above treats its first SELECT correctly.
                        sb.Length = 0
                        sb.Clear()
                    End If


                    cnt = cnt + 1
                Loop

                ' The prompt appears only when existing planned meal counts would be cleared. With
                ' no rows, Ignore lets the caller tell "nothing to clear" apart from the user's
                ' Yes or No.
                If KjnDtExist_flg = True Then
                    DialogResult_Renamed = clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_clear, "予定食数初期化確認", "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "予定食数", False)
                Else
                    DialogResult_Renamed = Windows.Forms.DialogResult.Ignore
                End If

            End With


        Catch ex As clsShard.ThrowException
            ' A ThrowException from below gets this method added to its route and is rethrown. Any
            ' other exception is wrapped in a new ThrowException carrying this method's type and
            ' name.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return DialogResult_Renamed

    End Function

    ''' <summary>
    ''' 実績初期化確認メッセージ表示
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設NoArray</param>
    ''' <param name="prm_ssyu_kbn">食種NoArray</param>
    ''' <param name="prm_eda_no">献立枝番Array</param>
    ''' <param name="prm_date">献立日Array</param>
    ''' <param name="prm_date_from">献立日From</param>
    ''' <param name="prm_date_to">献立日To</param>
    Public Function fncShowMsgJskClearSisetu(
                ByVal prm_sisetu_no() As Integer,
                ByVal prm_ssyu_kbn() As Integer,
                ByVal prm_eda_no() As Integer,
                ByVal prm_date() As String,
                Optional ByVal prm_date_from As String = "",
                Optional ByVal prm_date_to As String = "") As DialogResult

        Dim DialogResult_Renamed As DialogResult = Windows.Forms.DialogResult.Yes

        Try

            Dim cBASEDB As New clsDbMain
            Dim sb As New Text.StringBuilder
            Dim sb2 As New Text.StringBuilder
            Dim SqlIdx As Integer
            Dim cnt As Integer
            Dim KjnDtExist_flg As Boolean
            Dim strWhere As String
            Dim com_sinro As String
            Dim com_syu As String
            Dim com_eda As String
            Dim com_date As String
            Dim kjn_dt As DataTable
            Dim jsk_dt As DataTable

            'for条件
            SqlIdx = 0
            ' Same bound rule as the planned-count check, but with no time-division array, so the
            ' count comes from facility, meal type, branch or date.
            If Not IsNothing(prm_sisetu_no) Then
                SqlIdx = prm_sisetu_no.Length - 1
            ElseIf Not IsNothing(prm_ssyu_kbn) Then
                SqlIdx = prm_ssyu_kbn.Length - 1
            ElseIf Not IsNothing(prm_eda_no) Then
                SqlIdx = prm_eda_no.Length - 1
            ElseIf Not IsNothing(prm_date) Then
                SqlIdx = prm_date.Length - 1
            End If
            cnt = 0

            'データ有りFlag
            KjnDtExist_flg = False

            strWhere = ""

            With cBASEDB
                Dim db As New clsDbSqlShs
                Dim dbJsk As New clsDbSqlJsk
                com_date = ""
                'クエリメイン
                Dim MainSql2 As String = dbJsk.fncGetSqlString(clsEnum.e_data_kind.k_jsk6, "", "", "", "")
                Dim MainSql3 As String = db.fncGetSqlString(clsEnum.e_data_kind.s_shs30, "", "", "", "")
                com_sinro = Nothing
                com_syu = Nothing
                com_eda = Nothing
                com_date = Nothing
                sb.Length = 0
                sb.Clear()
                sb2.Length = 0
                sb2.Clear()
                Dim jskWhr3 As String
                ' Added only to the KT. query, so actual-menu rows count only when 実績登録フラグ is 1.
                ' The JS. query gets no such filter.
                jskWhr3 = " AND 実績登録フラグ=1"

                Do While (KjnDtExist_flg = False AndAlso cnt <= SqlIdx)

                    '施設Noの指定がある場合
                    If Not IsNothing(prm_sisetu_no) Then
                        com_sinro = CStr(prm_sisetu_no(cnt))
                    Else
                        com_sinro = Nothing
                    End If


                    '食種Noの指定がある場合
                    If Not IsNothing(prm_ssyu_kbn) Then
                        com_syu = CStr(prm_ssyu_kbn(cnt))
                    Else
                        com_syu = Nothing
                    End If


                    '枝番の指定がある場合
                    If Not IsNothing(prm_eda_no) Then
                        com_eda = CStr(prm_eda_no(cnt))
                    Else
                        com_eda = Nothing
                    End If

                    '献立予定日の指定がある場合
                    If Not IsNothing(prm_date) Then
                        com_date = prm_date(cnt)
                    Else
                        com_date = Nothing
                    End If

                    ' Built with fncGetHachuKaijoWhereBase and Nothing in the time-division slot.
                    ' The same condition text is formatted twice, once for each alias.
                    strWhere = fncGetHachuKaijoWhereBase(
                                    com_sinro,
                                    Nothing,
                                    com_syu,
                                    com_eda,
                                    com_date,
                                    prm_date_from,
                                    prm_date_to,
                                    Nothing,
                                    Nothing)

                    ' Both builders are appended and cleared together, so checking only sb's
                    ' length also decides the UNION ALL for sb2.
                    If sb.Length > 0 Then
                        sb.Append("UNION ALL").Append(Environment.NewLine)
                        sb2.Append("UNION ALL").Append(Environment.NewLine)
                    End If

                    sb.Append(MainSql2)
                    sb.Append("WHERE ").Append(String.Format(strWhere, "KT.")).Append(jskWhr3).Append(Environment.NewLine)
                    sb2.Append(MainSql3)
                    sb2.Append("WHERE ").Append(String.Format(strWhere, "JS.")).Append(Environment.NewLine)

                    ' Batches here hold 500 indexes. Example: with 1200 indexes the queries run at
                    ' cnt 499, 999 and 1199.
                    If (cnt + 1) Mod 500 = 0 OrElse cnt = SqlIdx Then
                        '献立・食数実績データの有無(なければSP実行しない)
                        jsk_dt = cBASEDB.fncGetQueryData(sb.ToString, "", )
                        Try
                            If jsk_dt.Rows.Count > 0 Then
                                KjnDtExist_flg = True
                                Exit Do
                            End If
                        Finally
                            If Not jsk_dt Is Nothing Then jsk_dt.Dispose()
                        End Try
                        sb.Length = 0
                        sb.Clear()

                        '実績食数データ有無(なければSP実行しない)
                        kjn_dt = cBASEDB.fncGetQueryData(sb2.ToString, "", )
                        Try
                            If kjn_dt.Rows.Count > 0 Then
                                KjnDtExist_flg = True
                                Exit Do
                            End If
                        Finally
                            If Not kjn_dt Is Nothing Then kjn_dt.Dispose()
                        End Try
                        sb2.Length = 0
                        sb2.Clear()

                    End If


                    cnt = cnt + 1
                Loop

                ' The prompt names both actual menus and actual meal counts, because a row in
                ' either table sets the flag.
                If KjnDtExist_flg = True Then
                    DialogResult_Renamed = clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_clear, "実績初期化確認", "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "実績献立・実績食数", False)
                Else
                    DialogResult_Renamed = Windows.Forms.DialogResult.Ignore
                End If

            End With


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return DialogResult_Renamed

    End Function


    ''' <summary>
    ''' 食数予定削除SQL取得
    ''' </summary>
    ''' <param name="prm_strSql">Sql文字列</param>
    ''' <param name="prm_intSqlIdx">Sql文字列の添字</param>
    ''' <param name="prm_sisetu_no">施設NoArray</param>
    ''' <param name="prm_time_kbn">時間区分Array</param>
    ''' <param name="prm_ssyu_kbn">食種NoArray</param>
    ''' <param name="prm_eda_no">献立枝番Array</param>
    ''' <param name="prm_date">献立日Array</param>
    ''' <param name="prm_date_from">献立日From</param>
    ''' <param name="prm_date_to">献立日To</param>
    Public Sub subGetYtiSsuDelSql(ByRef prm_strSql() As String, _
                                          ByRef prm_intSqlIdx As Integer, _
                                          ByVal prm_sisetu_no() As Integer, _
                                          ByVal prm_time_kbn() As Integer, _
                                          ByVal prm_ssyu_kbn() As Integer, _
                                          ByVal prm_eda_no() As Integer, _
                                          ByVal prm_date() As String, _
                                          Optional ByVal prm_date_from As String = "", _
                                          Optional ByVal prm_date_to As String = "")
        Try
            Dim SqlIdx As Integer
            Dim cnt As Integer
            Dim strWhere As String


            'for条件
            SqlIdx = 0
            ' Bound rule is the same as in fncShowMsgYtiSsuClearSisetu: the first non-Nothing
            ' array sets it, with time division included.
            If Not IsNothing(prm_sisetu_no) Then
                SqlIdx = prm_sisetu_no.Length - 1
            ElseIf Not IsNothing(prm_time_kbn) Then
                SqlIdx = prm_time_kbn.Length - 1
            ElseIf Not IsNothing(prm_ssyu_kbn) Then
                SqlIdx = prm_ssyu_kbn.Length - 1
            ElseIf Not IsNothing(prm_eda_no) Then
                SqlIdx = prm_eda_no.Length - 1
            ElseIf Not IsNothing(prm_date) Then
                SqlIdx = prm_date.Length - 1
            End If
            cnt = 0

            strWhere = ""


            Dim strSisetuNo As String = Nothing
            Dim strTimeKbn As String = Nothing
            Dim strSyuKbn As String = Nothing
            Dim strSyuEdaNo As String = Nothing
            Dim strKjnDate As String = Nothing

            'for条件（施設→時間区分→食種区分→枝番→献立日）
            Do While cnt <= SqlIdx

                '施設Noの指定がある場合
                If IsNothing(prm_sisetu_no) Then
                    strSisetuNo = Nothing
                Else
                    strSisetuNo = CStr(prm_sisetu_no(cnt))
                End If

                '時間区分の指定がある場合
                If IsNothing(prm_time_kbn) Then
                    strTimeKbn = Nothing
                Else
                    strTimeKbn = CStr(prm_time_kbn(cnt))
                End If

                '食種Noの指定がある場合
                If IsNothing(prm_ssyu_kbn) Then
                    strSyuKbn = Nothing
                Else
                    strSyuKbn = CStr(prm_ssyu_kbn(cnt))
                End If


                '枝番の指定がある場合
                If IsNothing(prm_eda_no) Then
                    strSyuEdaNo = Nothing
                Else
                    strSyuEdaNo = CStr(prm_eda_no(cnt))
                End If

                '献立予定日の指定がある場合
                If IsNothing(prm_date) Then
                    strKjnDate = Nothing
                Else
                    strKjnDate = prm_date(cnt)
                End If

                ' The condition comes from fncGetHachuKaijoWhereBase with all five per-index
                ' values and the shared date range. The last two arguments are Nothing.
                strWhere = fncGetHachuKaijoWhereBase(strSisetuNo, _
                                                    strTimeKbn, _
                                                    strSyuKbn, _
                                                    strSyuEdaNo, _
                                                    strKjnDate, _
                                                    prm_date_from, _
                                                    prm_date_to, _
                                                    Nothing, _
                                                    Nothing)
                ' Formatting with an empty alias leaves the column names unqualified, which suits
                ' a DELETE on a single table.
                strWhere = "WHERE " & String.Format(strWhere, "")

                '食数予定のデータ削除
                prm_intSqlIdx = prm_intSqlIdx + 1
                ' ReDim Preserve keeps earlier statements, so several builders can add to the same
                ' array one after another.
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "DELETE FROM T_食数予定 " & strWhere


                cnt = cnt + 1
            Loop


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 献立実績・食数実績削除SQL取得
    ''' </summary>
    ''' <param name="prm_strSql">Sql文字列</param>
    ''' <param name="prm_intSqlIdx">Sql文字列の添字</param>
    ''' <param name="prm_sisetu_no">施設NoArray</param>
    ''' <param name="prm_time_kbn">時間区分Array</param>
    ''' <param name="prm_ssyu_kbn">食種NoArray</param>
    ''' <param name="prm_eda_no">献立枝番Array</param>
    ''' <param name="prm_date">献立日Array</param>
    ''' <param name="prm_date_from">献立日From</param>
    ''' <param name="prm_date_to">献立日To</param>
    Public Sub subGetJskKonDelSql(ByRef prm_strSql() As String, _
                                          ByRef prm_intSqlIdx As Integer, _
                                          ByVal prm_sisetu_no() As Integer, _
                                          ByVal prm_time_kbn() As Integer, _
                                          ByVal prm_ssyu_kbn() As Integer, _
                                          ByVal prm_eda_no() As Integer, _
                                          ByVal prm_date() As String, _
                                          Optional ByVal prm_date_from As String = "", _
                                          Optional ByVal prm_date_to As String = "")
        Try
            Dim SqlIdx As Integer
            Dim cnt As Integer
            Dim strWhere As String


            'for条件
            SqlIdx = 0
            ' Here the bound comes only from facility, meal type, branch or date, and the
            ' condition below is built without a time division.
            If Not IsNothing(prm_sisetu_no) Then
                SqlIdx = prm_sisetu_no.Length - 1
            ElseIf Not IsNothing(prm_ssyu_kbn) Then
                SqlIdx = prm_ssyu_kbn.Length - 1
            ElseIf Not IsNothing(prm_eda_no) Then
                SqlIdx = prm_eda_no.Length - 1
            ElseIf Not IsNothing(prm_date) Then
                SqlIdx = prm_date.Length - 1
            End If
            cnt = 0

            strWhere = ""


            Dim strSisetuNo As String = Nothing
            Dim strSyuKbn As String = Nothing
            Dim strSyuEdaNo As String = Nothing
            Dim strKjnDate As String = Nothing

            'for条件（施設→食種区分→枝番→献立日）
            Do While cnt <= SqlIdx


                '施設Noの指定がある場合
                If IsNothing(prm_sisetu_no) Then
                    strSisetuNo = Nothing
                Else
                    strSisetuNo = CStr(prm_sisetu_no(cnt))
                End If


                '食種Noの指定がある場合
                If IsNothing(prm_ssyu_kbn) Then
                    strSyuKbn = Nothing
                Else
                    strSyuKbn = CStr(prm_ssyu_kbn(cnt))
                End If


                '枝番の指定がある場合
                If IsNothing(prm_eda_no) Then
                    strSyuEdaNo = Nothing
                Else
                    strSyuEdaNo = CStr(prm_eda_no(cnt))
                End If

                '献立予定日の指定がある場合
                If IsNothing(prm_date) Then
                    strKjnDate = Nothing
                Else
                    strKjnDate = prm_date(cnt)
                End If


                strWhere = fncGetHachuKaijoWhereBase(strSisetuNo, _
                                                    Nothing, _
                                                    strSyuKbn, _
                                                    strSyuEdaNo, _
                                                    strKjnDate, _
                                                    prm_date_from, _
                                                    prm_date_to, _
                                                    Nothing, _
                                                    Nothing)
                ' One condition, with no alias, is reused for all four DELETEs of this index.
                strWhere = "WHERE " & String.Format(strWhere, "")


                '献立実績のデータ削除
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績 " & strWhere
                '献立実績(料理）のデータ削除
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績料理 " & strWhere

                '献立実績（食品）のデータ削除
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績食品 " & strWhere

                '食数実績のデータ削除
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "DELETE FROM T_食数実績 " & strWhere

                cnt = cnt + 1
            Loop

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "個人献立食数"

    ''' <summary> 個人情報と対象の処理種別を検索するSQLを返す(個人Data) </summary>
    ''' <param name="prm_sisetu">施設コード</param>
    ''' <param name="prm_date">献立年月日</param>
    ''' <param name="prm_taisyo_komi">false=対象を含めない</param>
    ''' <param name="prm_spot_komi">false=対象を含めない</param>
    ''' <returns>個人献立食数に必要なデータ</returns>
    Public Function fncGetKojinDt(ByVal prm_sisetu As Integer, _
                                         ByVal prm_date As String, _
                                         ByVal prm_taisyo_komi As Boolean, _
                                         Optional ByVal prm_spot_komi As Boolean = False, _
                                         Optional ByVal prm_rireki_ari As Boolean = True, _
                                         Optional ByVal prm_kyuusyoku_flg As Integer = -1, _
                                         Optional ByVal prm_kojin_code As Integer = 0, _
                                         Optional ByVal prm_kojin_id As String = "", _
                                         Optional ByVal prm_name As String = "", _
                                         Optional ByVal prm_tou As Integer = 0, _
                                         Optional ByVal prm_heya As Integer = 0, _
                                         Optional ByVal prm_shokusyu_kbn As Integer = 0, _
                                         Optional ByVal prm_nyusho_kbn As Integer = 0, _
                                         Optional ByVal prm_time_kbn As Integer = 1, _
                                         Optional ByVal prm_date_to As String = "", _
                                         Optional ByVal prm_kana_serch As Boolean = False, _
                                         Optional ByVal prm_month_first_taisyo_only_komi As Boolean = False) As DataTable

        Dim db As New clsDbMain
        ' Person conditions start with the facility. Each optional filter below is added only when
        ' its argument is above 0, not -1, or non-empty, so those values mean "no filter".
        Dim kjnWhere As String = String.Format("M_個人情報.施設番号={0} ", prm_sisetu)
        Dim w_shorisyubetu As String
        ' Dates are embedded in SQL literals, so single quotes are doubled and Nothing becomes
        ' empty. prm_date_to is read with .Length further down, so it must not be Nothing.
        Dim w_date As String = If(prm_date, "").Replace("'", "''")
        Dim w_date_to As String = If(prm_date_to, "").Replace("'", "''")

        If prm_kojin_code > 0 Then kjnWhere = kjnWhere & String.Format("AND M_個人情報.個人コード={0} ", prm_kojin_code)
        ' The ID is trimmed and quote-doubled before it is embedded. Trim is called on it
        ' directly, so it must not be Nothing.
        If prm_kojin_id.Trim.Length > 0 Then kjnWhere = kjnWhere & String.Format(" AND M_個人情報.個人ID = '{0}'", prm_kojin_id.Trim.Replace("'", "''"))


#Region "2013/01/29 個人カナ氏名検索の対応（必要な検索条件のみ#Ifにした）"

        ' Length is checked before trimming, so a name made only of spaces still adds a LIKE
        ' filter built from the trimmed text.
        If prm_name.Length > 0 Then

            ' % and _ are swapped for their full-width forms so user input cannot act as LIKE
            ' wildcards. Example: 山_田 is searched as 山＿田.
            Dim w_inputText As String = db.fncStzSql(prm_name.Trim).Replace("%", "％").Replace("_", "＿")

            ' Kana search also matches フリガナ. Both columns sit in one parenthesised OR group, so
            ' the other AND conditions apply to each of them.
            If prm_kana_serch = True Then
                kjnWhere = kjnWhere & String.Format(" AND (M_個人情報.氏名 + ' ' LIKE '%{0}%' OR M_個人情報.フリガナ + ' ' LIKE '%{0}%')", w_inputText)
            Else
                kjnWhere = kjnWhere & String.Format(" AND M_個人情報.氏名 + ' ' LIKE '%{0}%'", w_inputText)
            End If

        End If

        ' Building, room and meal-type filters go on M_個人履歴, not on M_個人情報.
        If prm_tou > 0 Then kjnWhere = kjnWhere & String.Format(" AND M_個人履歴.棟番号={0} ", prm_tou)
        If prm_heya > 0 Then kjnWhere = kjnWhere & String.Format(" AND M_個人履歴.部屋番号={0} ", prm_heya)
        If prm_shokusyu_kbn > 0 Then kjnWhere = kjnWhere & String.Format(" AND M_個人履歴.食種区分={0} ", prm_shokusyu_kbn)

#End Region

        ' Processing types always include 3; 2 is added for target data and 4 for spot data.
        ' Example: both flags true gives IN (3,2,4), both false gives IN (3).
        w_shorisyubetu = 3.ToString
        If prm_taisyo_komi = True Then
            w_shorisyubetu = w_shorisyubetu + "," + 2.ToString
        End If
        If prm_spot_komi = True Then
            w_shorisyubetu = w_shorisyubetu + "," + 4.ToString
        End If
#Region "2011/5/23 欠食スポットデータを対象外に"
        kjnWhere = kjnWhere & String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", w_shorisyubetu)
#End Region

        ' Excludes people whose M_個人履歴 facility is NULL, so only people with a history row remain.
        If prm_rireki_ari = True Then
            kjnWhere = kjnWhere & " AND M_個人履歴.施設番号 IS NOT NULL "
        End If

        If prm_kyuusyoku_flg <> -1 Then
            kjnWhere = kjnWhere & String.Format(" AND M_個人処理区分.給食フラグ = {0}", prm_kyuusyoku_flg)
        End If

#Region "個人献立食数データ取得"

        Dim dt_result As DataTable

        ' An empty prm_date_to selects the single-date query (j_kjn25). Any other value selects
        ' the period query (j_kjn28).
        If prm_date_to.Length = 0 Then

            '献立指定でデータを取得 *****************************************************************

            If prm_nyusho_kbn > 0 Then kjnWhere = kjnWhere & String.Format(" AND M_個人履歴.入所者区分={0} ", prm_nyusho_kbn)

            ' With a meal flag given, a person is kept if their type is 4. A type 3 person is kept
            ' only if 給食曜日 has '1' at the date's weekday position and 給食時間 has '1' at the
            ' time-division position. Example: time division 2 reads the 2nd character of 給食時間.
            ' DATEPART(DW) follows the server's DATEFIRST setting.
            If prm_kyuusyoku_flg <> -1 Then
                kjnWhere = kjnWhere & "AND ("
                kjnWhere = kjnWhere & String.Format(" M_個人処理区分.処理種別={0} ", 4.ToString)
                kjnWhere = kjnWhere & String.Format(" OR (M_個人処理区分.処理種別={0} AND SUBSTRING(M_個人履歴.給食曜日,DATEPART(DW, '{1}'),1)='1' AND SUBSTRING(M_個人履歴.給食時間,{2},1)='1') ", 3.ToString, w_date, prm_time_kbn)
                kjnWhere = kjnWhere & ")"
            End If

            ' A tab, not AND, starts the next block, so the person conditions and this
            ' change-history condition reach fncGetTblData as separate tab-delimited segments of
            ' one string.
            kjnWhere = kjnWhere & vbTab
            kjnWhere = kjnWhere & String.Format("施設番号={0} ", prm_sisetu) & Environment.NewLine
            kjnWhere = kjnWhere & "AND ("
            ' Change date and time division are joined and compared as text with the requested
            ' date plus time. Any change up to and including this meal therefore counts for types
            ' 2 and 3. Example: for date D and time 2 the target is 'D2', so 'D1' passes and 'D3'
            ' does not, as long as dates share one length.
            kjnWhere = kjnWhere & String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}{1}' AND 処理種別 IN (2,3)) ", w_date, prm_time_kbn.ToString)
            ' The second branch adds changes made exactly at this date and time division. It is
            ' the only place type 4 is accepted, and only when spot data is requested.
            kjnWhere = kjnWhere & String.Format("OR (変更日='{0}'", w_date)
            kjnWhere = kjnWhere & String.Format(" AND 時間区分='{0}' AND 処理種別 IN ({1}))", prm_time_kbn.ToString, If(prm_spot_komi = True, "2,3,4", "2,3"))
            kjnWhere = kjnWhere & ")"

            dt_result = db.fncGetTblData(clsEnum.e_data_kind.j_kjn25, "", kjnWhere, "", "", "", )

        Else

            '期間指定でデータを取得 *****************************************************************

            kjnWhere = kjnWhere & vbTab
            ' Period mode splits the history into tab-separated blocks: changes up to the start
            ' date and time for types 2 and 3, an optional target filter, changes inside the
            ' period, and a final exclusion.
            kjnWhere = kjnWhere & String.Format("施設番号={0} AND (変更日+CAST(時間区分 AS NVARCHAR(1))<='{1}{2}' AND 処理種別 IN (2,3)) ", prm_sisetu, w_date, prm_time_kbn.ToString)

            Dim w_kjnWhere_taisyo As String = ""

            ' The target block tests fixed character positions of 変更日時. Position 12 is compared
            ' with the resident category here; positions 11 and 1 to 10 are tested below.
            If prm_nyusho_kbn > 0 Then w_kjnWhere_taisyo = w_kjnWhere_taisyo & String.Format("SUBSTRING(変更日時,12,1)={0} ", prm_nyusho_kbn)
            ' Applies only when both target flags are set. Rows whose 11th character is not 2 are
            ' kept; rows with 2 there are kept only if their first ten characters equal '2' + date
            ' + '1'. With an eight-character date that built string is exactly ten characters.
            If prm_taisyo_komi = True AndAlso prm_month_first_taisyo_only_komi = True Then
                If w_kjnWhere_taisyo.Length > 0 Then w_kjnWhere_taisyo = w_kjnWhere_taisyo + " AND "
                w_kjnWhere_taisyo = w_kjnWhere_taisyo + String.Format("(SUBSTRING(変更日時,11,1)<>{0} OR SUBSTRING(変更日時,1,10)='{1}')", 2.ToString, "2" + w_date + "1")
            End If
            ' The tab is added even when the target block is empty, so the blocks after it keep
            ' their positions in the string.
            kjnWhere = kjnWhere + vbTab + w_kjnWhere_taisyo

            kjnWhere = kjnWhere & vbTab


            ' Changes inside the period match type 3, plus type 4 when spot data is requested.
            ' Type 2 is not taken from inside the period in this block.
            kjnWhere = kjnWhere & String.Format("施設番号={0} AND (変更日 BETWEEN '{1}' AND '{2}' AND 処理種別 IN ({3}))", prm_sisetu, w_date, w_date_to, If(prm_spot_komi = True, "3,4", "3")) 'スポットは対象範囲である場合は含める
            If prm_nyusho_kbn > 0 Then kjnWhere = kjnWhere & String.Format("AND 入所者区分={0} ", prm_nyusho_kbn)
            kjnWhere = kjnWhere & vbTab

            ' With target data included this last block stays empty. Otherwise rows whose 11th
            ' character of 変更日時 is 2 are dropped.
            If prm_taisyo_komi = True Then
                '処理日にかかわらず対象を含む
            Else
                kjnWhere = kjnWhere & "SUBSTRING(変更日時,11,1)<>2"
            End If

            'データ取得
            dt_result = db.fncGetTblData(clsEnum.e_data_kind.j_kjn28, "", kjnWhere, "", "", "", )

        End If

#End Region

#Region "データ整理（個人ID/コード→施設番号）"

        'データ削除する
        Dim wk_table As String = clsShard.pub_strWkPlace & "W_個人献立"

        ' com_cnt is the last used index of com_sql. The first statement empties the work table
        ' (pub_strWkPlace plus W_個人献立), so afterwards it holds only this call's people.
        Dim com_cnt As Integer = -1
        Dim com_sql_base As String = ""
        Dim com_sql() As String = Nothing

        'データ削除
        com_cnt = com_cnt + 1
        ReDim Preserve com_sql(com_cnt)
        com_sql(com_cnt) = String.Format("DELETE FROM [{0}] ", wk_table)

        ' One INSERT is built per returned row, carrying the facility and that row's 個人コード, with
        ' every other column set to zero or empty. With no rows only the DELETE is sent, which
        ' leaves the table empty.
        For com_cnt1 As Integer = 0 To dt_result.Rows.Count - 1
            com_cnt = com_cnt + 1
            ReDim Preserve com_sql(com_cnt)

            ' The INSERT has no column list, so these SELECT columns must match the table's own
            ' column order and count.
            com_sql_base = "INSERT INTO [{0}]  " & Environment.NewLine
            com_sql_base = com_sql_base + " SELECT " & Environment.NewLine
            com_sql_base = com_sql_base + "   {1} 施設番号 " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [時間区分] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [食種区分] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [献立枝番] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,'' [献立日] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,{2} 個人コード " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [棟番号] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [部屋番号] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [入所者区分] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [身体活動レベル] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [調理形状番号] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [調理形態大分類] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [調理形態小分類] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,0 [料理番号] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,'' [主食特記事項] " & Environment.NewLine
            com_sql_base = com_sql_base + "  ,'' [特記事項1],'' [特記事項2],'' [特記事項3],'' [特記事項4],'' [特記事項5],'' [特記事項6] "
            com_sql_base = com_sql_base + "  ,0 [アレルギー項目コード1],0 [アレルギー項目コード2],0 [アレルギー項目コード3],0 [アレルギー項目コード4],0 [アレルギー項目コード5],0 [アレルギー項目コード6] "
            ' The new array slot is Nothing, and appending the formatted text to it yields just
            ' that text.
            com_sql(com_cnt) = com_sql(com_cnt) + _
                       String.Format(com_sql_base, wk_table, prm_sisetu, dt_result.Rows(com_cnt1).Item("個人コード"))


        Next com_cnt1

        '処理を分ける（上限に差し掛かる為）
        Try
            ' The DELETE and all INSERTs are handed to fncDbExec together in one array, with the
            ' DELETE at index 0.
            db.fncDbExec(com_sql, "", Nothing, 1, 10, )
        Catch ex As Exception
            Throw
        End Try

#End Region


        ' Returns the query result itself; rewriting the work table is a side effect of this call.
        Return dt_result
    End Function

#End Region

End Class
