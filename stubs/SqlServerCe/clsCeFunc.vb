' SQL Server Compact (System.Data.SqlServerCe) の代替実装：SQLite（Mono.Data.Sqlite）上で動作する。
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    '''     SQLite に無い T-SQL 関数を SqliteFunction として登録します。
    '''     日時は 'yyyy-MM-dd HH:mm:ss' の文字列で受け渡します。</summary>
    Friend NotInheritable Class clsCeFunc

        Public Shared Sub subRegister()
            For Each typ As Type In New Type() {GetType(clsFnAdd), GetType(clsFnConvert), GetType(clsFnLen), GetType(clsFnStr),
                                                 GetType(clsFnRound), GetType(clsFnGetDate), GetType(clsFnDateAdd), GetType(clsFnDateDiff),
                                                 GetType(clsFnDatePart), GetType(clsFnObjectId), GetType(clsFnObjectProperty)}
                SqliteFunction.RegisterFunction(typ)
            Next
        End Sub

        Private Const pri_cnsDtFmt As String = "yyyy-MM-dd HH:mm:ss"

        ''' <summary>値を日時にします（yyyyMMdd、yyyy-MM-dd、yyyy/MM/dd、時刻付き）。</summary>
        Private Shared Function fncToDate(ByVal prm_val As Object) As DateTime
            Dim strVal As String = Convert.ToString(prm_val, CultureInfo.InvariantCulture).Trim()
            Dim dtRet As DateTime
            If DateTime.TryParseExact(strVal, New String() {"yyyyMMdd", pri_cnsDtFmt, "yyyyMMdd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtRet) Then Return dtRet
            Return DateTime.Parse(strVal, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>数値にします（整数なら Long、それ以外は Double、空文字は 0）。</summary>
        Private Shared Function fncToNum(ByVal prm_val As Object) As Object
            If TypeOf prm_val Is Long OrElse TypeOf prm_val Is Double Then Return prm_val
            Dim strVal As String = Convert.ToString(prm_val, CultureInfo.InvariantCulture).Trim()
            Dim lngVal As Long
            If strVal.Length = 0 Then Return 0L
            If Long.TryParse(strVal, NumberStyles.Integer, CultureInfo.InvariantCulture, lngVal) Then Return lngVal
            Return Double.Parse(strVal, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>a + b：両方が文字列なら連結、それ以外は数値の加算（T-SQL と同じ）。</summary>
        <SqliteFunction(Name:="CE_ADD", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Private Class clsFnAdd
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
                If TypeOf args(0) Is String AndAlso TypeOf args(1) Is String Then Return CStr(args(0)) & CStr(args(1))
                Dim a As Object = fncToNum(args(0))
                Dim b As Object = fncToNum(args(1))
                If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
                Return CDbl(a) + CDbl(b)
            End Function
        End Class

        ''' <summary>CE_CONVERT('型', 値[, 書式])：CONVERT の代わり（書式は 112=yyyyMMdd のみ）。</summary>
        <SqliteFunction(Name:="CE_CONVERT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Private Class clsFnConvert
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Dim objVal As Object = args(1)
                If IsDBNull(objVal) Then Return objVal
                Select Case CStr(args(0))
                    Case "datetime", "date", "smalldatetime"
                        Return fncToDate(objVal).ToString(pri_cnsDtFmt, CultureInfo.InvariantCulture)
                    Case "int", "integer", "smallint", "bigint", "tinyint"
                        Dim objNum As Object = fncToNum(objVal)
                        Return If(TypeOf objNum Is Long, objNum, CLng(Math.Truncate(CDbl(objNum))))
                    Case "float", "real", "money", "decimal", "numeric"
                        Return CDbl(fncToNum(objVal))
                    Case Else
                        If args.Length > 2 AndAlso Convert.ToInt32(args(2)) = 112 Then
                            Return fncToDate(objVal).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                        End If
                        Return Convert.ToString(objVal, CultureInfo.InvariantCulture)
                End Select
            End Function
        End Class

        ''' <summary>LEN：末尾の空白を除いた文字数。</summary>
        <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Private Class clsFnLen
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(0)) Then Return args(0)
                Return CLng(Convert.ToString(args(0), CultureInfo.InvariantCulture).TrimEnd(" "c).Length)
            End Function
        End Class

        ''' <summary>STR(数値[, 長さ[, 小数桁]])：右詰めの文字列（入らなければ * で埋める）。</summary>
        <SqliteFunction(Name:="STR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Private Class clsFnStr
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(0)) Then Return args(0)
                Dim intLen As Integer = If(args.Length > 1, Convert.ToInt32(args(1)), 10)
                Dim intDec As Integer = If(args.Length > 2, Convert.ToInt32(args(2)), 0)
                Dim strVal As String = Math.Round(CDbl(fncToNum(args(0))), intDec, MidpointRounding.AwayFromZero).ToString("F" & intDec, CultureInfo.InvariantCulture)
                Return If(strVal.Length > intLen, New String("*"c, intLen), strVal.PadLeft(intLen))
            End Function
        End Class

        ''' <summary>ROUND(数値, 桁, 切り捨て)：第 3 引数が 0 以外なら切り捨て。</summary>
        <SqliteFunction(Name:="ROUND", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Private Class clsFnRound
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(0)) Then Return args(0)
                Dim objNum As Object = fncToNum(args(0))
                Dim intDigits As Integer = Convert.ToInt32(args(1))
                Dim dblScale As Double = Math.Pow(10, intDigits)
                Dim dblRet As Double
                If Convert.ToInt32(args(2)) <> 0 Then
                    dblRet = Math.Truncate(CDbl(objNum) * dblScale) / dblScale
                Else
                    dblRet = Math.Round(CDbl(objNum) * dblScale, MidpointRounding.AwayFromZero) / dblScale
                End If
                Return If(TypeOf objNum Is Long, CObj(CLng(dblRet)), dblRet)
            End Function
        End Class

        ''' <summary>GETDATE()：現在日時。</summary>
        <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Private Class clsFnGetDate
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return DateTime.Now.ToString(pri_cnsDtFmt, CultureInfo.InvariantCulture)
            End Function
        End Class

        ''' <summary>DATEADD('単位', 数, 日時)。</summary>
        <SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Private Class clsFnDateAdd
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(1)) OrElse IsDBNull(args(2)) Then Return DBNull.Value
                Dim dtVal As DateTime = fncToDate(args(2))
                Dim intNum As Integer = CInt(Math.Truncate(CDbl(fncToNum(args(1)))))
                Select Case CStr(args(0))
                    Case "year", "yy", "yyyy" : dtVal = dtVal.AddYears(intNum)
                    Case "month", "mm", "m" : dtVal = dtVal.AddMonths(intNum)
                    ' Any unit other than year or month adds days here, including hour, minute,
                    ' week and quarter. T-SQL DATEADD adds the unit it is given.
                    Case Else : dtVal = dtVal.AddDays(intNum)
                End Select
                Return dtVal.ToString(pri_cnsDtFmt, CultureInfo.InvariantCulture)
            End Function
        End Class

        ''' <summary>DATEDIFF('単位', 開始, 終了)：境界をまたいだ回数。</summary>
        <SqliteFunction(Name:="DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Private Class clsFnDateDiff
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(1)) OrElse IsDBNull(args(2)) Then Return DBNull.Value
                Dim dtFrom As DateTime = fncToDate(args(1))
                Dim dtTo As DateTime = fncToDate(args(2))
                Select Case CStr(args(0))
                    Case "year", "yy", "yyyy" : Return CLng(dtTo.Year - dtFrom.Year)
                    Case "month", "mm", "m" : Return CLng((dtTo.Year - dtFrom.Year) * 12 + dtTo.Month - dtFrom.Month)
                    ' Any unit other than year or month counts whole days here, including hour,
                    ' minute and week. T-SQL DATEDIFF counts boundaries of the unit it is given.
                    Case Else : Return CLng((dtTo.Date - dtFrom.Date).TotalDays)
                End Select
            End Function
        End Class

        ''' <summary>DATEPART('単位', 日時)：dw/weekday は日曜=1。</summary>
        <SqliteFunction(Name:="DATEPART", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Private Class clsFnDatePart
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(1)) Then Return DBNull.Value
                Dim dtVal As DateTime = fncToDate(args(1))
                Select Case CStr(args(0))
                    Case "dw", "weekday" : Return CLng(dtVal.DayOfWeek) + 1
                    Case "year", "yy", "yyyy" : Return CLng(dtVal.Year)
                    Case "month", "mm", "m" : Return CLng(dtVal.Month)
                    ' Any unit not matched above returns the day of the month here, including
                    ' hour, minute and dayofyear. T-SQL DATEPART returns the part that was asked
                    ' for.
                    Case Else : Return CLng(dtVal.Day)
                End Select
            End Function
        End Class

        ''' <summary>object_id('表名')：表名そのもの（sysobjects の id と同じ）。</summary>
        <SqliteFunction(Name:="OBJECT_ID", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Private Class clsFnObjectId
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Dim strName As String = CStr(args(0)).Replace("[", "").Replace("]", "")
                Return If(strName.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase), strName.Substring(4), strName)
            End Function
        End Class

        ''' <summary>OBJECTPROPERTY(id, 'IsUserTable')：sysobjects の代わりは表だけなので常に 1。</summary>
        <SqliteFunction(Name:="OBJECTPROPERTY", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Private Class clsFnObjectProperty
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return 1L
            End Function
        End Class

    End Class

End Namespace
