' SQL Server Compact (System.Data.SqlServerCe) の代替実装：SQLite（Mono.Data.Sqlite）上で動作する。
Imports System.Collections.Generic
Imports System.Text

Namespace System.Data.SqlServerCe

    ''' <summary>
    '''     T-SQL（SQL Server / Compact の書き方）を SQLite で実行できる形に書き換えます。
    '''     TOP→LIMIT、CONVERT/DATEADD/DATEDIFF/DATEPART の型・単位名を文字列に、ヒント句の削除、
    '''     SET 文の無視、TRUNCATE→DELETE、ALTER TABLE … PRIMARY KEY→一意索引、DROP INDEX [表].[索引]、
    '''     0x… と N'…' のリテラル、INFORMATION_SCHEMA / sysobjects、文字列の + → CE_ADD 関数。</summary>
    Friend NotInheritable Class clsTsqlConv

        ''' <summary>字句（K: w=語 n=数値 s=文字列 i=[識別子] p=記号 g=括弧 c=CASE～END r=書き換え済みの式）</summary>
        Private Class clsTk
            Public K As Char
            Public T As String
            Public C As List(Of clsTk)
            Public Sub New(ByVal prm_k As Char, ByVal prm_t As String, Optional ByVal prm_c As List(Of clsTk) = Nothing)
                K = prm_k : T = prm_t : C = prm_c
            End Sub
        End Class

        ' 式の区切りになる予約語（+ の左右の項に含めない）
        Private Shared ReadOnly pri_kw As New HashSet(Of String)(New String() {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "AS", "WHEN", "THEN", "ELSE", "END", "CASE",
            "BETWEEN", "LIKE", "IS", "IN", "ORDER", "GROUP", "BY", "HAVING", "JOIN", "INNER", "LEFT", "RIGHT",
            "OUTER", "FULL", "CROSS", "UNION", "ALL", "DISTINCT", "SET", "VALUES", "INTO", "INSERT", "UPDATE",
            "DELETE", "EXISTS", "ASC", "DESC", "LIMIT", "TOP", "ESCAPE"}, StringComparer.OrdinalIgnoreCase)

        ' [nvarchar](8) のように角括弧で書かれた型名
        Private Shared ReadOnly pri_types As New HashSet(Of String)(New String() {
            "nvarchar", "varchar", "nchar", "char", "ntext", "smallint", "int", "bigint", "tinyint", "bit",
            "money", "float", "real", "decimal", "numeric", "datetime", "image"}, StringComparer.OrdinalIgnoreCase)

        ' INFORMATION_SCHEMA の各ビューの代わり（SQLite のカタログから作る）
        Private Const pri_cnsTables As String = "(SELECT name AS TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%')"
        Private Const pri_cnsColumns As String = "(SELECT m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION" &
            ", lower(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END) AS DATA_TYPE" &
            ", CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH" &
            " FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table')"
        ''' <summary>
        ''' Only primary-key columns are listed, all under the made-up name "PK_" plus the table
        ''' name; SQL Server Compact's INFORMATION_SCHEMA.INDEXES lists every index of a table under
        ''' its own name.
        ''' </summary>
        Private Const pri_cnsIndexes As String = "(SELECT m.name AS TABLE_NAME, 'PK_' || m.name AS INDEX_NAME, 1 AS PRIMARY_KEY" &
            ", p.name AS COLUMN_NAME, p.pk AS ORDINAL_POSITION FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table' AND p.pk > 0)"
        ''' <summary>
        ''' The id column here is the table name, unlike SQL Server's sysobjects, where id is an
        ''' integer object number; and only tables appear.
        ''' </summary>
        Private Const pri_cnsSysobjects As String = "(SELECT name AS id, name FROM sqlite_master WHERE type = 'table')"

        ''' <summary>
        '''     1 文の T-SQL を SQLite 用に書き換えます。実行不要な文（SET …）は "" を返します。</summary>
        Public Shared Function fncConv(ByVal prm_sql As String) As String
            Dim intPos As Integer = 0
            Dim lst As List(Of clsTk) = fncTokenize(prm_sql, intPos)

            ' 末尾の ; を除く
            While lst.Count > 0 AndAlso fncIsP(lst(lst.Count - 1), ";")
                lst.RemoveAt(lst.Count - 1)
            End While
            ' SET statements come back as "" and are never run, so no session option changes,
            ' unlike SQL Server Compact, which applies the SET option.
            If lst.Count = 0 OrElse fncIsW(lst(0), "SET") Then Return ""

            If fncIsW(lst(0), "TRUNCATE") Then
                ' TRUNCATE TABLE t → DELETE FROM t
                lst(0).T = "DELETE" : lst(1).T = "FROM"
            ElseIf fncIsW(lst(0), "DROP") AndAlso fncIsW(fncAt(lst, 1), "INDEX") Then
                ' DROP INDEX [t].[i] → DROP INDEX [i]（[t.i] は一つの名前で、表名が無いので通さない）
                Dim strName As String = lst(lst.Count - 1).T.Trim("["c, "]"c)
                Return "DROP INDEX [" & strName & "]"
            ElseIf fncIsW(lst(0), "ALTER") AndAlso lst.Exists(Function(t) fncIsW(t, "CONSTRAINT")) AndAlso lst.Exists(Function(t) fncIsW(t, "PRIMARY")) Then
                ' ALTER TABLE t ADD CONSTRAINT c PRIMARY KEY (…) → CREATE UNIQUE INDEX c ON t (…)
                Dim intCon As Integer = lst.FindIndex(Function(t) fncIsW(t, "CONSTRAINT"))
                Return "CREATE UNIQUE INDEX " & lst(intCon + 1).T & " ON " & lst(2).T & " " & fncRender(lst(lst.Count - 1))
            End If

            subConvLevel(lst)
            Return fncRender(lst)
        End Function

#Region "字句解析・出力"

        ''' <summary>
        '''     字句に分けます。( … ) は入れ子のリストにします。</summary>
        Private Shared Function fncTokenize(ByVal s As String, ByRef p As Integer) As List(Of clsTk)
            Dim lst As New List(Of clsTk)
            While p < s.Length
                Dim ch As Char = s(p)
                Dim intSt As Integer = p
                If Char.IsWhiteSpace(ch) Then
                    p += 1
                ElseIf ch = "-"c AndAlso p + 1 < s.Length AndAlso s(p + 1) = "-"c Then
                    While p < s.Length AndAlso s(p) <> vbLf : p += 1 : End While
                ElseIf ch = "("c Then
                    p += 1
                    lst.Add(New clsTk("g"c, "", fncTokenize(s, p)))
                ElseIf ch = ")"c Then
                    p += 1
                    Return lst
                ElseIf ch = "'"c OrElse ((ch = "N"c OrElse ch = "n"c) AndAlso p + 1 < s.Length AndAlso s(p + 1) = "'"c) Then
                    ' 文字列（N'…' は N を外す）
                    If ch <> "'"c Then p += 1 : intSt = p
                    p += 1
                    Do While p < s.Length
                        If s(p) = "'"c Then
                            If p + 1 < s.Length AndAlso s(p + 1) = "'"c Then p += 1 Else Exit Do
                        End If
                        p += 1
                    Loop
                    p += 1
                    lst.Add(New clsTk("s"c, s.Substring(intSt, Math.Min(p, s.Length) - intSt)))
                ElseIf ch = "["c OrElse ch = """"c Then
                    Dim chEnd As Char = If(ch = "["c, "]"c, """"c)
                    p = s.IndexOf(chEnd, p + 1) + 1
                    If p = 0 Then p = s.Length
                    lst.Add(New clsTk("i"c, s.Substring(intSt, p - intSt)))
                ElseIf ch = "0"c AndAlso p + 1 < s.Length AndAlso (s(p + 1) = "x"c OrElse s(p + 1) = "X"c) Then
                    ' 0x… → X'…'（バイナリ）
                    p += 2
                    While p < s.Length AndAlso Uri.IsHexDigit(s(p)) : p += 1 : End While
                    lst.Add(New clsTk("s"c, "X'" & s.Substring(intSt + 2, p - intSt - 2) & "'"))
                ElseIf Char.IsDigit(ch) OrElse (ch = "."c AndAlso p + 1 < s.Length AndAlso Char.IsDigit(s(p + 1))) Then
                    While p < s.Length AndAlso (Char.IsDigit(s(p)) OrElse s(p) = "."c) : p += 1 : End While
                    lst.Add(New clsTk("n"c, s.Substring(intSt, p - intSt)))
                ElseIf Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "@"c OrElse ch = "#"c OrElse AscW(ch) > 127 Then
                    While p < s.Length AndAlso (Char.IsLetterOrDigit(s(p)) OrElse "_@#$".IndexOf(s(p)) >= 0 OrElse (AscW(s(p)) > 127 AndAlso Not Char.IsWhiteSpace(s(p))))
                        p += 1
                    End While
                    lst.Add(New clsTk("w"c, s.Substring(intSt, p - intSt)))
                Else
                    Dim str2 As String = If(p + 1 < s.Length, s.Substring(p, 2), "")
                    If str2 = "<=" OrElse str2 = ">=" OrElse str2 = "<>" OrElse str2 = "!=" OrElse str2 = "||" Then
                        p += 2
                    Else
                        p += 1
                    End If
                    lst.Add(New clsTk("p"c, s.Substring(intSt, p - intSt)))
                End If
            End While
            Return lst
        End Function

        Private Shared Function fncRender(ByVal lst As List(Of clsTk)) As String
            Dim sb As New StringBuilder
            Dim prev As clsTk = Nothing
            For Each t As clsTk In lst
                If prev IsNot Nothing AndAlso Not fncIsP(t, ".") AndAlso Not fncIsP(t, ",") AndAlso Not fncIsP(prev, ".") _
                    AndAlso Not (t.K = "g"c AndAlso "wi".IndexOf(prev.K) >= 0) Then sb.Append(" ")
                sb.Append(fncRender(t))
                prev = t
            Next
            Return sb.ToString()
        End Function

        Private Shared Function fncRender(ByVal t As clsTk) As String
            If t.K = "g"c Then Return "(" & fncRender(t.C) & ")"
            If t.K = "c"c Then Return fncRender(t.C)
            Return t.T
        End Function

        Private Shared Function fncIsW(ByVal t As clsTk, ByVal prm_word As String) As Boolean
            Return t IsNot Nothing AndAlso t.K = "w"c AndAlso String.Equals(t.T, prm_word, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function fncIsP(ByVal t As clsTk, ParamArray prm_ops() As String) As Boolean
            Return t IsNot Nothing AndAlso t.K = "p"c AndAlso Array.IndexOf(prm_ops, t.T) >= 0
        End Function

        Private Shared Function fncIsSetOp(ByVal t As clsTk) As Boolean
            Return fncIsW(t, "UNION") OrElse fncIsW(t, "ALL") OrElse fncIsW(t, "EXCEPT") OrElse fncIsW(t, "INTERSECT")
        End Function

        Private Shared Function fncAt(ByVal lst As List(Of clsTk), ByVal i As Integer) As clsTk
            Return If(i >= 0 AndAlso i < lst.Count, lst(i), Nothing)
        End Function

#End Region

#Region "書き換え"

        ''' <summary>
        '''     括弧 1 階層分を書き換えます（括弧の中・CASE～END の中は再帰で）。</summary>
        Private Shared Sub subConvLevel(ByVal lst As List(Of clsTk))
            Dim tkLimit As clsTk = Nothing
            Dim i As Integer

            ' (SELECT …) UNION (SELECT …) → SELECT * FROM (SELECT …) UNION …（SQLite は括弧で囲んだ複合選択の項を受けない）
            For i = lst.Count - 1 To 0 Step -1
                If lst(i).K = "g"c AndAlso fncIsW(fncAt(lst(i).C, 0), "SELECT") AndAlso (fncIsSetOp(fncAt(lst, i - 1)) OrElse fncIsSetOp(fncAt(lst, i + 1))) Then
                    lst.InsertRange(i, {New clsTk("w"c, "SELECT"), New clsTk("p"c, "*"), New clsTk("w"c, "FROM")})
                End If
            Next

            ' CASE ～ END を 1 つの項にまとめる
            i = 0
            While i < lst.Count
                If fncIsW(lst(i), "CASE") Then
                    Dim intDepth As Integer = 0
                    Dim j As Integer = i
                    Do While j < lst.Count
                        If fncIsW(lst(j), "CASE") Then intDepth += 1
                        If fncIsW(lst(j), "END") Then intDepth -= 1
                        If intDepth = 0 Then Exit Do
                        j += 1
                    Loop
                    If j >= lst.Count Then Exit While
                    Dim lstIn As List(Of clsTk) = lst.GetRange(i + 1, j - i - 1)
                    subConvLevel(lstIn)
                    lstIn.Insert(0, lst(i))
                    lstIn.Add(lst(j))
                    lst.RemoveRange(i, j - i + 1)
                    lst.Insert(i, New clsTk("c"c, "", lstIn))
                End If
                i += 1
            End While

            i = 0
            While i < lst.Count
                Dim t As clsTk = lst(i)
                Dim tNext As clsTk = fncAt(lst, i + 1)
                If t.K = "g"c Then subConvLevel(t.C)
                If t.K = "i"c AndAlso pri_types.Contains(t.T.Trim("["c, "]"c)) Then
                    t.K = "w"c : t.T = t.T.Trim("["c, "]"c)
                End If

                Select Case If(t.K = "w"c, t.T.ToUpperInvariant(), "")
                    Case "WITH"
                        ' WITH(NOLOCK) / WITH(INDEX(…)) のヒントを削除
                        If tNext IsNot Nothing AndAlso tNext.K = "g"c Then
                            lst.RemoveRange(i, 2)
                            Continue While
                        End If
                    Case "TOP"
                        ' SELECT TOP (n) → 同じ階層の末尾に LIMIT n
                        If tNext IsNot Nothing AndAlso (fncIsW(fncAt(lst, i - 1), "SELECT") OrElse fncIsW(fncAt(lst, i - 1), "DISTINCT")) Then
                            tkLimit = tNext
                            lst.RemoveRange(i, 2)
                            Continue While
                        End If
                    Case "CLUSTERED", "NONCLUSTERED"
                        lst.RemoveAt(i)
                        Continue While
                    Case "MONEY", "DECIMAL", "NUMERIC"
                        ' SQLite の NUMERIC 型は 2.0 を整数 2 にし、割り算が整数除算になるので実数型にする
                        t.T = "FLOAT"
                    Case "CONVERT"
                        ' CONVERT(型, 値[, 書式]) → CE_CONVERT('型', 値[, 書式])
                        If tNext IsNot Nothing AndAlso tNext.K = "g"c AndAlso tNext.C.Count > 0 Then
                            Dim intComma As Integer = tNext.C.FindIndex(Function(x) fncIsP(x, ","))
                            Dim strType As String = tNext.C(0).T.Trim("["c, "]"c).ToLowerInvariant()
                            tNext.C.RemoveRange(0, intComma)
                            tNext.C.Insert(0, New clsTk("s"c, "'" & strType & "'"))
                            t.T = "CE_CONVERT"
                        End If
                    Case "DATEADD", "DATEDIFF", "DATEPART"
                        ' 日付部分の名前を文字列にする
                        If tNext IsNot Nothing AndAlso tNext.K = "g"c AndAlso tNext.C.Count > 0 AndAlso tNext.C(0).K = "w"c Then
                            tNext.C(0) = New clsTk("s"c, "'" & tNext.C(0).T.ToLowerInvariant() & "'")
                        End If
                    Case "INFORMATION_SCHEMA"
                        If fncIsP(tNext, ".") AndAlso fncAt(lst, i + 2) IsNot Nothing Then
                            Dim strView As String = fncAt(lst, i + 2).T.Trim("["c, "]"c).ToUpperInvariant()
                            lst.RemoveRange(i, 3)
                            ' Any view name other than TABLES or COLUMNS is answered with the
                            ' primary-key index list, unlike SQL Server Compact, where each
                            ' INFORMATION_SCHEMA view has its own columns and rows.
                            lst.Insert(i, New clsTk("r"c, If(strView = "TABLES", pri_cnsTables, If(strView = "COLUMNS", pri_cnsColumns, pri_cnsIndexes))))
                        End If
                    Case "DBO"
                        If fncIsP(tNext, ".") Then
                            lst.RemoveRange(i, 2)
                            Continue While
                        End If
                    Case "SYSOBJECTS"
                        lst(i) = New clsTk("r"c, pri_cnsSysobjects)
                End Select
                i += 1
            End While

            If lst.Exists(Function(x) fncIsP(x, "+")) Then subConvAdd(lst)

            If tkLimit IsNot Nothing Then
                lst.Add(New clsTk("w"c, "LIMIT"))
                lst.Add(tkLimit)
            End If
        End Sub

        ''' <summary>
        '''     a + b を CE_ADD(a, b) にします（両方が文字列なら連結、それ以外は加算）。</summary>
        Private Shared Sub subConvAdd(ByVal lst As List(Of clsTk))
            Dim i As Integer = 0
            While i < lst.Count
                Dim intEnd As Integer = fncTerm(lst, i)
                If intEnd = i Then
                    i += 1
                    Continue While
                End If
                Dim strAcc As String = fncRender(lst.GetRange(i, intEnd - i))
                Dim blnPlus As Boolean = False
                Dim j As Integer = intEnd
                While fncIsP(fncAt(lst, j), "+", "-")
                    Dim intEnd2 As Integer = fncTerm(lst, j + 1)
                    If intEnd2 = j + 1 Then Exit While
                    Dim strRhs As String = fncRender(lst.GetRange(j + 1, intEnd2 - j - 1))
                    If lst(j).T = "+" Then
                        strAcc = "CE_ADD(" & strAcc & ", " & strRhs & ")"
                        blnPlus = True
                    Else
                        strAcc = strAcc & " - " & strRhs
                    End If
                    j = intEnd2
                End While
                If blnPlus Then
                    lst.RemoveRange(i, j - i)
                    lst.Insert(i, New clsTk("r"c, strAcc))
                    i += 1
                Else
                    i = j
                End If
            End While
        End Sub

        ''' <summary>
        '''     i から始まる乗除算の項の終わりを返します（項でなければ i）。</summary>
        Private Shared Function fncTerm(ByVal lst As List(Of clsTk), ByVal i As Integer) As Integer
            Dim j As Integer = i
            Do
                While fncIsP(fncAt(lst, j), "-", "+", "~") : j += 1 : End While
                Dim t As clsTk = fncAt(lst, j)
                If t Is Nothing OrElse t.K = "p"c OrElse (t.K = "w"c AndAlso pri_kw.Contains(t.T)) Then Return i
                j += 1
                If t.K = "w"c OrElse t.K = "i"c Then
                    ' 表.列 と 関数(…)
                    While fncIsP(fncAt(lst, j), ".") AndAlso fncAt(lst, j + 1) IsNot Nothing AndAlso "wi".IndexOf(lst(j + 1).K) >= 0
                        j += 2
                    End While
                    If t.K = "w"c AndAlso fncAt(lst, j) IsNot Nothing AndAlso lst(j).K = "g"c Then j += 1
                End If
                If Not fncIsP(fncAt(lst, j), "*", "/", "%") Then Return j
                j += 1
            Loop
        End Function

#End Region

    End Class

End Namespace
