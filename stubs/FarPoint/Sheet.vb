' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' シート（SheetView）とその行・列・セル・ヘッダー
Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    Public Enum CellHorizontalAlignment
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum CellVerticalAlignment
        General = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    ''' <summary>操作モード：ReadOnly は編集不可、行モード系はクリックで行全体を選ぶ（Select 系は編集不可）</summary>
    Public Enum OperationMode
        Normal = 0
        [ReadOnly] = 1
        RowMode = 2
        SingleSelect = 3
        MultiSelect = 4
        ExtendedSelect = 5
    End Enum

    ''' <summary>
    ''' Only None and Flat are defined in this stub; the library's grid line types also include
    ''' Raised and Lowered.
    ''' </summary>
    Public Enum GridLineType
        None = 0
        Flat = 1
    End Enum

    ''' <summary>グリッド線（種類と色）</summary>
    Public Class GridLine
        Public Sub New(ByVal type As GridLineType)
            Me.Type = type
        End Sub
        Public Sub New(ByVal type As GridLineType, ByVal color As Color)
            Me.Type = type : Me.Color = color
        End Sub
        Public ReadOnly Property Type As GridLineType
        Public ReadOnly Property Color As Color = Color.LightGray
    End Class

    ''' <summary>既定スタイル（設計時コードが設定する項目のみ）</summary>
    Public Class StyleInfo
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
        ''' <summary>ヘッダーの描画（Nothing は既定の描画）</summary>
        Public Property Renderer As CellType.HeaderRendererBase
    End Class

    ''' <summary>並べ替えキー（列と昇順・降順）</summary>
    Public Class SortInfo
        Public Sub New(ByVal index As Integer, ByVal ascending As Boolean)
            Me.Index = index : Me.Ascending = ascending
        End Sub
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Ascending As Boolean
    End Class

    ''' <summary>セルの値とタグの写し</summary>
    Public Class CellInfo
        Public Property Value As Object
        Public Property Tag As Object
    End Class

    ''' <summary>セル情報の矩形範囲</summary>
    <Serializable()>
    Public Class CellInfoRange
        Private ReadOnly pri_items(,) As CellInfo
        Public Sub New(ByVal rowCount As Integer, ByVal columnCount As Integer)
            ReDim pri_items(rowCount - 1, columnCount - 1)
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return pri_items.GetLength(0)
            End Get
        End Property
        Public ReadOnly Property ColumnCount As Integer
            Get
                Return pri_items.GetLength(1)
            End Get
        End Property
        Default Public Property Item(ByVal row As Integer, ByVal column As Integer) As CellInfo
            Get
                Return pri_items(row, column)
            End Get
            Set(ByVal value As CellInfo)
                pri_items(row, column) = value
            End Set
        End Property
    End Class

    ''' <summary>1 セル分の格納領域</summary>
    Friend Class CellData
        Public Value As Object
        Public Tag As Object
        Public Locked As Boolean?
        Public BackColor As Color
        Public ForeColor As Color
        Public Font As Font
        Public CellType As ICellType
        Public HAlign As CellHorizontalAlignment?
        Public VAlign As CellVerticalAlignment?
        Public Formula As String
        Public Border As ComplexBorder
    End Class

    ''' <summary>1 行または 1 列分の格納領域（行はセルも持つ）</summary>
    Friend Class LineData
        Public Size As Single
        Public Visible As Boolean = True
        Public Resizable As Boolean = True
        Public Expandable As Boolean
        Public Locked As Boolean?
        Public BackColor As Color
        Public ForeColor As Color
        Public Font As Font
        Public CellType As ICellType
        Public HAlign As CellHorizontalAlignment?
        Public Tag As Object
        Public Formula As String
        Public Cells As New Dictionary(Of Integer, CellData)

        Public Function fncClone() As LineData
            Dim d As LineData = CType(MemberwiseClone(), LineData)
            d.Cells = New Dictionary(Of Integer, CellData)
            Return d
        End Function
    End Class

    ''' <summary>行・列の範囲（Rows(i, j) / Columns(i, j)）への窓口。読み取りは先頭、書き込みは全体</summary>
    Public MustInherit Class LineBase
        Friend ReadOnly pri_sheet As SheetView
        Friend ReadOnly pri_lines As List(Of LineData)
        Friend ReadOnly pri_from As Integer
        Friend ReadOnly pri_to As Integer

        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_from As Integer, ByVal prm_to As Integer)
            pri_sheet = prm_sheet : pri_lines = prm_lines : pri_from = prm_from : pri_to = prm_to
        End Sub

        Friend Function fncFirst() As LineData
            If pri_from < 0 Then Return pri_lines(0)
            Return pri_lines(pri_from)
        End Function

        Friend Sub subEach(ByVal prm_act As Action(Of LineData))
            If pri_from < 0 Then
                prm_act(pri_lines(0))
            Else
                For i As Integer = pri_from To Math.Min(pri_to, pri_lines.Count - 1)
                    prm_act(pri_lines(i))
                Next
            End If
            pri_sheet.subRepaint()
        End Sub

        Public Property Visible As Boolean
            Get
                Return fncFirst().Visible
            End Get
            Set(ByVal value As Boolean)
                subEach(Sub(d) d.Visible = value)
            End Set
        End Property

        Public Property Resizable As Boolean
            Get
                Return fncFirst().Resizable
            End Get
            Set(ByVal value As Boolean)
                subEach(Sub(d) d.Resizable = value)
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return fncFirst().Locked.GetValueOrDefault(False)
            End Get
            Set(ByVal value As Boolean)
                subEach(Sub(d) d.Locked = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return fncFirst().BackColor
            End Get
            Set(ByVal value As Color)
                subEach(Sub(d) d.BackColor = value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return fncFirst().ForeColor
            End Get
            Set(ByVal value As Color)
                subEach(Sub(d) d.ForeColor = value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return fncFirst().Font
            End Get
            Set(ByVal value As Font)
                subEach(Sub(d) d.Font = value)
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                Return fncFirst().CellType
            End Get
            Set(ByVal value As ICellType)
                subEach(Sub(d) d.CellType = value)
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return fncFirst().HAlign.GetValueOrDefault(CellHorizontalAlignment.General)
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                subEach(Sub(d) d.HAlign = value)
            End Set
        End Property

        Public Property Tag As Object
            Get
                Return fncFirst().Tag
            End Get
            Set(ByVal value As Object)
                subEach(Sub(d) d.Tag = value)
            End Set
        End Property

        ''' <summary>行・列全体の計算式（セルに式が無いときに使う）</summary>
        Public Property Formula As String
            Get
                Return fncFirst().Formula
            End Get
            Set(ByVal value As String)
                subEach(Sub(d) d.Formula = value)
            End Set
        End Property
    End Class

    ''' <summary>行（または行範囲）</summary>
    Public Class Row
        Inherits LineBase
        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_from As Integer, ByVal prm_to As Integer)
            MyBase.New(prm_sheet, prm_lines, prm_from, prm_to)
        End Sub

        Public Property Height As Single
            Get
                Return fncFirst().Size
            End Get
            Set(ByVal value As Single)
                subEach(Sub(d) d.Size = value)
            End Set
        End Property

        Public Sub Remove()
            pri_sheet.subRemoveRows(pri_lines, pri_from, pri_to - pri_from + 1)
        End Sub
    End Class

    ''' <summary>列（または列範囲）</summary>
    Public Class Column
        Inherits LineBase
        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_from As Integer, ByVal prm_to As Integer)
            MyBase.New(prm_sheet, prm_lines, prm_from, prm_to)
        End Sub

        Public Property Width As Single
            Get
                Return fncFirst().Size
            End Get
            Set(ByVal value As Single)
                subEach(Sub(d) d.Size = value)
            End Set
        End Property

        Public Sub Remove()
            pri_sheet.subRemoveColumns(pri_from, pri_to - pri_from + 1)
        End Sub
    End Class

    ''' <summary>行の集まり（データ行または列ヘッダー行）</summary>
    Public Class Rows
        Private ReadOnly pri_sheet As SheetView
        Private ReadOnly pri_lines As List(Of LineData)
        Private ReadOnly pri_default As LineData

        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_default As LineData)
            pri_sheet = prm_sheet : pri_lines = prm_lines : pri_default = prm_default
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return New Row(pri_sheet, pri_lines, index, index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index1 As Integer, ByVal index2 As Integer) As Row
            Get
                Return New Row(pri_sheet, pri_lines, index1, index2)
            End Get
        End Property

        Public ReadOnly Property [Default] As Row
            Get
                Return New Row(pri_sheet, New List(Of LineData) From {pri_default}, -1, -1)
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return pri_lines.Count
            End Get
            Set(ByVal value As Integer)
                pri_sheet.subSetLineCount(pri_lines, pri_default, value)
            End Set
        End Property

        Public Sub Add(ByVal row As Integer, ByVal count As Integer)
            pri_sheet.subInsertRows(pri_lines, pri_default, row, count)
        End Sub
    End Class

    ''' <summary>列の集まり</summary>
    Public Class Columns
        Private ReadOnly pri_sheet As SheetView

        Friend Sub New(ByVal prm_sheet As SheetView)
            pri_sheet = prm_sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return New Column(pri_sheet, pri_sheet.pri_cols, index, index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index1 As Integer, ByVal index2 As Integer) As Column
            Get
                Return New Column(pri_sheet, pri_sheet.pri_cols, index1, index2)
            End Get
        End Property

        Public ReadOnly Property [Default] As Column
            Get
                Return New Column(pri_sheet, New List(Of LineData) From {pri_sheet.pri_def_col}, -1, -1)
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return pri_sheet.ColumnCount
            End Get
            Set(ByVal value As Integer)
                pri_sheet.ColumnCount = value
            End Set
        End Property
    End Class

    ''' <summary>セル（またはセル範囲）。データ部か列ヘッダー部のどちらかを指す</summary>
    Public Class Cell
        Private ReadOnly pri_sheet As SheetView
        Private ReadOnly pri_lines As List(Of LineData)
        Private ReadOnly pri_is_data As Boolean
        Private ReadOnly pri_r1, pri_c1, pri_r2, pri_c2 As Integer

        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_is_data As Boolean,
                       ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            pri_sheet = prm_sheet : pri_lines = prm_lines : pri_is_data = prm_is_data
            pri_r1 = r1 : pri_c1 = c1 : pri_r2 = r2 : pri_c2 = c2
        End Sub

        Private Function fncFirst() As CellData
            Return SheetView.fncFindIn(pri_lines, pri_r1, pri_c1)
        End Function

        Private Sub subEach(ByVal prm_act As Action(Of Integer, Integer, CellData))
            For r As Integer = pri_r1 To pri_r2
                For c As Integer = pri_c1 To pri_c2
                    prm_act(r, c, SheetView.fncCellIn(pri_lines, r, c))
                Next
            Next
            pri_sheet.subRepaint()
        End Sub

        Public Property Value As Object
            Get
                '式のあるセルは計算した値（GetValue と同じ）
                If pri_is_data Then Return pri_sheet.GetValue(pri_r1, pri_c1)
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Nothing, d.Value)
            End Get
            Set(ByVal value As Object)
                subEach(Sub(r, c, d) subSetValue(r, c, d, value))
            End Set
        End Property

        Private Sub subSetValue(ByVal r As Integer, ByVal c As Integer, ByVal d As CellData, ByVal value As Object)
            If pri_is_data Then
                pri_sheet.Models.Data.SetValue(r, c, value)
            Else
                d.Value = value
            End If
        End Sub

        Public Property Text As String
            Get
                If pri_is_data Then Return pri_sheet.GetText(pri_r1, pri_c1)
                Return pri_sheet.fncHeaderText(pri_r1, pri_c1)
            End Get
            Set(ByVal value As String)
                subEach(Sub(r, c, d) subSetValue(r, c, d, If(pri_is_data, pri_sheet.fncParse(r, c, value), value)))
            End Set
        End Property

        Public Property Tag As Object
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Nothing, d.Tag)
            End Get
            Set(ByVal value As Object)
                subEach(Sub(r, c, d) d.Tag = value)
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return pri_sheet.fncGetLocked(pri_r1, pri_c1)
            End Get
            Set(ByVal value As Boolean)
                subEach(Sub(r, c, d) d.Locked = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Color.Empty, d.BackColor)
            End Get
            Set(ByVal value As Color)
                subEach(Sub(r, c, d) d.BackColor = value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Color.Empty, d.ForeColor)
            End Get
            Set(ByVal value As Color)
                subEach(Sub(r, c, d) d.ForeColor = value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Nothing, d.Font)
            End Get
            Set(ByVal value As Font)
                subEach(Sub(r, c, d) d.Font = value)
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                ' For a column-header cell this stub always gives Nothing, even after the setter
                ' below has stored a type, unlike the library's Cell, which returns the type
                ' assigned to that cell.
                Return If(pri_is_data, pri_sheet.GetCellType(pri_r1, pri_c1), Nothing)
            End Get
            Set(ByVal value As ICellType)
                subEach(Sub(r, c, d) d.CellType = value)
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, CellHorizontalAlignment.General, d.HAlign.GetValueOrDefault())
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                subEach(Sub(r, c, d) d.HAlign = value)
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, CellVerticalAlignment.General, d.VAlign.GetValueOrDefault())
            End Get
            Set(ByVal value As CellVerticalAlignment)
                subEach(Sub(r, c, d) d.VAlign = value)
            End Set
        End Property

        Public Property ColumnSpan As Integer
            Get
                Dim s As CellRange = If(pri_is_data, pri_sheet.GetSpanCell(pri_r1, pri_c1), pri_sheet.ColumnHeader.pri_spans.FirstOrDefault(Function(x) x.Row = pri_r1 AndAlso x.Column = pri_c1))
                Return If(s Is Nothing, 1, s.ColumnCount)
            End Get
            Set(ByVal value As Integer)
                If Not pri_is_data Then pri_sheet.AddColumnHeaderSpanCell(pri_r1, pri_c1, RowSpan, value) : Return
                pri_sheet.AddSpanCell(pri_r1, pri_c1, RowSpan, value)
            End Set
        End Property

        Public Property RowSpan As Integer
            Get
                Dim s As CellRange = If(pri_is_data, pri_sheet.GetSpanCell(pri_r1, pri_c1), pri_sheet.ColumnHeader.pri_spans.FirstOrDefault(Function(x) x.Row = pri_r1 AndAlso x.Column = pri_c1))
                Return If(s Is Nothing, 1, s.RowCount)
            End Get
            Set(ByVal value As Integer)
                If Not pri_is_data Then pri_sheet.AddColumnHeaderSpanCell(pri_r1, pri_c1, value, ColumnSpan) : Return
                pri_sheet.AddSpanCell(pri_r1, pri_c1, value, ColumnSpan)
            End Set
        End Property

        ''' <summary>計算式（SUM とセル参照。R1C1 の相対参照も可）</summary>
        Public Property Formula As String
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Nothing, d.Formula)
            End Get
            Set(ByVal value As String)
                subEach(Sub(r, c, d) d.Formula = value)
            End Set
        End Property

        ''' <summary>罫線（Nothing で消す）</summary>
        Public Property Border As ComplexBorder
            Get
                Dim d As CellData = fncFirst()
                Return If(d Is Nothing, Nothing, d.Border)
            End Get
            Set(ByVal value As ComplexBorder)
                subEach(Sub(r, c, d) d.Border = value)
            End Set
        End Property

        ''' <summary>値を消す（書式は残す）</summary>
        Public Sub ResetValue()
            subEach(Sub(r, c, d) subSetValue(r, c, d, Nothing))
        End Sub

        ''' <summary>範囲の参照文字列（A1 形式、例 "B13:G13"）</summary>
        Public Overrides Function ToString() As String
            Dim s As String = SheetView.fncA1(pri_r1, pri_c1)
            If pri_r1 <> pri_r2 OrElse pri_c1 <> pri_c2 Then s &= ":" & SheetView.fncA1(pri_r2, pri_c2)
            Return s
        End Function
    End Class

    ''' <summary>セルの集まり（Cells(r, c) / Cells(r1, c1, r2, c2)）</summary>
    Public Class Cells
        Private ReadOnly pri_sheet As SheetView
        Private ReadOnly pri_lines As List(Of LineData)
        Private ReadOnly pri_is_data As Boolean

        Friend Sub New(ByVal prm_sheet As SheetView, ByVal prm_lines As List(Of LineData), ByVal prm_is_data As Boolean)
            pri_sheet = prm_sheet : pri_lines = prm_lines : pri_is_data = prm_is_data
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return New Cell(pri_sheet, pri_lines, pri_is_data, row, column, row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Get
                Return New Cell(pri_sheet, pri_lines, pri_is_data, row, column, row2, column2)
            End Get
        End Property
    End Class

    ''' <summary>列ヘッダー（行数・行・セル・既定スタイル）</summary>
    Public Class ColumnHeader
        Private ReadOnly pri_sheet As SheetView
        Friend ReadOnly pri_rows As New List(Of LineData)
        Friend ReadOnly pri_def_row As New LineData With {.Size = 20}
        Friend ReadOnly pri_spans As New List(Of CellRange)

        Friend Sub New(ByVal prm_sheet As SheetView)
            pri_sheet = prm_sheet
            pri_rows.Add(pri_def_row.fncClone())
        End Sub

        Public ReadOnly Property DefaultStyle As New StyleInfo

        Public Property Visible As Boolean = True

        Public Property RowCount As Integer
            Get
                Return pri_rows.Count
            End Get
            Set(ByVal value As Integer)
                pri_sheet.subSetLineCount(pri_rows, pri_def_row, value)
            End Set
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(pri_sheet, pri_rows, pri_def_row)
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(pri_sheet, pri_rows, False)
            End Get
        End Property
    End Class

    ''' <summary>行ヘッダー（幅・既定スタイル）</summary>
    Public Class RowHeader
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public Property Width As Single = 36
    End Class

    ''' <summary>列フッター（既定スタイルのみ）</summary>
    Public Class ColumnFooter
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    ''' <summary>シートのモデル群（データモデル）</summary>
    Public Class SheetModels
        Friend Sub New(ByVal prm_data As DefaultSheetDataModel)
            Data = prm_data
        End Sub
        ''' <summary>
        ''' This stub exposes only the data model, while the library's sheet models also carry
        ''' separate style, span, selection and axis models.
        ''' </summary>
        Public ReadOnly Property Data As DefaultSheetDataModel
    End Class
End Namespace
