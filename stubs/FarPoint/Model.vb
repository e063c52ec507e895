' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' データモデル、セル範囲、書式（Model 名前空間）
Namespace FarPoint.Win
    ''' <summary>グリッドの外観スタイル（Off のみ使用）</summary>
    Public Enum VisualStyles
        Auto = 0
        [On] = 1
        Off = 2
    End Enum

    ''' <summary>軸ラベルの書式</summary>
    Public Interface ILabelFormatter
        Function Format(ByVal obj As Object) As String
    End Interface
End Namespace

Namespace FarPoint.Win.Spread.Model
    Public Enum ReferenceStyle
        A1 = 0
        R1C1 = 1
    End Enum

    Public Enum SheetDataModelEventType
        CellsUpdated = 0
        RowsAdded = 1
        RowsRemoved = 2
        ColumnsAdded = 3
        ColumnsRemoved = 4
        ModelChanged = 5
    End Enum

    ''' <summary>セル範囲（行・列・行数・列数）。-1 は行全体・列全体または該当なし</summary>
    Public Class CellRange
        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Me.Row = row : Me.Column = column : Me.RowCount = rowCount : Me.ColumnCount = columnCount
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer

        Friend Function Contains(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return (Row = -1 OrElse (r >= Row AndAlso r < Row + RowCount)) AndAlso
                   (Column = -1 OrElse (c >= Column AndAlso c < Column + ColumnCount))
        End Function
    End Class

    Public Class SheetDataModelEventArgs
        Inherits EventArgs
        Public Sub New(ByVal type As SheetDataModelEventType, ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Me.Type = type : Me.Row = row : Me.Column = column : Me.RowCount = rowCount : Me.ColumnCount = columnCount
        End Sub
        Public ReadOnly Property Type As SheetDataModelEventType
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer
    End Class

    Public Delegate Sub SheetDataModelEventHandler(ByVal sender As Object, ByVal e As SheetDataModelEventArgs)

    ''' <summary>
    ''' シートの値とタグの窓口。値・タグはシート側の格納領域に置き、変更のたびに Changed を発生させる。
    ''' </summary>
    Public Class DefaultSheetDataModel
        Private ReadOnly pri_sheet As SheetView

        Public Event Changed As SheetDataModelEventHandler

        ''' <summary>
        ''' Only the owning sheet can create this model in this stub, whereas the library's
        ''' DefaultSheetDataModel also has public constructors that take a row count and a column
        ''' count.
        ''' </summary>
        Friend Sub New(ByVal prm_sheet As SheetView)
            pri_sheet = prm_sheet
        End Sub

        Public Function GetValue(ByVal row As Integer, ByVal column As Integer) As Object
            Dim f As String = pri_sheet.fncFormula(row, column)
            If Not String.IsNullOrEmpty(f) Then Return pri_sheet.fncEval(row, column, f)
            Dim d As CellData = pri_sheet.fncFindCell(row, column)
            Return If(d Is Nothing, Nothing, d.Value)
        End Function

        Public Sub SetValue(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            pri_sheet.fncCell(row, column).Value = value
            subRaise(SheetDataModelEventType.CellsUpdated, row, column)
        End Sub

        Public Function GetTag(ByVal row As Integer, ByVal column As Integer) As Object
            Dim d As CellData = pri_sheet.fncFindCell(row, column)
            Return If(d Is Nothing, Nothing, d.Tag)
        End Function

        Public Sub SetTag(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            pri_sheet.fncCell(row, column).Tag = value
        End Sub

        Friend Sub subRaise(ByVal prm_type As SheetDataModelEventType, ByVal prm_row As Integer, ByVal prm_col As Integer, Optional ByVal prm_row_cnt As Integer = 1, Optional ByVal prm_col_cnt As Integer = 1)
            RaiseEvent Changed(Me, New SheetDataModelEventArgs(prm_type, prm_row, prm_col, prm_row_cnt, prm_col_cnt))
            pri_sheet.subRepaint()
        End Sub
    End Class

    ''' <summary>数値の書式（Format 文字列）でラベルを作る</summary>
    Public Class GeneralFormatter
        Implements FarPoint.Win.ILabelFormatter
        Private pri_format As String = ""

        Public Sub SetFormatString(ByVal format As String, ByVal isGeneral As Boolean)
            pri_format = If(format, "")
        End Sub

        Public Function Format(ByVal obj As Object) As String Implements FarPoint.Win.ILabelFormatter.Format
            If pri_format = "" OrElse Not IsNumeric(obj) Then Return Convert.ToString(obj)
            Return CDbl(obj).ToString(pri_format)
        End Function
    End Class
End Namespace
