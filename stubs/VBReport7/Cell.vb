' Stand-in for the commercial Excel-template report library, over NPOI.
' A Cell is a range of the current page's sheet; its values, formats, borders, merges and drawings go
' straight into that sheet.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace AdvanceSoftware.VBReport7.Xls

    Public Class Cell
        Friend ReadOnly pri_rp As XlsReport
        Friend ReadOnly pri_r1, pri_c1, pri_r2, pri_c2 As Integer      '0 始まり。r1 &gt; r2 はどこも指さない

        Friend Sub New(ByVal prm_rp As XlsReport, ByVal prm_r1 As Integer, ByVal prm_c1 As Integer, ByVal prm_r2 As Integer, ByVal prm_c2 As Integer)
            pri_rp = prm_rp
            pri_r1 = prm_r1
            pri_c1 = prm_c1
            pri_r2 = prm_r2
            pri_c2 = prm_c2
        End Sub

        ''' <summary>範囲のセル（無ければ作る）。prm_part：T 上端行, B 下端行, R 右端列, 空は全部</summary>
        Friend Iterator Function fncCells(Optional ByVal prm_part As String = "") As IEnumerable(Of ICell)
            For r As Integer = If(prm_part = "B", pri_r2, pri_r1) To If(prm_part = "T", pri_r1, pri_r2)
                For c As Integer = If(prm_part = "R", pri_c2, pri_c1) To pri_c2
                    Yield pri_rp.fncCellAt(r, c)
                Next
            Next
        End Function

        ''' <summary>左上のセルの値。"'" で始まる文字列は "'" を除いた文字列、"=" で始まる文字列は式</summary>
        Public Property Value As Object
            Get
                If pri_r1 > pri_r2 Then Return ""
                Dim c As ICell = pri_rp.fncCellAt(pri_r1, pri_c1)
                Dim t As CellType = If(c.CellType = CellType.Formula, c.CachedFormulaResultType, c.CellType)
                Select Case t
                    Case CellType.Numeric : Return c.NumericCellValue
                    Case CellType.Boolean : Return c.BooleanCellValue
                    Case CellType.String : Return c.StringCellValue
                    Case Else : Return ""
                End Select
            End Get
            Set(ByVal value As Object)
                If pri_r1 > pri_r2 Then Exit Property
                Dim c As ICell = pri_rp.fncBlankCell(pri_rp.fncCellAt(pri_r1, pri_c1))
                If value Is Nothing OrElse IsDBNull(value) Then
                    Exit Property
                ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then
                    c.SetCellValue(CStr(value).Substring(1))
                ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
                    Func(CStr(value), Nothing)
                ElseIf TypeOf value Is Boolean Then
                    c.SetCellValue(CBool(value))
                ElseIf TypeOf value Is Date Then
                    c.SetCellValue(CDate(value))
                ElseIf TypeOf value Is String OrElse Not IsNumeric(value) Then
                    c.SetCellValue(value.ToString)
                Else
                    c.SetCellValue(CDbl(value))
                End If
            End Set
        End Property

        Public ReadOnly Property Attr As CellAttr
            Get
                Return New CellAttr(Me)
            End Get
        End Property

        Public ReadOnly Property Drawing As CellDrawing
            Get
                Return New CellDrawing(Me)
            End Get
        End Property

        ''' <summary>True：この行から改ページする</summary>
        Public WriteOnly Property Break As Boolean
            Set(ByVal value As Boolean)
                If pri_r1 < 1 OrElse pri_r1 > pri_r2 Then Exit Property
                If value Then
                    pri_rp.pri_sheet.SetRowBreak(pri_r1 - 1)
                Else
                    pri_rp.pri_sheet.RemoveRowBreak(pri_r1 - 1)
                End If
            End Set
        End Property

        Public Sub Clear(ByVal prm_mode As CellClearMode)
            For Each c As ICell In fncCells().ToArray()
                pri_rp.fncBlankCell(c)
            Next
        End Sub

        ''' <summary>列幅（文字数）</summary>
        Public WriteOnly Property ColWidth As Double
            Set(ByVal value As Double)
                For c As Integer = pri_c1 To pri_c2
                    pri_rp.pri_sheet.SetColumnWidth(c, CInt(Math.Min(255, Math.Max(0, value)) * 256))
                Next
            End Set
        End Property

        ''' <summary>行の高さ（ポイント）</summary>
        Public WriteOnly Property RowHeight As Double
            Set(ByVal value As Double)
                For r As Integer = pri_r1 To pri_r2
                    Dim row As IRow = If(pri_rp.pri_sheet.GetRow(r), pri_rp.pri_sheet.CreateRow(r))
                    row.HeightInPoints = CSng(value)
                Next
            End Set
        End Property

        ''' <summary>範囲の値・書式・結合を覚える</summary>
        Public Sub Copy()
            pri_rp.pri_clip = New List(Of KeyValuePair(Of Integer(), CellData))
            For Each c As ICell In fncCells().ToArray()
                pri_rp.pri_clip.Add(New KeyValuePair(Of Integer(), CellData)({c.RowIndex - pri_r1, c.ColumnIndex - pri_c1}, CellData.fncRead(c)))
            Next
            pri_rp.pri_clipMerge = New List(Of CellRangeAddress)
            For i As Integer = 0 To pri_rp.pri_sheet.NumMergedRegions - 1
                Dim m As CellRangeAddress = pri_rp.pri_sheet.GetMergedRegion(i)
                If m.FirstRow >= pri_r1 AndAlso m.LastRow <= pri_r2 AndAlso m.FirstColumn >= pri_c1 AndAlso m.LastColumn <= pri_c2 Then
                    pri_rp.pri_clipMerge.Add(New CellRangeAddress(m.FirstRow - pri_r1, m.LastRow - pri_r1, m.FirstColumn - pri_c1, m.LastColumn - pri_c1))
                End If
            Next
        End Sub

        ''' <summary>Copy した範囲をここ（左上）に貼る</summary>
        Public Sub Paste()
            If pri_rp.pri_clip Is Nothing Then pri_rp.subRaise(ErrorNo.NotStarted, "Copy がされていません。")
            For Each kv In pri_rp.pri_clip
                kv.Value.subWrite(pri_rp.fncCellAt(pri_r1 + kv.Key(0), pri_c1 + kv.Key(1)))
            Next
            For Each m As CellRangeAddress In pri_rp.pri_clipMerge
                Dim rng As New Cell(pri_rp, pri_r1 + m.FirstRow, pri_c1 + m.FirstColumn, pri_r1 + m.LastRow, pri_c1 + m.LastColumn)
                rng.Attr.MergeCells = True
            Next
        End Sub

        ''' <summary>式（先頭の "=" は有っても無くてもよい）。prm_objAns は計算済みの値として入れる</summary>
        Public Sub Func(ByVal prm_strFunc As String, ByVal prm_objAns As Object)
            If pri_r1 > pri_r2 Then Exit Sub
            Dim c As ICell = pri_rp.fncBlankCell(pri_rp.fncCellAt(pri_r1, pri_c1))
            Try
                c.SetCellFormula(prm_strFunc.TrimStart("="c))
            Catch ex As Exception
                pri_rp.subRaise(ErrorNo.FormulaError, ex.Message & "：" & prm_strFunc)
            End Try
            If prm_objAns Is Nothing Then
            ElseIf IsNumeric(prm_objAns) AndAlso Not TypeOf prm_objAns Is String Then
                c.SetCellValue(CDbl(prm_objAns))
            Else
                c.SetCellValue(prm_objAns.ToString)
            End If
        End Sub

    End Class

    Public Class CellAttr
        Private ReadOnly pri_cell As Cell

        Friend Sub New(ByVal prm_cell As Cell)
            pri_cell = prm_cell
        End Sub

        Private ReadOnly Property pri_rp As XlsReport
            Get
                Return pri_cell.pri_rp
            End Get
        End Property

        Public WriteOnly Property FontColor As xlColor
            Set(ByVal value As xlColor)
                Dim n As Short = pri_rp.fncColor(value)
                pri_rp.subFont(pri_cell.fncCells(), "C" & n, Sub(f) f.Color = If(n < 0, NPOI.HSSF.Util.HSSFColor.Automatic.Index, n))
            End Set
        End Property

        Public WriteOnly Property BackColor As xlColor
            Set(ByVal value As xlColor)
                Dim n As Short = pri_rp.fncColor(value)
                pri_rp.subStyle(pri_cell.fncCells(), "B" & n,
                    Sub(st)
                        st.FillPattern = If(n < 0, FillPattern.NoFill, FillPattern.SolidForeground)
                        If n >= 0 Then st.FillForegroundColor = n
                    End Sub)
            End Set
        End Property

        Public WriteOnly Property FontStyle As FontStyle
            Set(ByVal value As FontStyle)
                pri_rp.subFont(pri_cell.fncCells(), "S" & CInt(value), Sub(f) f.IsBold = (value = Global.AdvanceSoftware.VBReport7.FontStyle.Bold))
            End Set
        End Property

        Public WriteOnly Property FontName As String
            Set(ByVal value As String)
                pri_rp.subFont(pri_cell.fncCells(), "N" & value, Sub(f) f.FontName = value)
            End Set
        End Property

        Public WriteOnly Property FontPoint As Double
            Set(ByVal value As Double)
                pri_rp.subFont(pri_cell.fncCells(), "P" & value, Sub(f) f.FontHeight = Math.Round(value * 20))
            End Set
        End Property

        ''' <summary>表示形式（"G/標準" は標準）</summary>
        Public WriteOnly Property Format As String
            Set(ByVal value As String)
                Dim strFmt As String = If(value = "" OrElse value = "G/標準", "General", value)
                Dim n As Short = pri_rp.pri_sheet.Workbook.CreateDataFormat().GetFormat(strFmt)
                pri_rp.subStyle(pri_cell.fncCells(), "D" & n, Sub(st) st.DataFormat = n)
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As HorizontalAlignment
            Set(ByVal value As HorizontalAlignment)
                Dim a As NPOI.SS.UserModel.HorizontalAlignment = NPOI.SS.UserModel.HorizontalAlignment.Left
                If value = Global.AdvanceSoftware.VBReport7.HorizontalAlignment.Center Then a = NPOI.SS.UserModel.HorizontalAlignment.Center
                If value = Global.AdvanceSoftware.VBReport7.HorizontalAlignment.Right Then a = NPOI.SS.UserModel.HorizontalAlignment.Right
                pri_rp.subStyle(pri_cell.fncCells(), "H" & CInt(a), Sub(st) st.Alignment = a)
            End Set
        End Property

        Public WriteOnly Property ShrinkToFit As Boolean
            Set(ByVal value As Boolean)
                pri_rp.subStyle(pri_cell.fncCells(), "K" & value, Sub(st) st.ShrinkToFit = value)
            End Set
        End Property

        ''' <summary>True：範囲を結合する（重なる結合は外す）、False：範囲に掛かる結合を外す</summary>
        Public WriteOnly Property MergeCells As Boolean
            Set(ByVal value As Boolean)
                Dim c As Cell = pri_cell
                pri_rp.subEditMerges(Function(m) If(m.LastRow < c.pri_r1 OrElse m.FirstRow > c.pri_r2 OrElse m.LastColumn < c.pri_c1 OrElse m.FirstColumn > c.pri_c2, m, Nothing))
                If value AndAlso (c.pri_r1 < c.pri_r2 OrElse c.pri_c1 < c.pri_c2) Then
                    pri_rp.pri_sheet.AddMergedRegion(New CellRangeAddress(c.pri_r1, c.pri_r2, c.pri_c1, c.pri_c2))
                End If
            End Set
        End Property

        ''' <summary>範囲の上端の罫線</summary>
        Public Sub LineTop(ByVal prm_style As BorderStyle, ByVal prm_color As xlColor)
            Dim b As NPOI.SS.UserModel.BorderStyle = XlsReport.fncBorder(prm_style)
            Dim n As Short = fncLineColor(prm_color)
            pri_rp.subStyle(pri_cell.fncCells("T"), "LT" & CInt(b) & "," & n, Sub(st)
                    st.BorderTop = b
                    st.TopBorderColor = n
                End Sub)
        End Sub

        ''' <summary>範囲の下端の罫線</summary>
        Public Sub LineBottom(ByVal prm_style As BorderStyle, ByVal prm_color As xlColor)
            Dim b As NPOI.SS.UserModel.BorderStyle = XlsReport.fncBorder(prm_style)
            Dim n As Short = fncLineColor(prm_color)
            pri_rp.subStyle(pri_cell.fncCells("B"), "LB" & CInt(b) & "," & n, Sub(st)
                    st.BorderBottom = b
                    st.BottomBorderColor = n
                End Sub)
        End Sub

        ''' <summary>範囲の右端の罫線</summary>
        Public Sub LineRight(ByVal prm_style As BorderStyle, ByVal prm_color As xlColor)
            Dim b As NPOI.SS.UserModel.BorderStyle = XlsReport.fncBorder(prm_style)
            Dim n As Short = fncLineColor(prm_color)
            pri_rp.subStyle(pri_cell.fncCells("R"), "LR" & CInt(b) & "," & n, Sub(st)
                    st.BorderRight = b
                    st.RightBorderColor = n
                End Sub)
        End Sub

        Private Function fncLineColor(ByVal prm_color As xlColor) As Short
            Dim n As Short = pri_rp.fncColor(prm_color)
            Return If(n < 0, NPOI.HSSF.Util.HSSFColor.Automatic.Index, n)
        End Function

    End Class

    ''' <summary>
    ''' セル位置を起点にした図形（テキストボックス、画像）
    ''' </summary>
    Public Class CellDrawing
        Private Const pri_conPtPerMm As Double = 72 / 25.4
        Private ReadOnly pri_cell As Cell

        Public Property TextAlign As xlsTextAlign
        Public Property TextAnchor As xlsTextAnchor
        Public Property FontName As String
        Public Property FontPoint As Double
        Public Property LineStyle As xlsLineStyle

        Friend Sub New(ByVal prm_cell As Cell)
            pri_cell = prm_cell
            Init()
        End Sub

        ''' <summary>図形の設定を既定に戻す</summary>
        Public Sub Init()
            TextAlign = xlsTextAlign.xlText_Align_Left
            TextAnchor = xlsTextAnchor.xlText_Anchor_Top
            FontName = "ＭＳ Ｐゴシック"
            FontPoint = 11
            LineStyle = xlsLineStyle.xlLineStyle_SOLID
        End Sub

        ''' <summary>
        ''' テキストボックス：セルの左上から (x, y) mm の位置に幅 w、高さ h mm（prm_dbl3, prm_dbl4 は使わない）
        ''' </summary>
        Public Sub AddTextBox(ByVal prm_type As xlsShapeType, ByVal prm_strText As String, ByVal prm_x As Double, ByVal prm_y As Double, ByVal prm_dbl3 As Double, ByVal prm_dbl4 As Double, ByVal prm_w As Double, ByVal prm_h As Double)
            Dim rp As XlsReport = pri_cell.pri_rp
            If pri_cell.pri_r1 > pri_cell.pri_r2 Then Exit Sub
            Dim p1 As Integer() = fncWalk(True, pri_cell.pri_c1, prm_x * pri_conPtPerMm)
            Dim q1 As Integer() = fncWalk(False, pri_cell.pri_r1, prm_y * pri_conPtPerMm)
            Dim p2 As Integer() = fncWalk(True, pri_cell.pri_c1, (prm_x + prm_w) * pri_conPtPerMm)
            Dim q2 As Integer() = fncWalk(False, pri_cell.pri_r1, (prm_y + prm_h) * pri_conPtPerMm)
            Dim tb As HSSFTextbox = rp.fncPatriarch().CreateTextbox(New HSSFClientAnchor(p1(1), q1(1), p2(1), q2(1), p1(0), q1(0), p2(0), q2(0)))
            Dim rs As New HSSFRichTextString(prm_strText)
            rs.ApplyFont(rp.fncNewFont(FontName, Math.Round(FontPoint * 20)))
            tb.String = rs
            tb.HorizontalAlignment = If(TextAlign = xlsTextAlign.xlText_Align_Center, 2, 1)      '2 中央, 1 左
            tb.VerticalAlignment = If(TextAnchor = xlsTextAnchor.xlText_Anchor_Top, 1, 3)        '1 上, 3 下
            If LineStyle = xlsLineStyle.xlLineStyle_NONE Then tb.LineStyle = -1                   '-1 線なし
        End Sub

        ''' <summary>セル（prm_blnCol：列）から prm_dblPt ポイント進んだ位置 {番号, セル内の位置（列 1/1024, 行 1/256）}</summary>
        Private Function fncWalk(ByVal prm_blnCol As Boolean, ByVal prm_intStart As Integer, ByVal prm_dblPt As Double) As Integer()
            Dim sh As ISheet = pri_cell.pri_rp.pri_sheet
            Dim rest As Double = Math.Max(0, prm_dblPt)
            Dim i As Integer = prm_intStart
            Do
                Dim dblSize As Double
                If prm_blnCol Then
                    dblSize = sh.GetColumnWidth(i) / 256.0 * 5.25 + 3.75
                Else
                    dblSize = If(sh.GetRow(i) Is Nothing, sh.DefaultRowHeightInPoints, sh.GetRow(i).HeightInPoints)
                End If
                If rest < dblSize OrElse dblSize <= 0 Then
                    Return {i, CInt(Math.Min(1, If(dblSize <= 0, 0, rest / dblSize)) * If(prm_blnCol, 1023, 255))}
                End If
                rest -= dblSize
                i += 1
            Loop
        End Function

        ''' <summary>画像ファイルを範囲いっぱいに貼る（無いファイルは FileNotFoundException）</summary>
        Public Sub AddImage(ByVal prm_strPath As String)
            subAddPicture(File.ReadAllBytes(prm_strPath))
        End Sub

        Public Sub AddImage(ByVal prm_img As System.Drawing.Image)
            Using ms As New MemoryStream
                prm_img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                subAddPicture(ms.ToArray())
            End Using
        End Sub

        Private Sub subAddPicture(ByVal prm_bytes As Byte())
            Dim rp As XlsReport = pri_cell.pri_rp
            If pri_cell.pri_r1 > pri_cell.pri_r2 Then Exit Sub
            Dim data As Byte() = prm_bytes
            Dim kind As PictureType = PictureType.PNG
            If data.Length > 1 AndAlso data(0) = &HFF AndAlso data(1) = &HD8 Then
                kind = PictureType.JPEG
            ElseIf Not (data.Length > 3 AndAlso data(0) = &H89 AndAlso data(1) = &H50) Then
                ' Other formats (BMP, GIF, ...) are stored as PNG.
                Using src As New MemoryStream(data), img As System.Drawing.Image = System.Drawing.Image.FromStream(src), ms As New MemoryStream
                    img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    data = ms.ToArray()
                End Using
            End If
            Dim idx As Integer = rp.pri_sheet.Workbook.AddPicture(data, kind)
            rp.fncPatriarch().CreatePicture(New HSSFClientAnchor(0, 0, 0, 0, pri_cell.pri_c1, pri_cell.pri_r1, pri_cell.pri_c2 + 1, pri_cell.pri_r2 + 1), idx)
        End Sub

    End Class

End Namespace
