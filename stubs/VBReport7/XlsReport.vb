' Stand-in for the commercial Excel-template report library, over NPOI.
' A report opens the .xls template, copies one of its sheets for each page, fills it and keeps the
' filled book (without the template sheets) as its Document.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace AdvanceSoftware.VBReport7

    ''' <summary>
    ''' 出来上がったブック
    ''' </summary>
    Public Class Document
        Friend ReadOnly Book As HSSFWorkbook
        Friend ReadOnly TempPath As String

        Friend Sub New(ByVal prm_book As HSSFWorkbook, ByVal prm_strTempPath As String)
            Book = prm_book
            TempPath = prm_strTempPath
        End Sub

        ''' <summary>.xls（BIFF8）として保存する</summary>
        Friend Sub subSave(ByVal prm_strPath As String)
            Book.ForceFormulaRecalculation = True
            Using fs As New FileStream(prm_strPath, FileMode.Create, FileAccess.Write)
                Book.Write(fs)
            End Using
        End Sub
    End Class

End Namespace

Namespace AdvanceSoftware.VBReport7.Xls

    Public Class XlsReport

        Public Event [Error] As ReportErrorEventHandler

        Public Property FileName As String = ""
        Public Property TemporaryPath As String = ""
        Public Property ExcelMode As Boolean
        Public Property ScaleMode As xlScaleMode

        Private ReadOnly pri_report As XlsReport_Report
        Private ReadOnly pri_page As Page
        Private pri_errNo As ErrorNo
        Private pri_errMsg As String = ""
        Private pri_doc As Document

        Friend pri_book As HSSFWorkbook
        Friend pri_sheet As ISheet                                          '現在のページのシート
        Private pri_tpl As New Dictionary(Of String, Integer)               'テンプレートシート名→位置
        Private pri_names As New Dictionary(Of String, Integer())           '現在のページの差し込み名→（行, 列）
        Private pri_styles As New Dictionary(Of String, ICellStyle)
        Private pri_fonts As New Dictionary(Of String, IFont)
        Private pri_draw As New Dictionary(Of ISheet, HSSFPatriarch)
        Friend pri_clip As List(Of KeyValuePair(Of Integer(), CellData))   'Copy の内容（相対行, 相対列）
        Friend pri_clipMerge As List(Of CellRangeAddress)
        Private pri_rowClip As Dictionary(Of Integer, CellData)
        Private pri_rowHeight As Short
        Private pri_colClip As Dictionary(Of Integer, CellData)
        Private pri_colWidth As Integer

        Public Sub New()
            pri_report = New XlsReport_Report(Me)
            pri_page = New Page(Me)
        End Sub

        Public ReadOnly Property Report As XlsReport_Report
            Get
                Return pri_report
            End Get
        End Property

        Public ReadOnly Property Page As Page
            Get
                Return pri_page
            End Get
        End Property

        Public ReadOnly Property ErrorNo As ErrorNo
            Get
                Return pri_errNo
            End Get
        End Property

        Public ReadOnly Property ErrorMessage As String
            Get
                Return pri_errMsg
            End Get
        End Property

        ''' <summary>Report.End の後の出来上がったブック</summary>
        Public ReadOnly Property Document As Document
            Get
                Return pri_doc
            End Get
        End Property

        ''' <summary>セル範囲（0 始まりの列, 行）</summary>
        Public Function Pos(ByVal prm_col As Integer, ByVal prm_row As Integer, ByVal prm_col2 As Integer, ByVal prm_row2 As Integer) As Cell
            fncSheet()
            Return New Cell(Me, Math.Min(prm_row, prm_row2), Math.Min(prm_col, prm_col2), Math.Max(prm_row, prm_row2), Math.Max(prm_col, prm_col2))
        End Function

        Public Function Pos(ByVal prm_col As Integer, ByVal prm_row As Integer) As Cell
            Return Pos(prm_col, prm_row, prm_col, prm_row)
        End Function

        ''' <summary>
        ''' テンプレートに書かれた差し込み名（"**名前"）のセル。無ければどこにも書かないセル
        ''' （値を書いた後も、同じページでは同じ名前が同じセルを指す）
        ''' </summary>
        Public Function Cell(ByVal prm_strName As String) As Cell
            If pri_names.ContainsKey(prm_strName) Then Return New Cell(Me, pri_names(prm_strName)(0), pri_names(prm_strName)(1), pri_names(prm_strName)(0), pri_names(prm_strName)(1))
            For Each row As IRow In fncSheet()
                For Each c As ICell In row
                    If c.CellType = CellType.String AndAlso c.StringCellValue = prm_strName Then
                        pri_names(prm_strName) = {c.RowIndex, c.ColumnIndex}
                        Return New Cell(Me, c.RowIndex, c.ColumnIndex, c.RowIndex, c.ColumnIndex)
                    End If
                Next
            Next
            Return New Cell(Me, -1, -1, -2, -2)
        End Function

        Public Sub RowCopy(ByVal prm_row As Integer)
            Dim row As IRow = fncSheet().GetRow(prm_row)
            pri_rowClip = New Dictionary(Of Integer, CellData)
            pri_rowHeight = -1
            If row IsNot Nothing Then
                pri_rowHeight = row.Height
                For Each c As ICell In row
                    pri_rowClip(c.ColumnIndex) = CellData.fncRead(c)
                Next
            End If
        End Sub

        ''' <summary>RowCopy した行を prm_row の位置に挿入する（以降の行は下へずれる）</summary>
        Public Sub RowInsertCopied(ByVal prm_row As Integer)
            pri_names.Clear()      'セルがずれるので差し込み名は探し直す
            Dim sh As ISheet = fncSheet()
            If pri_rowClip Is Nothing Then subRaise(ErrorNo.NotStarted, "RowCopy がされていません。")
            If prm_row <= sh.LastRowNum Then sh.ShiftRows(prm_row, sh.LastRowNum, 1, True, False)
            Dim row As IRow = sh.CreateRow(prm_row)
            If pri_rowHeight >= 0 Then row.Height = pri_rowHeight
            For Each kv In pri_rowClip
                kv.Value.subWrite(row.CreateCell(kv.Key))
            Next
        End Sub

        Public Sub RowDelete(ByVal prm_row As Integer, ByVal prm_row2 As Integer)
            pri_names.Clear()      'セルがずれるので差し込み名は探し直す
            Dim sh As ISheet = fncSheet()
            subEditMerges(Function(m) If(m.LastRow < prm_row OrElse m.FirstRow > prm_row2, m, Nothing))
            For r As Integer = prm_row To prm_row2
                If sh.GetRow(r) IsNot Nothing Then sh.RemoveRow(sh.GetRow(r))
            Next
            If prm_row2 < sh.LastRowNum Then sh.ShiftRows(prm_row2 + 1, sh.LastRowNum, prm_row - prm_row2 - 1, True, False)
        End Sub

        Public Sub ColumnCopy(ByVal prm_col As Integer)
            Dim sh As ISheet = fncSheet()
            pri_colClip = New Dictionary(Of Integer, CellData)
            pri_colWidth = sh.GetColumnWidth(prm_col)
            For Each row As IRow In sh
                If row.GetCell(prm_col) IsNot Nothing Then pri_colClip(row.RowNum) = CellData.fncRead(row.GetCell(prm_col))
            Next
        End Sub

        ''' <summary>ColumnCopy した列を prm_col の位置に挿入する（以降の列は右へずれる）</summary>
        Public Sub ColumnInsertCopied(ByVal prm_col As Integer)
            pri_names.Clear()      'セルがずれるので差し込み名は探し直す
            Dim sh As ISheet = fncSheet()
            If pri_colClip Is Nothing Then subRaise(ErrorNo.NotStarted, "ColumnCopy がされていません。")
            Dim intMax As Integer = fncMoveColumns(prm_col, 1)
            For c As Integer = intMax + 1 To prm_col + 1 Step -1
                sh.SetColumnWidth(c, sh.GetColumnWidth(c - 1))
            Next
            sh.SetColumnWidth(prm_col, pri_colWidth)
            subEditMerges(Function(m) If(m.LastColumn < prm_col, m, New CellRangeAddress(m.FirstRow, m.LastRow, If(m.FirstColumn >= prm_col, m.FirstColumn + 1, m.FirstColumn), m.LastColumn + 1)))
            For Each kv In pri_colClip
                kv.Value.subWrite(fncCellAt(kv.Key, prm_col))
            Next
        End Sub

        Public Sub ColumnDelete(ByVal prm_col As Integer, ByVal prm_col2 As Integer)
            pri_names.Clear()      'セルがずれるので差し込み名は探し直す
            Dim sh As ISheet = fncSheet()
            Dim n As Integer = prm_col2 - prm_col + 1
            subEditMerges(Function(m) If(m.LastColumn < prm_col, m, If(m.FirstColumn > prm_col2, New CellRangeAddress(m.FirstRow, m.LastRow, m.FirstColumn - n, m.LastColumn - n), Nothing)))
            Dim intMax As Integer = fncMoveColumns(prm_col2 + 1, -n)
            For c As Integer = prm_col To intMax - n
                sh.SetColumnWidth(c, sh.GetColumnWidth(c + n))
            Next
        End Sub

        ''' <summary>
        ''' prm_from 列から右の全セルを prm_n 列ずらす（負は左へ。上書きされる列は消える）。元の最大列を返す
        ''' </summary>
        Private Function fncMoveColumns(ByVal prm_from As Integer, ByVal prm_n As Integer) As Integer
            Dim intMax As Integer = prm_from
            For Each row As IRow In fncSheet()
                Dim last As Integer = row.LastCellNum - 1
                intMax = Math.Max(intMax, last)
                For c As Integer = prm_from + prm_n To prm_from - 1
                    If row.GetCell(c) IsNot Nothing Then row.RemoveCell(row.GetCell(c))
                Next
                For i As Integer = 0 To last - prm_from
                    Dim c As Integer = If(prm_n > 0, last - i, prm_from + i)
                    Dim src As ICell = row.GetCell(c)
                    If src IsNot Nothing Then
                        CellData.fncRead(src).subWrite(fncCellAt(row.RowNum, c + prm_n))
                        row.RemoveCell(src)
                    End If
                Next
            Next
            Return intMax
        End Function

        ''' <summary>セル結合を作り直す（関数が Nothing を返した結合は外す）</summary>
        Friend Sub subEditMerges(ByVal prm_fnc As Func(Of CellRangeAddress, CellRangeAddress))
            Dim sh As ISheet = fncSheet()
            Dim lst As New List(Of CellRangeAddress)
            For i As Integer = sh.NumMergedRegions - 1 To 0 Step -1
                Dim m As CellRangeAddress = prm_fnc(sh.GetMergedRegion(i))
                If m IsNot Nothing Then lst.Add(m)
                sh.RemoveMergedRegion(i)
            Next
            For Each m As CellRangeAddress In lst
                sh.AddMergedRegion(m)
            Next
        End Sub

        ''' <summary>エラーを Error イベントで知らせ、処理を止める</summary>
        Friend Sub subRaise(ByVal prm_no As ErrorNo, ByVal prm_strMsg As String)
            pri_errNo = prm_no
            pri_errMsg = prm_strMsg
            RaiseEvent [Error](Me, New ReportErrorEventArgs())
            Throw New InvalidOperationException(prm_strMsg)
        End Sub

        Friend Function fncSheet() As ISheet
            If pri_sheet Is Nothing Then subRaise(ErrorNo.NotStarted, "ページが開始されていません。")
            Return pri_sheet
        End Function

        Friend Function fncCellAt(ByVal prm_row As Integer, ByVal prm_col As Integer) As ICell
            Dim row As IRow = If(pri_sheet.GetRow(prm_row), pri_sheet.CreateRow(prm_row))
            Return If(row.GetCell(prm_col), row.CreateCell(prm_col))
        End Function

        ''' <summary>値を消したセル（書式は残す）</summary>
        Friend Function fncBlankCell(ByVal prm_cell As ICell) As ICell
            Dim st As ICellStyle = prm_cell.CellStyle
            Dim row As IRow = prm_cell.Row
            Dim col As Integer = prm_cell.ColumnIndex
            row.RemoveCell(prm_cell)
            Dim c As ICell = row.CreateCell(col)
            c.CellStyle = st
            Return c
        End Function

        ''' <summary>
        ''' セルの書式を変える。同じ元書式・同じ変更は同じ書式を使い回す（.xls の書式数の上限のため）
        ''' </summary>
        Friend Sub subStyle(ByVal prm_cells As IEnumerable(Of ICell), ByVal prm_strKey As String, ByVal prm_act As Action(Of ICellStyle))
            For Each c As ICell In prm_cells
                Dim strKey As String = c.CellStyle.Index & "|" & prm_strKey
                Dim st As ICellStyle = Nothing
                If Not pri_styles.TryGetValue(strKey, st) Then
                    st = pri_book.CreateCellStyle()
                    st.CloneStyleFrom(c.CellStyle)
                    prm_act(st)
                    pri_styles(strKey) = st
                End If
                c.CellStyle = st
            Next
        End Sub

        ''' <summary>セルのフォントを変える</summary>
        Friend Sub subFont(ByVal prm_cells As IEnumerable(Of ICell), ByVal prm_strKey As String, ByVal prm_act As Action(Of IFont))
            subStyle(prm_cells, "F" & prm_strKey,
                Sub(st)
                    Dim f0 As IFont = st.GetFont(pri_book)
                    Dim strKey As String = f0.Index & "|" & prm_strKey
                    Dim f As IFont = Nothing
                    If Not pri_fonts.TryGetValue(strKey, f) Then
                        f = fncNewFont(f0.FontName, f0.FontHeight)
                        f.IsBold = f0.IsBold
                        f.IsItalic = f0.IsItalic
                        f.Color = f0.Color
                        f.Underline = f0.Underline
                        f.IsStrikeout = f0.IsStrikeout
                        f.TypeOffset = f0.TypeOffset
                        prm_act(f)
                        pri_fonts(strKey) = f
                    End If
                    st.SetFont(f)
                End Sub)
        End Sub

        Friend Function fncNewFont(ByVal prm_strName As String, ByVal prm_dblHeight As Double) As IFont
            Dim f As IFont = pri_book.CreateFont()
            f.FontName = prm_strName
            f.FontHeight = prm_dblHeight
            Return f
        End Function

        ''' <summary>xlColor をパレット番号にする（-1 はテンプレートのまま／自動）</summary>
        Friend Function fncColor(ByVal prm_color As xlColor) As Short
            Dim v As Integer = CInt(prm_color)
            If (v And &H7F000000) = &H70000000 Then
                Return If((v And &HFFFF) = 0, CShort(-1), CShort(v And &HFFFF))
            End If
            Return pri_book.GetCustomPalette().FindSimilarColor(CByte(v And &HFF), CByte((v >> 8) And &HFF), CByte((v >> 16) And &HFF)).Indexed
        End Function

        Friend Shared Function fncBorder(ByVal prm_style As BorderStyle) As NPOI.SS.UserModel.BorderStyle
            ' clsEnum.e_BorderStyle を渡す帳票もある（Excel の線種番号：1 実線, 4 一点鎖線, 9 二重線, -4138 中線）
            Select Case CInt(prm_style)
                Case 1 : Return NPOI.SS.UserModel.BorderStyle.Thin
                Case 4 : Return NPOI.SS.UserModel.BorderStyle.DashDot
                Case 9 : Return NPOI.SS.UserModel.BorderStyle.Double
                Case -4138 : Return NPOI.SS.UserModel.BorderStyle.Medium
            End Select
            Select Case (CInt(prm_style) >> 24) And &HFF
                Case 0 : Return NPOI.SS.UserModel.BorderStyle.None
                Case 1 : Return NPOI.SS.UserModel.BorderStyle.Thin
                Case 2 : Return NPOI.SS.UserModel.BorderStyle.Medium
                Case 3 : Return NPOI.SS.UserModel.BorderStyle.Dashed
                Case 4 : Return NPOI.SS.UserModel.BorderStyle.Dotted
                Case 5 : Return NPOI.SS.UserModel.BorderStyle.Thick
                Case 6 : Return NPOI.SS.UserModel.BorderStyle.Double
                Case Else : Return NPOI.SS.UserModel.BorderStyle.Hair
            End Select
        End Function

        Friend Function fncPatriarch() As HSSFPatriarch
            Dim p As HSSFPatriarch = Nothing
            If Not pri_draw.TryGetValue(pri_sheet, p) Then
                p = CType(pri_sheet.CreateDrawingPatriarch(), HSSFPatriarch)
                pri_draw(pri_sheet) = p
            End If
            Return p
        End Function

        ''' <summary>テンプレートを開く（Report.File）</summary>
        Friend Sub subOpen()
            pri_doc = Nothing
            pri_sheet = Nothing
            pri_tpl.Clear()
            pri_styles.Clear()
            pri_fonts.Clear()
            pri_draw.Clear()
            If Not File.Exists(FileName) Then subRaise(ErrorNo.FileNotFound, "テンプレートファイルがありません：" & FileName)
            Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                pri_book = New HSSFWorkbook(fs)
            End Using
            ' Template sheets get internal names, so page names never clash with them.
            For i As Integer = 0 To pri_book.NumberOfSheets - 1
                pri_tpl(pri_book.GetSheetName(i)) = i
                pri_book.SetSheetName(i, "#T" & i)
            Next
        End Sub

        ''' <summary>テンプレートのシートを写して新しいページにする（Page.Start）</summary>
        Friend Sub subNewPage(ByVal prm_strSheet As String)
            If pri_book Is Nothing Then subRaise(ErrorNo.NotStarted, "レポートが開始されていません。")
            If Not pri_tpl.ContainsKey(prm_strSheet) Then subRaise(ErrorNo.SheetNotFound, "シートがありません：" & prm_strSheet)
            pri_sheet = pri_book.CloneSheet(pri_tpl(prm_strSheet))
            pri_names.Clear()
            subSetName(prm_strSheet)
        End Sub

        ''' <summary>現在のページのシート名を付ける（同名があれば (2), (3) … を付ける）</summary>
        Friend Sub subSetName(ByVal prm_strName As String)
            Dim strBase As String = prm_strName
            For Each ch As Char In "[]:*?/\"
                strBase = strBase.Replace(ch, "_"c)
            Next
            If strBase.Length > 31 Then strBase = strBase.Substring(0, 31)
            Dim strName As String = strBase
            Dim n As Integer = 1
            Dim idx As Integer = pri_book.GetSheetIndex(pri_sheet)
            While pri_book.GetSheetIndex(strName) >= 0 AndAlso pri_book.GetSheetIndex(strName) <> idx
                n += 1
                strName = Left(strBase, 31 - 4 - n.ToString.Length) & " (" & n & ")"
            End While
            pri_book.SetSheetName(idx, strName)
        End Sub

        ''' <summary>ページ終了：埋まらなかった差し込み名（"**"）を消す</summary>
        Friend Sub subEndPage()
            For Each row As IRow In fncSheet()
                For Each c As ICell In row.Cells.ToArray()
                    If c.CellType = CellType.String AndAlso c.StringCellValue.StartsWith("**") Then fncBlankCell(c)
                Next
            Next
        End Sub

        ''' <summary>レポート終了：テンプレートのシートを外して Document にする</summary>
        Friend Sub subClose()
            If pri_book Is Nothing Then subRaise(ErrorNo.NotStarted, "レポートが開始されていません。")
            If pri_book.NumberOfSheets > pri_tpl.Count Then
                For i As Integer = pri_tpl.Count - 1 To 0 Step -1
                    pri_book.RemoveSheetAt(i)
                Next
            End If
            For i As Integer = 0 To pri_book.NumberOfSheets - 1
                pri_book.GetSheetAt(i).IsSelected = (i = 0)
            Next
            pri_book.SetActiveSheet(0)
            pri_doc = New Document(pri_book, TemporaryPath)
            pri_book = Nothing
            pri_sheet = Nothing
        End Sub

    End Class

    Public Class XlsReport_Report
        Private ReadOnly pri_rp As XlsReport

        Friend Sub New(ByVal prm_rp As XlsReport)
            pri_rp = prm_rp
        End Sub

        ''' <summary>レポート開始：前の Document を捨てる</summary>
        Public Sub Start()
            pri_rp.pri_book = Nothing
            pri_rp.pri_sheet = Nothing
        End Sub

        ''' <summary>テンプレート（FileName）を開く</summary>
        Public Sub File()
            pri_rp.subOpen()
        End Sub

        Public Sub [End]()
            pri_rp.subClose()
        End Sub
    End Class

    Public Class Page
        Private ReadOnly pri_rp As XlsReport
        Private ReadOnly pri_attr As PageAttr

        Friend Sub New(ByVal prm_rp As XlsReport)
            pri_rp = prm_rp
            pri_attr = New PageAttr(prm_rp)
        End Sub

        ''' <summary>テンプレートのシート prm_strSheet を写して新しいページを始める（prm_strRange は使わない）</summary>
        Public Sub Start(ByVal prm_strSheet As String, ByVal prm_strRange As String)
            pri_rp.subNewPage(prm_strSheet)
        End Sub

        Public WriteOnly Property Name As String
            Set(ByVal value As String)
                pri_rp.fncSheet()
                pri_rp.subSetName(value)
            End Set
        End Property

        Public ReadOnly Property Attr As PageAttr
            Get
                Return pri_attr
            End Get
        End Property

        Public Sub [End]()
            pri_rp.subEndPage()
        End Sub
    End Class

    Public Class PageAttr
        Private ReadOnly pri_rp As XlsReport

        Friend Sub New(ByVal prm_rp As XlsReport)
            pri_rp = prm_rp
        End Sub

        ''' <summary>用紙：拡大率（10～400%、ページに合わせる指定のシートはそのまま）と用紙の種類</summary>
        Public Sub Size(ByVal prm_orient As PageOrientation, ByVal prm_intScale As Integer, ByVal prm_paper As System.Drawing.Printing.PaperKind)
            Dim sh As ISheet = pri_rp.fncSheet()
            If prm_intScale >= 10 AndAlso prm_intScale <= 400 AndAlso Not sh.FitToPage Then sh.PrintSetup.Scale = CShort(prm_intScale)
            If prm_paper > 0 AndAlso prm_paper < 256 Then sh.PrintSetup.PaperSize = CShort(prm_paper)
        End Sub
    End Class

    ''' <summary>セルの値と書式の写し</summary>
    Friend Class CellData
        Private pri_type As CellType
        Private pri_value As Object
        Private pri_style As ICellStyle

        Friend Shared Function fncRead(ByVal prm_cell As ICell) As CellData
            Dim d As New CellData With {.pri_type = prm_cell.CellType, .pri_style = prm_cell.CellStyle}
            Select Case d.pri_type
                Case CellType.String : d.pri_value = prm_cell.StringCellValue
                Case CellType.Numeric : d.pri_value = prm_cell.NumericCellValue
                Case CellType.Boolean : d.pri_value = prm_cell.BooleanCellValue
                Case CellType.Formula : d.pri_value = prm_cell.CellFormula
                Case CellType.Error : d.pri_value = prm_cell.ErrorCellValue
            End Select
            Return d
        End Function

        Friend Sub subWrite(ByVal prm_cell As ICell)
            Dim c As ICell = prm_cell
            If c.CellType <> CellType.Blank Then
                Dim row As IRow = c.Row
                row.RemoveCell(c)
                c = row.CreateCell(prm_cell.ColumnIndex)
            End If
            Select Case pri_type
                Case CellType.String : c.SetCellValue(CStr(pri_value))
                Case CellType.Numeric : c.SetCellValue(CDbl(pri_value))
                Case CellType.Boolean : c.SetCellValue(CBool(pri_value))
                Case CellType.Formula : c.SetCellFormula(CStr(pri_value))
                Case CellType.Error : c.SetCellErrorValue(CByte(pri_value))
            End Select
            c.CellStyle = pri_style
        End Sub
    End Class

End Namespace
