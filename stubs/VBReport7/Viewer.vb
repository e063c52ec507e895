' Stand-in for the commercial Excel-template report library, over NPOI.
' The viewer shows a Document's sheets as grids with their pictures, "prints" it and saves it as .xls. A printer is a
' device: printing writes the book to a file in the report's temporary folder.
Imports System.IO
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace AdvanceSoftware.VBReport7

    Public Class ViewerControl
        Inherits UserControl

        Private pri_doc As Document
        Private pri_strPrinter As String = ""
        Private pri_blnPrinted As Boolean
        Private pri_blnSaved As Boolean
        Private ReadOnly pri_tab As New TabControl With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(pri_tab)
        End Sub

        Public WriteOnly Property Document As Document
            Set(ByVal value As Document)
                pri_doc = value
                If IsHandleCreated Then subShow()
            End Set
        End Property

        Public ReadOnly Property IsPrinted As Boolean
            Get
                Return pri_blnPrinted
            End Get
        End Property

        Public ReadOnly Property IsSaved As Boolean
            Get
                Return pri_blnSaved
            End Get
        End Property

        ''' <summary>出力先プリンタ（prm_blnDialog は使わない）</summary>
        Public Sub SetPrinter(ByVal prm_blnDialog As Boolean, ByVal prm_strPrinter As String)
            pri_strPrinter = If(prm_strPrinter, "")
        End Sub

        ''' <summary>印刷：ブックを一時フォルダの Print_&lt;プリンタ&gt;_&lt;日時&gt;.xls に書く</summary>
        Public Function PrintOut() As ErrorNo
            ' No printer is used in this stub: the book is only written to a .xls file, whereas
            ' the real viewer's PrintOut sends the report to a printer.
            pri_blnPrinted = False
            If pri_doc Is Nothing Then Return ErrorNo.NotStarted
            Dim strDir As String = pri_doc.TempPath
            If String.IsNullOrEmpty(strDir) OrElse Not Directory.Exists(strDir) Then strDir = Path.GetTempPath()
            Dim strName As String = "Print_" & pri_strPrinter & "_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".xls"
            For Each ch As Char In "\/:*?""<>|"
                strName = strName.Replace(ch, "_"c)
            Next
            pri_doc.subSave(Path.Combine(strDir, strName))
            pri_blnPrinted = True
            Return ErrorNo.NoError
        End Function

        Public Function SaveAs(ByVal prm_strPath As String, ByVal prm_version As xlsVersion) As ErrorNo
            pri_blnSaved = False
            If pri_doc Is Nothing Then Return ErrorNo.NotStarted
            pri_doc.subSave(prm_strPath)
            pri_blnSaved = True
            Return ErrorNo.NoError
        End Function

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            subShow()
        End Sub

        ''' <summary>シートごとのタブに、セルの表示文字列を表で出す</summary>
        Private Sub subShow()
            ' This stub shows only each cell's formatted text and the sheet's pictures, without
            ' fonts, borders, merges or page layout, where the real viewer previews the pages as
            ' they would print.
            pri_tab.TabPages.Clear()
            If pri_doc Is Nothing Then Exit Sub
            Dim fmt As New DataFormatter()
            Dim ev As New HSSFFormulaEvaluator(pri_doc.Book)
            For i As Integer = 0 To pri_doc.Book.NumberOfSheets - 1
                Dim sh As ISheet = pri_doc.Book.GetSheetAt(i)
                Dim grd As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersWidth = 50}
                Dim intCols As Integer = 0
                For Each row As IRow In sh
                    intCols = Math.Max(intCols, row.LastCellNum)
                Next
                'シートの画像（グラフなど）：表はその範囲まで広げ、表の上にアンカーのセル範囲いっぱいに描く
                Dim pics As New List(Of KeyValuePair(Of IClientAnchor, System.Drawing.Image))
                Dim pat As HSSFPatriarch = TryCast(sh.DrawingPatriarch, HSSFPatriarch)
                If pat IsNot Nothing Then
                    For Each pic As HSSFPicture In pat.Children.OfType(Of HSSFPicture)()
                        pics.Add(New KeyValuePair(Of IClientAnchor, System.Drawing.Image)(pic.ClientAnchor, System.Drawing.Image.FromStream(New MemoryStream(pic.PictureData.Data))))
                        intCols = Math.Max(intCols, pic.ClientAnchor.Col2 + 1)
                    Next
                End If
                Dim intRows As Integer = pics.Select(Function(kv) kv.Key.Row2).Concat({sh.LastRowNum}).Max()
                For c As Integer = 0 To intCols - 1
                    Dim col As New DataGridViewTextBoxColumn With {.HeaderText = NPOI.SS.Util.CellReference.ConvertNumToColString(c), .SortMode = DataGridViewColumnSortMode.NotSortable}
                    col.Width = Math.Max(20, CInt(sh.GetColumnWidth(c) / 256.0 * 8))
                    grd.Columns.Add(col)
                Next
                For r As Integer = 0 To If(intCols = 0, -1, intRows)
                    Dim vals(intCols - 1) As Object
                    Dim row As IRow = sh.GetRow(r)
                    If row IsNot Nothing Then
                        For Each c As ICell In row
                            Try
                                vals(c.ColumnIndex) = fmt.FormatCellValue(c, ev)
                            Catch ex As Exception
                                vals(c.ColumnIndex) = fmt.FormatCellValue(c)
                            End Try
                        Next
                    End If
                    grd.Rows(grd.Rows.Add(vals)).HeaderCell.Value = (r + 1).ToString
                Next
                AddHandler grd.Paint, Sub(sender, e)
                                          '見出しの上には描かない
                                          e.Graphics.SetClip(System.Drawing.Rectangle.FromLTRB(grd.RowHeadersWidth, grd.ColumnHeadersHeight, grd.ClientSize.Width, grd.ClientSize.Height))
                                          For Each kv In pics
                                              e.Graphics.DrawImage(kv.Value, System.Drawing.Rectangle.FromLTRB(fncCellX(grd, kv.Key.Col1), fncCellY(grd, kv.Key.Row1), fncCellX(grd, kv.Key.Col2), fncCellY(grd, kv.Key.Row2)))
                                          Next
                                      End Sub
                Dim page As New TabPage(sh.SheetName)
                page.Controls.Add(grd)
                pri_tab.TabPages.Add(page)
            Next
        End Sub

        ''' <summary>表の列 prm_intCol の左端（画面上の x）：見えている最初の列の位置から列幅を足し引きする</summary>
        Private Shared Function fncCellX(ByVal prm_grd As DataGridView, ByVal prm_intCol As Integer) As Integer
            Dim intFirst As Integer = Enumerable.Range(0, prm_grd.Columns.Count).FirstOrDefault(Function(c) prm_grd.GetColumnDisplayRectangle(c, False).Width > 0)
            Dim fncSum = Function(a As Integer, b As Integer) prm_grd.Columns.Cast(Of DataGridViewColumn)().Skip(a).Take(Math.Max(0, b - a)).Sum(Function(c) c.Width)
            Return prm_grd.GetColumnDisplayRectangle(intFirst, False).X + fncSum(intFirst, prm_intCol) - fncSum(prm_intCol, intFirst)
        End Function

        ''' <summary>表の行 prm_intRow の上端（画面上の y）：見えている最初の行の位置から行の高さを足し引きする</summary>
        Private Shared Function fncCellY(ByVal prm_grd As DataGridView, ByVal prm_intRow As Integer) As Integer
            Dim intFirst As Integer = Enumerable.Range(0, prm_grd.Rows.Count).FirstOrDefault(Function(r) prm_grd.GetRowDisplayRectangle(r, False).Height > 0)
            Dim fncSum = Function(a As Integer, b As Integer) prm_grd.Rows.Cast(Of DataGridViewRow)().Skip(a).Take(Math.Max(0, b - a)).Sum(Function(r) r.Height)
            Return prm_grd.GetRowDisplayRectangle(intFirst, False).Y + fncSum(intFirst, prm_intRow) - fncSum(prm_intRow, intFirst)
        End Function

    End Class

    ''' <summary>
    ''' Excel：このマシンに Excel が入っているか（Windows の App Paths に excel.exe があるか）
    ''' </summary>
    Public Class ExcelApplication
        Implements IDisposable

        Private pri_key As Microsoft.Win32.RegistryKey

        Public Sub New()
            Try
                pri_key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\excel.exe")
            Catch ex As Exception
                pri_key = Nothing
            End Try
        End Sub

        Public ReadOnly Property IsValid As Boolean
            Get
                Return pri_key IsNot Nothing
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If pri_key IsNot Nothing Then pri_key.Close()
            pri_key = Nothing
        End Sub

    End Class

End Namespace
