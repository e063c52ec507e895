' Checks the status table T_ステータス管理 for lock rows that block work on the tables and keys described
' by an array of status entries, and returns the user names that hold a matching lock.
' fncTableLockCheck first calls fncAllLocksTableCheck. When an entry names the all-locks table, it
' also calls fncStatusManagementCheck, and it returns early if either finds rows. Only after that
' does it build one filtered SELECT per entry. Every numeric value put into that SQL passes
' through fncLockNumericValue, which throws on non-numeric text, and the table name and food
' branch values have their single quotes doubled.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient         'USE ADO.NET
Imports System.Data
Imports System.Reflection

Partial Public Class clsCommon


    '>>> 概要　：全てのテーブルのロックデータ存在チェック
    '>>> 機能　：共通処理クラス内、フォームのデータ更新有無の照合等に使用。
    '>>> 返り値：True...ロックデータが存在しない、False...ロックデータが存在する
    '>>> 引数　：prm_StatusKanri...ステータス管理情報、prm_lock_user_name...ロック中のユーザー名
    ' *********************************************************************************
    Public Function fncTableLockCheck(ByRef prm_StatusKanri() As clsShard.strStatusKanri,
                                      ByRef prm_lock_user_name() As String) As Boolean

        ' One clsDbMain instance serves both pre-checks and every per-entry query.
        Dim clsDb As New clsDbMain
        Dim clsDate As New clsDate
        Dim strStr As String = String.Empty         'SQL格納文字列
        Dim intCnt As Integer = 0                   'データ件数
        Dim idx As Integer = 0
        Dim intRow As Integer
        ' Stays False until an entry's query returns no rows, so an array whose entries all have
        ' empty table names makes the function return False.
        Dim flagLock As Boolean = False             'データ有無判定フラグ
        Dim strDWhere1 As String = String.Empty
        Dim strDWhere2 As String = String.Empty
        Dim strWork2 As String = String.Empty
        Dim dt As DataTable
        Try
            ' A row naming pub_ALL_LOCKS_TABLE means everything is locked, so the per-entry
            ' queries are skipped and False is returned with prm_lock_user_name untouched.
            If fncAllLocksTableCheck(clsDb) Then
                Return False
            End If
            ' UBound on a Nothing array throws, and the general catch below wraps that error.
            For idx = 0 To UBound(prm_StatusKanri)
                If prm_StatusKanri(idx).table_nm = clsShard.pub_ALL_LOCKS_TABLE Then
                    ' fncStatusManagementCheck counts every status row, so one entry naming
                    ' pub_ALL_LOCKS_TABLE is blocked by any existing lock of any table.
                    If fncStatusManagementCheck(clsDb) Then
                        Return False
                    End If
                End If
            Next
            ' Each entry with a table name gets its own query; entries with an empty table name
            ' are skipped without changing flagLock.
            For idx = 0 To UBound(prm_StatusKanri)
                If prm_StatusKanri(idx).table_nm <> "" Then
                    'SELECT文作成
                    strStr = "SELECT * FROM T_ステータス管理 WITH(NOLOCK) "
                    strStr = strStr & "WHERE "
                    ' Every condition ends in " AND ", and the last one is trimmed before the
                    ' query runs.
                    strStr = strStr & IIf(prm_StatusKanri(idx).table_nm <> "",
                                          "テーブル名 = '" & Replace(prm_StatusKanri(idx).table_nm, "'", "''") & "' AND ",
                                          "")
                    If prm_StatusKanri(idx).sisetu_no <> "" Then
                        If prm_StatusKanri(idx).table_nm = "M_施設" Then
                            '施設マスタに関しては、他端末ですべての施設をメンテしている可能性があるため
                            'この場合は、自端末の施設番号と他端末の施設番号が異なっていても比較する
                            strStr = strStr & "( 施設番号 = " & fncLockNumericValue(prm_StatusKanri(idx).sisetu_no) & " OR 施設番号 = 0 ) AND "
                        Else
                            ' Example: sisetu_no "12" for any table but M_施設 adds "施設番号 = 12 AND
                            ' "; a value such as "12a" makes fncLockNumericValue throw instead.
                            strStr = strStr & "施設番号 = " & fncLockNumericValue(prm_StatusKanri(idx).sisetu_no) & " AND "
                        End If
                    End If
                    If prm_StatusKanri(idx).kon_gen_no <> "" Then
                        ' For the menu tables listed below, a lock row stored with 献立原案番号 0 blocks
                        ' any requested number; other tables need an exact match.
                        Select Case prm_StatusKanri(idx).table_nm
                            Case "T_献立カレンダー", "T_献立メモ", "T_献立予定", "T_献立予定料理", "T_献立予定食品",
                                  "T_献立基本", "T_献立基本メモ", "T_献立基本料理", "T_献立基本食品",
                                  "T_献立基準", "T_献立基準料理", "T_献立基準食品"
                                '上記のテーブルに関しては、献立原案番号が0のレコードも取得した時に、
                                'ロックデータの存在チェックを行う
                                strStr = strStr & "( 献立原案番号 = " & fncLockNumericValue(prm_StatusKanri(idx).kon_gen_no) & " OR 献立原案番号 = 0 ) AND "
                            Case Else
                                strStr = strStr & "献立原案番号 = " & fncLockNumericValue(prm_StatusKanri(idx).kon_gen_no) & " AND "
                        End Select
                    End If
                    If prm_StatusKanri(idx).shokusyu_kbn <> "" Then
                        ' Same pattern for 食種区分: for the listed tables, including M_食種 and M_施設, a
                        ' lock row with 食種区分 0 matches any requested value.
                        Select Case prm_StatusKanri(idx).table_nm
                            Case "M_食種", "M_施設", "T_献立カレンダー", "T_献立メモ", "T_献立予定",
                                 "T_献立予定料理", "T_献立予定食品", "T_献立基本", "T_献立基本メモ",
                                 "T_献立基本料理", "T_献立基本食品", "T_献立基準", "T_献立基準料理",
                                 "T_献立基準食品"
                                '上記のテーブルに関しては、食種区分が0のレコードも取得した時に、
                                'ロックデータの存在チェックを行う
                                strStr = strStr & "( 食種区分 = " & fncLockNumericValue(prm_StatusKanri(idx).shokusyu_kbn) & " OR 食種区分 = 0 ) AND "
                            Case Else
                                strStr = strStr & "食種区分 = " & fncLockNumericValue(prm_StatusKanri(idx).shokusyu_kbn) & " AND "
                        End Select
                    End If
                    If prm_StatusKanri(idx).kon_eda <> "" Then
                        ' Here the catch-all value is -1, not 0: for the listed tables, kon_eda
                        ' "2" adds "( 献立枝番 = 2 OR 献立枝番 = -1 ) AND ".
                        Select Case prm_StatusKanri(idx).table_nm
                            Case "M_食種", "M_施設", "T_献立カレンダー", "T_献立メモ", "T_献立予定",
                                 "T_献立予定料理", "T_献立予定食品", "T_献立基本", "T_献立基本メモ",
                                 "T_献立基本料理", "T_献立基本食品", "T_献立基準", "T_献立基準料理",
                                 "T_献立基準食品"
                                '上記のテーブルに関しては、献立枝番が-1のレコードも取得した時に、
                                'ロックデータの存在チェックを行う
                                strStr = strStr & "( 献立枝番 = " & fncLockNumericValue(prm_StatusKanri(idx).kon_eda) & " OR 献立枝番 = -1 ) AND "
                            Case Else
                                strStr = strStr & "献立枝番 = " & fncLockNumericValue(prm_StatusKanri(idx).kon_eda) & " AND "
                        End Select
                    End If
                    If prm_StatusKanri(idx).kon_day <> "" Then
                        strDWhere1 = prm_StatusKanri(idx).kon_day
                        ' The day value is read by its length. 17 characters is a start day, one
                        ' separator and an end day. 8 characters is a single day, used as both
                        ' ends. 6 characters is a month: it starts at day 01 and ends with the
                        ' date returned by fncGetMonthLastDay. Any other length leaves
                        ' strDWhere2 and strWork2 as an earlier entry set them, or empty on the
                        ' first entry, and an empty value makes fncLockNumericValue throw.
                        Select Case Len(strDWhere1) - 6
                            Case 11
                                ' For a 17-character range, characters 1-8 are the start and the
                                ' last eight are the end; character 9 is ignored.
                                strDWhere2 = Left(strDWhere1, 8)
                                strWork2 = Right(strDWhere1, 8)
                            Case 2
                                strDWhere2 = strDWhere1
                                strWork2 = strDWhere1
                            Case 0
                                strDWhere2 = strDWhere1 & "01"
                                strWork2 = clsDate.fncGetMonthLastDay(strDWhere1, clsEnum.e_date_type.text, "yyyyMMdd")
                        End Select
                        ' Ranges overlap unless the requested start is after the stored end
                        ' (characters 10-17 of 献立日) or the requested end is before the stored
                        ' start (characters 1-8). Example: kon_day "202404" gives 20240401 and the
                        ' month's last day, so a stored range from 20240425 to 20240510 overlaps
                        ' and matches.
                        strStr = strStr & " NOT (" & fncLockNumericValue(strDWhere2) & " > SUBSTRING(献立日,10,8) OR " & fncLockNumericValue(strWork2) & " < SUBSTRING(献立日,1,8)) AND "
                    End If
                    ' Outside M_食品, each food value also matches lock rows where that column is
                    ' blank, so a blank stored value covers every group, code or branch.
                    If prm_StatusKanri(idx).table_nm <> "M_食品" Then
                        strStr = strStr & If(prm_StatusKanri(idx).shnGun <> "",
                                            "(食品群 = " & fncLockNumericValue(prm_StatusKanri(idx).shnGun) & " OR 食品群 = '' ) AND ",
                                            "")
                        strStr = strStr & If(prm_StatusKanri(idx).shnCode <> "",
                                            " (食品コード = " & fncLockNumericValue(prm_StatusKanri(idx).shnCode) & " OR 食品コード = '' ) AND ",
                                            "")
                        strStr = strStr & IIf(prm_StatusKanri(idx).shnEda <> "",
                                            " (食品枝番 = '" & Replace(prm_StatusKanri(idx).shnEda, "'", "''") & "' OR 食品枝番 = '' ) AND ",
                                            "")
                    End If

                    Select Case prm_StatusKanri(idx).table_nm
                        Case "M_食品"
                            ' For M_食品, an empty request value still adds a condition. The branch
                            ' must fall in 'a'-'z' or 'A'-'Z', or be '_', the group must be 0 to
                            ' 99, and the code 0 to 999, and each condition also accepts a blank
                            ' column.
                            If prm_StatusKanri(idx).shnEda = "" Then
                                '食品マスタからデータを取得する場合
                                '顧客様依頼により、材料として登録している食品もメンテナンスしていた場合
                                '上記の画面でのマスタメンテが優先されるようにする
                                strStr = strStr & "((食品枝番 BETWEEN 'a' AND 'z') OR (食品枝番 BETWEEN 'A' AND 'Z') OR (食品枝番 = '_') OR 食品枝番 = '' ) AND "
                            Else
                                strStr = strStr & " (食品枝番 = '" & Replace(prm_StatusKanri(idx).shnEda, "'", "''") & "' OR 食品枝番 = '' ) AND "
                            End If
                            If prm_StatusKanri(idx).shnGun = "" Then
                                '食品マスタからデータを取得する場合
                                '顧客様依頼により、材料として登録している食品もメンテナンスしていた場合
                                '上記の画面でのマスタメンテが優先されるようにする
                                strStr = strStr & "((食品群 BETWEEN 0 AND 99) OR 食品群 = '' ) AND "
                            Else
                                strStr = strStr & " (食品群 = " & fncLockNumericValue(prm_StatusKanri(idx).shnGun) & " OR 食品群 = '' ) AND "
                            End If
                            If prm_StatusKanri(idx).shnCode = "" Then
                                '食品マスタからデータを取得する場合
                                '顧客様依頼により、材料として登録している食品もメンテナンスしていた場合
                                '上記の画面でのマスタメンテが優先されるようにする
                                strStr = strStr & "((食品コード BETWEEN 0 AND 999) OR 食品コード = '' ) AND "
                            Else
                                strStr = strStr & " (食品コード = " & fncLockNumericValue(prm_StatusKanri(idx).shnCode) & " OR 食品コード = '' ) AND "
                            End If
                        ' Other tables add no food conditions here; theirs were added above.
                        Case Else
                    End Select

                    ' These four values need exact matches, with no blank or zero catch-all.
                    strStr = strStr & If(prm_StatusKanri(idx).chori_daibunrui <> "",
                                          "調理形態大分類 = " & fncLockNumericValue(prm_StatusKanri(idx).chori_daibunrui) & " AND ",
                                          "")
                    strStr = strStr & If(prm_StatusKanri(idx).chori_syobunrui <> "",
                                          "調理形態小分類 = " & fncLockNumericValue(prm_StatusKanri(idx).chori_syobunrui) & " AND ",
                                          "")
                    strStr = strStr & If(prm_StatusKanri(idx).ryo_no <> "",
                                          "料理番号 = " & fncLockNumericValue(prm_StatusKanri(idx).ryo_no) & " AND ",
                                          "")
                    strStr = strStr & If(prm_StatusKanri(idx).kojin_code <> "",
                                          "個人コード = " & fncLockNumericValue(prm_StatusKanri(idx).kojin_code) & " AND ",
                                          "")
                    ' Cutting 4 characters removes the trailing "AND " and keeps its space, while
                    ' cutting 6 removes "WHERE " when no condition was added. Example: "... テーブル名
                    ' = 'M_食種' AND " ends as "... テーブル名 = 'M_食種' ".
                    If "WHERE " <> Right$(strStr, 6) Then
                        '最後の「 AND」を除去
                        strStr = Left$(strStr, Len(strStr) - 4)
                    Else
                        strStr = Left$(strStr, Len(strStr) - 6)
                    End If
                    'SQL実行（返値:T_ステータス管理）

                    dt = clsDb.fncGetQueryData(strStr, "", clsEnum.e_db_kind.sqlserver)

                    ' Using disposes the DataTable once the count and user names have been read.
                    Using dt
                        intCnt = dt.Rows.Count
                        '複数データ（ロック）が存在する場合に取得出来た件数分リサイズ
                        For intRow = 0 To intCnt - 1
                            ' ReDim Preserve sets the upper bound to intRow and keeps earlier
                            ' names, so after the loop the array holds exactly intCnt names and a
                            ' longer array from the caller is shortened. With no rows, the array
                            ' is left as it was.
                            ReDim Preserve prm_lock_user_name(intRow)
                            With dt.Rows(intRow)
                                ' CStr throws on a DBNull user name, and the general catch below
                                ' wraps that error.
                                prm_lock_user_name(intRow) = CStr(.Item("ユーザー名"))
                            End With
                        Next
                    End Using

                    ' The first entry whose query returns rows ends the loop, so the returned
                    ' names belong to that entry only and later entries go unchecked.
                    If intCnt <> 0 Then
                        'ロックデータが存在する
                        flagLock = False
                        Exit For
                    Else
                        'ロックデータが存在しない
                        flagLock = True
                    End If
                End If
            Next
        Catch ex As clsShard.ThrowException
            ' A ThrowException from a called method already carries its route, so this method only
            ' adds its own class and name and rethrows it.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other error, including fncLockNumericValue's ArgumentException, is wrapped in a
            ' ThrowException that records this method as its origin.
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
        ' True only if at least one entry had a table name and none of those queries returned
        ' rows.
        Return flagLock
    End Function

    '>>> 概要　：SQLに埋め込む数値文字列の確認
    '>>> 返り値：数値として解釈できる場合はその文字列
    '>>> 引数　：prm_value...確認する文字列
    ' *********************************************************************************
    Private Function fncLockNumericValue(ByVal prm_value As String) As String
        Dim decWork As Decimal
        ' Decimal.TryParse with the Integer style plus AllowDecimalPoint, under the invariant
        ' culture, accepts surrounding white space, a leading sign and one '.'. So "-1" and "1.5"
        ' pass, while "", "1,000" and "1e3" throw.
        If prm_value Is Nothing OrElse
           Not Decimal.TryParse(prm_value,
                                System.Globalization.NumberStyles.Integer Or System.Globalization.NumberStyles.AllowDecimalPoint,
                                System.Globalization.CultureInfo.InvariantCulture, decWork) Then
            Throw New ArgumentException("数値ではない値が指定されました。", "prm_value")
        End If
        ' The original text is returned, not the parsed number, so values such as "007" reach the
        ' SQL exactly as given.
        Return prm_value
    End Function


    '>>> 概要　：全てのテーブルのロック処理全開チェック
    '>>> 機能　：共通処理クラス内、
    '>>> 返り値：True...データが存在、False...データが存在しない
    '>>> 引数　：prm_clsDB...DB接続クラス
    ' *********************************************************************************
    Public Function fncAllLocksTableCheck(ByVal prm_clsDB As clsDbMain) As Boolean

        Dim strStr As String = String.Empty
        Dim intCnt As Integer = 0                   'データ件数

        Try
            'SELECT文作成
            strStr = "SELECT * FROM T_ステータス管理 WITH(NOLOCK) "
            ' Only the テーブル名 column is filtered, and it is matched against the all-locks marker.
            strStr &= "WHERE テーブル名='" & clsShard.pub_ALL_LOCKS_TABLE & "'"

            'SQL実行（返値:T_ステータス管理）
            Dim dt As DataTable = prm_clsDB.fncGetQueryData(strStr, "", clsEnum.e_db_kind.sqlserver)

            Using dt
                intCnt = dt.Rows.Count
            End Using

            ' True when at least one marker row exists, which fncTableLockCheck treats as a lock
            ' on every table.
            If intCnt <> 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As clsShard.ThrowException
            ' Same route handling as in fncTableLockCheck: append this method and rethrow.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '>>> 概要　：全てのテーブルのロック処理全開チェック
    '>>> 機能　：共通処理クラス内、
    '>>> 返り値：True...データが存在、False...データが存在しない
    '>>> 引数　：prm_clsDB...DB接続クラス
    ' *********************************************************************************
    Public Function fncStatusManagementCheck(ByVal prm_clsDB As clsDbMain) As Boolean

        Dim strStr As String = String.Empty
        Dim intCnt As Integer = 0                   'データ件数

        Try
            'SELECT文作成
            strStr = "SELECT * FROM T_ステータス管理 WITH(NOLOCK) "

            'SQL実行（返値:T_ステータス管理）
            Dim dt As DataTable = prm_clsDB.fncGetQueryData(strStr, "", clsEnum.e_db_kind.sqlserver)

            Using dt
                intCnt = dt.Rows.Count
            End Using

            ' True when the table holds any row at all, whatever its table or user.
            If intCnt <> 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

End Class
