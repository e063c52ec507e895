' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' シート本体：セルの値・書式・行列・選択・結合・並べ替えを保持する
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    Public Class SheetView
        Implements ISupportInitialize

        Friend pri_owner As FpSpread
        Friend pri_rows As New List(Of LineData)
        Friend pri_cols As New List(Of LineData)
        Friend pri_def_row As LineData
        Friend pri_def_col As LineData
        Friend pri_spans As New List(Of CellRange)
        Friend pri_sels As New List(Of CellRange)
        Friend pri_top As Integer
        Friend pri_left As Integer
        Private pri_init As Integer
        Private pri_active_row As Integer
        Private pri_active_col As Integer

        Public Sub New()
            Reset()
        End Sub

#Region "初期化"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            pri_init += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            pri_init = Math.Max(0, pri_init - 1)
            subRepaint()
        End Sub

        ''' <summary>既定の状態（500 行 × 26 列、空）に戻す</summary>
        Public Sub Reset()
            pri_def_row = New LineData With {.Size = 20}
            pri_def_col = New LineData With {.Size = 64}
            pri_rows.Clear() : pri_cols.Clear() : pri_spans.Clear() : pri_sels.Clear()
            subSetLineCount(pri_rows, pri_def_row, 500)
            subSetLineCount(pri_cols, pri_def_col, 26)
            Models = New SheetModels(New DefaultSheetDataModel(Me))
            ColumnHeader = New ColumnHeader(Me)
            RowHeader = New RowHeader()
            ColumnFooter = New ColumnFooter()
            SheetCornerStyle = New StyleInfo()
            ColumnFooterSheetCornerStyle = New StyleInfo()
            Charts = New Chart.SpreadChartCollection(Me)
            SheetName = "Sheet1"
            ColumnHeaderVisible = True : RowHeaderVisible = True
            FrozenColumnCount = 0 : pri_top = 0 : pri_left = 0 : OperationMode = OperationMode.Normal
            pri_active_row = 0 : pri_active_col = 0
            LockForeColor = Color.Empty : LockBackColor = Color.Empty
            HorizontalGridLine = New GridLine(GridLineType.Flat) : VerticalGridLine = New GridLine(GridLineType.Flat)
            subRepaint()
        End Sub
#End Region

#Region "プロパティ"
        Public Property SheetName As String
        Public Property OperationMode As OperationMode
        Public Property ReferenceStyle As ReferenceStyle
        Public Property AutoCalculation As Boolean = True
        Public Property LockForeColor As Color
        Public Property LockBackColor As Color
        Public Property HorizontalGridLine As GridLine
        Public Property VerticalGridLine As GridLine
        Public Property ColumnHeaderVisible As Boolean
        Public Property RowHeaderVisible As Boolean
        Public Property FrozenColumnCount As Integer
        Public Property Models As SheetModels
        Public Property ColumnHeader As ColumnHeader
        Public Property RowHeader As RowHeader
        Public Property ColumnFooter As ColumnFooter
        Public Property SheetCornerStyle As StyleInfo
        Public Property ColumnFooterSheetCornerStyle As StyleInfo
        Public Property Charts As Chart.SpreadChartCollection

        Public Property RowCount As Integer
            Get
                Return pri_rows.Count
            End Get
            Set(ByVal value As Integer)
                subSetLineCount(pri_rows, pri_def_row, value)
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return pri_cols.Count
            End Get
            Set(ByVal value As Integer)
                If value < pri_cols.Count Then subRemoveColumns(value, pri_cols.Count - value) Else subSetLineCount(pri_cols, pri_def_col, value)
            End Set
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me, pri_rows, pri_def_row)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me)
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Me, pri_rows, True)
            End Get
        End Property

        Public Property ActiveRowIndex As Integer
            Get
                ' 行の無いシートでは -1
                If pri_rows.Count = 0 Then Return -1
                Return pri_active_row
            End Get
            Set(ByVal value As Integer)
                pri_active_row = value
                subRepaint()
            End Set
        End Property

        Public Property ActiveColumnIndex As Integer
            Get
                Return pri_active_col
            End Get
            Set(ByVal value As Integer)
                pri_active_col = value
                subRepaint()
            End Set
        End Property

        Public ReadOnly Property ActiveRow As Row
            Get
                Return Rows(pri_active_row)
            End Get
        End Property
#End Region

#Region "セル操作"
        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer)
            SetActiveCell(row, column, True)
        End Sub

        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer, ByVal clearSelection As Boolean)
            If clearSelection Then pri_sels.Clear()
            pri_active_row = row : pri_active_col = column
            subRepaint()
        End Sub

        Public Function GetValue(ByVal row As Integer, ByVal column As Integer) As Object
            Return Models.Data.GetValue(row, column)
        End Function

        Public Sub SetValue(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            Models.Data.SetValue(row, column, value)
        End Sub

        Public Function GetTag(ByVal row As Integer, ByVal column As Integer) As Object
            Return Models.Data.GetTag(row, column)
        End Function

        Public Sub SetTag(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            Models.Data.SetTag(row, column, value)
        End Sub

        ''' <summary>表示文字列（セル型の書式で整形）</summary>
        Public Function GetText(ByVal row As Integer, ByVal column As Integer) As String
            Dim ct As CellTypeBase = TryCast(GetCellType(row, column), CellTypeBase)
            Dim v As Object = GetValue(row, column)
            If ct IsNot Nothing Then Return ct.fncFormat(v)
            Return If(v Is Nothing, "", Convert.ToString(v))
        End Function

        ''' <summary>文字列をセル型に合わせて値に変換して設定する</summary>
        Public Sub SetText(ByVal row As Integer, ByVal column As Integer, ByVal value As String)
            SetValue(row, column, fncParse(row, column, value))
        End Sub

        Public Function GetCellType(ByVal row As Integer, ByVal column As Integer) As ICellType
            Dim d As CellData = fncFindCell(row, column)
            If d IsNot Nothing AndAlso d.CellType IsNot Nothing Then Return d.CellType
            If column >= 0 AndAlso column < pri_cols.Count AndAlso pri_cols(column).CellType IsNot Nothing Then Return pri_cols(column).CellType
            If row >= 0 AndAlso row < pri_rows.Count Then Return pri_rows(row).CellType
            Return Nothing
        End Function

        Public Function GetRowVisible(ByVal row As Integer) As Boolean
            Return pri_rows(row).Visible
        End Function

        Public Function GetColumnVisible(ByVal column As Integer) As Boolean
            Return pri_cols(column).Visible
        End Function

        Public Sub SetColumnWidth(ByVal column As Integer, ByVal width As Integer)
            If column < pri_cols.Count Then Columns(column).Width = width
        End Sub

        Public Sub SetRowExpandable(ByVal row As Integer, ByVal expandable As Boolean)
            pri_rows(row).Expandable = expandable
        End Sub
#End Region

#Region "選択・結合"
        Public Sub AddSelection(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            pri_sels.Add(New CellRange(row, column, rowCount, columnCount))
            subRepaint()
        End Sub

        Public Function GetSelections() As CellRange()
            Return pri_sels.ToArray()
        End Function

        Public Sub ClearSelection()
            pri_sels.Clear()
            subRepaint()
        End Sub

        Friend Function fncIsSelected(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return pri_sels.Any(Function(s) s.Contains(r, c) AndAlso (s.RowCount <> 1 OrElse s.ColumnCount <> 1))
        End Function

        ''' <summary>セル結合を追加する（同じ左上の結合は置き換える）</summary>
        Public Sub AddSpanCell(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            pri_spans.RemoveAll(Function(s) s.Row = row AndAlso s.Column = column)
            If rowCount > 1 OrElse columnCount > 1 Then pri_spans.Add(New CellRange(row, column, rowCount, columnCount))
            subRepaint()
        End Sub

        Public Sub AddColumnHeaderSpanCell(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            ColumnHeader.pri_spans.RemoveAll(Function(s) s.Row = row AndAlso s.Column = column)
            If rowCount > 1 OrElse columnCount > 1 Then ColumnHeader.pri_spans.Add(New CellRange(row, column, rowCount, columnCount))
            subRepaint()
        End Sub

        ''' <summary>(row, column) を含む結合範囲。結合されていなければ Nothing</summary>
        Public Function GetSpanCell(ByVal row As Integer, ByVal column As Integer) As CellRange
            Return pri_spans.FirstOrDefault(Function(s) s.Contains(row, column))
        End Function
#End Region

#Region "行の移動・並べ替え"
        ''' <summary>
        ''' The moveSpans argument is ignored and no merged range is shifted, so spans keep their
        ''' old row indices after the move; in Spread, passing True moves the spans along with the
        ''' rows.
        ''' </summary>
        Public Sub MoveRow(ByVal fromIndex As Integer, ByVal toIndex As Integer, ByVal count As Integer, ByVal moveSpans As Boolean)
            Dim moved As List(Of LineData) = pri_rows.GetRange(fromIndex, count)
            pri_rows.RemoveRange(fromIndex, count)
            pri_rows.InsertRange(Math.Min(toIndex, pri_rows.Count), moved)
            subDataChanged()
        End Sub

        ''' <summary>行単位の並べ替え（sortInfo の順にキー列を比較する）</summary>
        Public Sub SortRange(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer, ByVal byRows As Boolean, ByVal sortInfo() As SortInfo)
            ' This stub always reorders whole rows and never reads byRows, whereas Spread sorts
            ' columns instead of rows when byRows is False.
            Dim part As List(Of LineData) = pri_rows.GetRange(row, rowCount)
            Dim cmp As Comparison(Of LineData) =
                Function(a, b)
                    For Each si As SortInfo In sortInfo
                        Dim res As Integer = fncCompare(fncValueOf(a, si.Index), fncValueOf(b, si.Index))
                        If res <> 0 Then Return If(si.Ascending, res, -res)
                    Next
                    Return 0
                End Function
            Dim sorted As List(Of LineData) = part.OrderBy(Function(x) x, Comparer(Of LineData).Create(cmp)).ToList()
            For i As Integer = 0 To rowCount - 1
                pri_rows(row + i) = sorted(i)
            Next
            subDataChanged()
        End Sub

        Private Shared Function fncValueOf(ByVal d As LineData, ByVal c As Integer) As Object
            Dim cd As CellData = Nothing
            Return If(d.Cells.TryGetValue(c, cd), cd.Value, Nothing)
        End Function

        Private Shared Function fncCompare(ByVal a As Object, ByVal b As Object) As Integer
            If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, If(b Is Nothing, 0, -1), 1)
            If IsNumeric(a) AndAlso IsNumeric(b) Then Return CDbl(a).CompareTo(CDbl(b))
            Return String.CompareOrdinal(a.ToString(), b.ToString())
        End Function
#End Region

#Region "内部処理"
        Friend Sub subRepaint()
            If pri_init = 0 AndAlso pri_owner IsNot Nothing Then pri_owner.subSheetChanged(Me)
        End Sub

        Private Sub subDataChanged()
            Models.Data.subRaise(SheetDataModelEventType.ModelChanged, -1, -1, -1, -1)
        End Sub

        Friend Shared Function fncFindIn(ByVal prm_lines As List(Of LineData), ByVal r As Integer, ByVal c As Integer) As CellData
            If r < 0 OrElse r >= prm_lines.Count Then Return Nothing
            Dim d As CellData = Nothing
            prm_lines(r).Cells.TryGetValue(c, d)
            Return d
        End Function

        Friend Shared Function fncCellIn(ByVal prm_lines As List(Of LineData), ByVal r As Integer, ByVal c As Integer) As CellData
            Dim d As CellData = fncFindIn(prm_lines, r, c)
            If d Is Nothing Then
                d = New CellData()
                prm_lines(r).Cells(c) = d
            End If
            Return d
        End Function

        Friend Function fncFindCell(ByVal r As Integer, ByVal c As Integer) As CellData
            Return fncFindIn(pri_rows, r, c)
        End Function

        Friend Function fncCell(ByVal r As Integer, ByVal c As Integer) As CellData
            Return fncCellIn(pri_rows, r, c)
        End Function

        Friend Function fncParse(ByVal r As Integer, ByVal c As Integer, ByVal prm_text As String) As Object
            Dim ct As CellTypeBase = TryCast(GetCellType(r, c), CellTypeBase)
            If ct IsNot Nothing Then Return ct.fncParse(prm_text)
            Return If(String.IsNullOrEmpty(prm_text), Nothing, prm_text)
        End Function

        Friend Function fncGetLocked(ByVal r As Integer, ByVal c As Integer) As Boolean
            Dim d As CellData = fncFindCell(r, c)
            If d IsNot Nothing AndAlso d.Locked.HasValue Then Return d.Locked.Value
            If c >= 0 AndAlso c < pri_cols.Count AndAlso pri_cols(c).Locked.HasValue Then Return pri_cols(c).Locked.Value
            Return r >= 0 AndAlso r < pri_rows.Count AndAlso pri_rows(r).Locked.GetValueOrDefault(False)
        End Function

        ''' <summary>セル → 列 → 行 の順に最初に設定された値を返す</summary>
        Friend Function fncStyle(Of T)(ByVal r As Integer, ByVal c As Integer, ByVal prm_cell As Func(Of CellData, T), ByVal prm_line As Func(Of LineData, T), ByVal prm_unset As Func(Of T, Boolean)) As T
            Dim d As CellData = fncFindCell(r, c)
            If d IsNot Nothing AndAlso Not prm_unset(prm_cell(d)) Then Return prm_cell(d)
            If c < pri_cols.Count AndAlso Not prm_unset(prm_line(pri_cols(c))) Then Return prm_line(pri_cols(c))
            Return prm_line(pri_rows(r))
        End Function

        Friend Function fncFormula(ByVal r As Integer, ByVal c As Integer) As String
            If r < 0 OrElse r >= pri_rows.Count OrElse Not AutoCalculation Then Return Nothing
            Dim d As CellData = fncFindCell(r, c)
            If d IsNot Nothing AndAlso Not String.IsNullOrEmpty(d.Formula) Then Return d.Formula
            If c >= 0 AndAlso c < pri_cols.Count AndAlso Not String.IsNullOrEmpty(pri_cols(c).Formula) Then Return pri_cols(c).Formula
            Return pri_rows(r).Formula
        End Function

        ''' <summary>式を計算する：SUM(範囲, ...) は数値の合計、範囲・セル参照だけなら先頭の値</summary>
        Friend Function fncEval(ByVal r As Integer, ByVal c As Integer, ByVal prm_formula As String) As Object
            ' Only SUM(...) and a bare cell or range reference are evaluated here, unlike Spread's
            ' calculation engine, which handles its full function library and arithmetic in
            ' formulas.
            Dim f As String = prm_formula.Trim().TrimStart("="c)
            Dim m As Match = Regex.Match(f, "^SUM\((.*)\)$", RegexOptions.IgnoreCase)
            If Not m.Success Then
                Dim one() As Point = fncRange(f, r, c)
                Return If(one Is Nothing OrElse (one(0).X = c AndAlso one(0).Y = r), Nothing, GetValue(one(0).Y, one(0).X))
            End If
            Dim total As Double = 0
            For Each part As String In m.Groups(1).Value.Split(","c)
                Dim rg() As Point = fncRange(part, r, c)
                If rg Is Nothing Then Continue For
                For rr As Integer = Math.Min(rg(0).Y, rg(1).Y) To Math.Min(Math.Max(rg(0).Y, rg(1).Y), pri_rows.Count - 1)
                    For cc As Integer = Math.Min(rg(0).X, rg(1).X) To Math.Max(rg(0).X, rg(1).X)
                        If rr = r AndAlso cc = c Then Continue For
                        Dim v As Object = GetValue(rr, cc)
                        If v IsNot Nothing AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v) Then total += CDbl(v)
                    Next
                Next
            Next
            Return total
        End Function

        ''' <summary>"A1:B2" / "R[1]C6:R[19]C6" → 両端の (列, 行)。読めなければ Nothing</summary>
        Friend Shared Function fncRange(ByVal prm_ref As String, ByVal prm_base_row As Integer, ByVal prm_base_col As Integer) As Point()
            Dim ends() As String = prm_ref.Split("!"c).Last().Replace("$", "").Split(":"c)
            Dim p1 As Point? = fncParseRef(ends(0), prm_base_row, prm_base_col)
            Dim p2 As Point? = If(ends.Length > 1, fncParseRef(ends(1), prm_base_row, prm_base_col), p1)
            If Not p1.HasValue OrElse Not p2.HasValue Then Return Nothing
            Return {p1.Value, p2.Value}
        End Function

        Private Shared Function fncParseRef(ByVal prm_ref As String, ByVal prm_base_row As Integer, ByVal prm_base_col As Integer) As Point?
            Dim s As String = prm_ref.Trim().ToUpperInvariant()
            Dim m As Match = Regex.Match(s, "^R(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?$")
            If m.Success Then
                Return New Point(fncR1C1(m.Groups(2).Value, prm_base_col), fncR1C1(m.Groups(1).Value, prm_base_row))
            End If
            m = Regex.Match(s, "^([A-Z]+)(\d+)$")
            If Not m.Success Then Return Nothing
            Dim col As Integer = 0
            For Each ch As Char In m.Groups(1).Value
                col = col * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return New Point(col - 1, CInt(m.Groups(2).Value) - 1)
        End Function

        ''' <summary>R1C1 の一方："" は同じ位置、"[n]" は相対、"n" は 1 始まりの絶対位置</summary>
        Private Shared Function fncR1C1(ByVal prm_part As String, ByVal prm_base As Integer) As Integer
            If prm_part = "" Then Return prm_base
            If prm_part.StartsWith("[") Then Return prm_base + CInt(prm_part.Trim("["c, "]"c))
            Return CInt(prm_part) - 1
        End Function

        Friend Function fncHeaderText(ByVal r As Integer, ByVal c As Integer) As String
            Dim d As CellData = fncFindIn(ColumnHeader.pri_rows, r, c)
            If d IsNot Nothing AndAlso d.Value IsNot Nothing Then Return Convert.ToString(d.Value)
            If r <> ColumnHeader.pri_rows.Count - 1 Then Return ""
            Return If(ReferenceStyle = ReferenceStyle.R1C1, (c + 1).ToString(), fncColName(c))
        End Function

        Friend Shared Function fncColName(ByVal c As Integer) As String
            Dim s As String = ""
            c += 1
            Do While c > 0
                s = ChrW(AscW("A"c) + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            Loop
            Return s
        End Function

        Friend Shared Function fncA1(ByVal r As Integer, ByVal c As Integer) As String
            Return fncColName(c) & (r + 1).ToString()
        End Function

        Friend Sub subSetLineCount(ByVal prm_lines As List(Of LineData), ByVal prm_default As LineData, ByVal prm_count As Integer)
            prm_count = Math.Max(0, prm_count)
            If prm_count < prm_lines.Count Then
                If prm_lines Is pri_rows Then subRemoveRows(prm_lines, prm_count, prm_lines.Count - prm_count) Else prm_lines.RemoveRange(prm_count, prm_lines.Count - prm_count)
            End If
            Do While prm_lines.Count < prm_count
                prm_lines.Add(prm_default.fncClone())
            Loop
            If prm_lines Is pri_rows Then
                pri_active_row = Math.Min(pri_active_row, Math.Max(0, prm_count - 1))
                pri_top = Math.Min(pri_top, Math.Max(0, prm_count - 1))
            End If
            subRepaint()
        End Sub

        Friend Sub subInsertRows(ByVal prm_lines As List(Of LineData), ByVal prm_default As LineData, ByVal prm_at As Integer, ByVal prm_count As Integer)
            For i As Integer = 1 To prm_count
                prm_lines.Insert(Math.Min(prm_at, prm_lines.Count), prm_default.fncClone())
            Next
            If prm_lines Is pri_rows Then subShiftSpans(prm_at, prm_count, True)
            subDataChanged()
        End Sub

        Friend Sub subRemoveRows(ByVal prm_lines As List(Of LineData), ByVal prm_at As Integer, ByVal prm_count As Integer)
            prm_count = Math.Min(prm_count, prm_lines.Count - prm_at)
            If prm_count <= 0 Then Return
            prm_lines.RemoveRange(prm_at, prm_count)
            If prm_lines Is pri_rows Then
                subShiftSpans(prm_at, -prm_count, True)
                pri_active_row = Math.Max(0, Math.Min(pri_active_row, prm_lines.Count - 1))
                pri_top = Math.Max(0, Math.Min(pri_top, prm_lines.Count - 1))
            End If
            subDataChanged()
        End Sub

        ''' <summary>列を削除し、右側のセルを左へ詰める</summary>
        Friend Sub subRemoveColumns(ByVal prm_at As Integer, ByVal prm_count As Integer)
            prm_count = Math.Min(prm_count, pri_cols.Count - prm_at)
            If prm_count <= 0 Then Return
            pri_cols.RemoveRange(prm_at, prm_count)
            For Each line As LineData In pri_rows.Concat(ColumnHeader.pri_rows)
                Dim moved As New Dictionary(Of Integer, CellData)
                For Each kv As KeyValuePair(Of Integer, CellData) In line.Cells
                    If kv.Key < prm_at Then
                        moved(kv.Key) = kv.Value
                    ElseIf kv.Key >= prm_at + prm_count Then
                        moved(kv.Key - prm_count) = kv.Value
                    End If
                Next
                line.Cells = moved
            Next
            subShiftSpans(prm_at, -prm_count, False)
            pri_active_col = Math.Max(0, Math.Min(pri_active_col, pri_cols.Count - 1))
            pri_left = Math.Max(0, Math.Min(pri_left, pri_cols.Count - 1))
            subDataChanged()
        End Sub

        ''' <summary>行・列の挿入削除に合わせて結合範囲をずらす（削除範囲にかかる結合は外す）</summary>
        Private Sub subShiftSpans(ByVal prm_at As Integer, ByVal prm_delta As Integer, ByVal prm_rows As Boolean)
            Dim res As New List(Of CellRange)
            For Each s As CellRange In pri_spans
                Dim p As Integer = If(prm_rows, s.Row, s.Column)
                Dim n As Integer = If(prm_rows, s.RowCount, s.ColumnCount)
                If prm_delta < 0 AndAlso p + n > prm_at AndAlso p < prm_at - prm_delta Then Continue For
                If p >= prm_at Then p += prm_delta
                res.Add(If(prm_rows, New CellRange(p, s.Column, n, s.ColumnCount), New CellRange(s.Row, p, s.RowCount, n)))
            Next
            pri_spans = res
        End Sub
#End Region
    End Class
End Namespace
