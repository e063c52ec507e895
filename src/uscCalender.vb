' A month calendar user control that shows one date per cell in a seven-column week grid hosted by
' spdList. subSetInit sizes the grid and adds the weekday columns. subYmChanged then fills the
' cells from clsDate's calendar table and records each cell's date, position and colour in
' pri_CellInfo, which every later lookup by date or by cell depends on. subSetComment and
' subSetCommentOnly rewrite a date's text and colours. A cell click, or subSetBtnOnYmd, raises
' evtButtonClicked; in select mode it also toggles a double border and the cell's on flag, which
' fncGetBtnOnYmd reads back. Property values only take effect when a later call reads them.
Option Explicit On


Public Class uscCalender
#Region "定数定義           ******************************************************"
    ''' <summary>
    ''' Default values that the constructor copies into the matching Prp_ properties.
    ''' </summary>
    Private Const pri_conBtnSize As clsEnum.e_com_size = clsEnum.e_com_size.midium
    Private Const pri_conSelect As Boolean = False
    Private Const pri_conThisMonth As Boolean = True
    Private Const pri_conBtnFontSize As Integer = 16
    Private Const pri_conDayWide As Boolean = False
#End Region
#Region "テーブル定義       ******************************************************"
    ''' <summary>
    ''' One grid cell's state, kept in grid order by subYmChanged and searched either by date or by
    ''' row and column.
    ''' </summary>
    Private Structure pri_srtCellInfo
        Public strYmd As String
        Public strDay As String
        Public intPosRow As Integer
        Public intPosCol As Integer
        Public objForeColor As Color
        ''' <summary>
        ''' Toggled on each click only while Prp_Select is True; fncGetBtnOnYmd collects the dates
        ''' where it is set.
        ''' </summary>
        Public blnBtnOn As Boolean
        ''' <summary>
        ''' Set by subSetComment when a background colour is given, and passed to evtButtonClicked
        ''' subscribers.
        ''' </summary>
        Public blnKondate As Boolean
    End Structure
#End Region
#Region "変数定義           ******************************************************"
    Private pri_clsDate As New clsDate
    Private pri_strYm As String = ""
    ''' <summary>
    ''' Rebuilt from scratch by subYmChanged; it stays Nothing until the first month is loaded.
    ''' </summary>
    Private pri_CellInfo() As pri_srtCellInfo
#End Region
#Region "イベント定義       ******************************************************"
    ''' <summary>
    ''' prm_line_color_change is ByRef, so a handler can set it to True to get a Crimson border
    ''' instead of RoyalBlue in select mode.
    ''' </summary>
    Public Event evtButtonClicked(ByVal prm_ymd As String, ByVal prm_kondate_umu As Boolean, ByRef prm_line_color_change As Boolean)
#End Region
#Region "コントロール       ******************************************************"
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Prp_BtnSize = pri_conBtnSize
        Prp_BtnFontSize = pri_conBtnFontSize
        Prp_Select = pri_conSelect
        Prp_ThisMonth = pri_conThisMonth
        Prp_DayWide = pri_conDayWide
    End Sub
    ''' <summary>
    ''' Maps the clicked cell back to its date, notifies subscribers, and in select mode toggles a
    ''' border around the cell.
    ''' </summary>
    Private Sub uscSpdList_CellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        Dim intIdx As Integer = fncGetArrayIdx(prm_intRow, prm_intCol)
        ' Positions with no calendar cell give -1, so the click is ignored.
        If intIdx > -1 Then
            Dim blnLineColorChange As Boolean = False
            ' Only for large buttons outside select mode is the list told to stop cell editing
            ' before the event is raised.
            If Not _Prp_Select AndAlso _Prp_BtnSize = clsEnum.e_com_size.large Then
                spdList.subSetCellEditing(False, True)
            End If
            RaiseEvent evtButtonClicked(pri_CellInfo(intIdx).strYmd, pri_CellInfo(intIdx).blnKondate, blnLineColorChange)
            If _Prp_Select Then
                If Not pri_CellInfo(intIdx).blnBtnOn Then
                    ' The event runs first so the subscriber's choice in blnLineColorChange
                    ' decides the border colour of a newly selected cell.
                    spdList.subDrawLine(prm_intRow, prm_intCol, -1, -1, True, True, True, True, clsEnum.e_spd_line_kind.DoubleLine, If(blnLineColorChange, Color.Crimson, Color.RoyalBlue))
                Else
                    spdList.subDrawLine(prm_intRow, prm_intCol, -1, -1, True, True, True, True, clsEnum.e_spd_line_kind.None, Nothing)
                End If
                ' Inverts the flag after drawing, so the border state and blnBtnOn stay paired: on
                ' means a border is drawn.
                pri_CellInfo(intIdx).blnBtnOn = If(pri_CellInfo(intIdx).blnBtnOn, False, True)
            End If
        End If
    End Sub
#End Region
#Region "公開メソッド       ******************************************************"
    ''' <summary>
    ''' Configures the list and adds one column per weekday name; it must run before subYmChanged
    ''' writes cells into columns 0 to 6.
    ''' </summary>
    Public Sub subSetInit()
        Try
            Dim intBtnSize As Integer = 0
            Dim intDayWidth As Integer = 0
            Dim intBtnWidth As Integer = 0
            ' Any size other than small or midium uses the large measurements. For example, midium
            ' gives 30 as the list's size value, 60 as the day width and 82 as the column width.
            Select Case _Prp_BtnSize
                Case clsEnum.e_com_size.small
                    intBtnSize = 25
                    intDayWidth = 28
                    intBtnWidth = 28
                Case clsEnum.e_com_size.midium
                    intBtnSize = 30
                    intDayWidth = 60
                    intBtnWidth = 82
                Case Else
                    intBtnSize = 40
                    intDayWidth = 74
                    intBtnWidth = 88
            End Select
            spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, False, 14, True, False, -1, -1, intDayWidth, -1, intBtnSize, False, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)
            spdList.subSetVisualStyle(FarPoint.Win.VisualStyles.Off)

            Dim strHead() As String = clsShard.fncGetWeekName()
            Dim idx As Integer
            For idx = 0 To strHead.Length - 1
                spdList.subSetInfBtn(-1, -1, clsEnum.e_spd_inf_act.column_add, strHead(idx), intBtnWidth, False, True, Color.White, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, _Prp_BtnFontSize, False, Nothing)
                ' Saturday headers are blue, Sunday headers red and all others black.
                Select Case strHead(idx)
                    Case "土"
                        spdList.subSetColHeadInf(0, idx, strHead(idx), Color.Blue, Nothing, 0, 0, Nothing, True)
                    Case "日"
                        spdList.subSetColHeadInf(0, idx, strHead(idx), Color.Red, Nothing, 0, 0, Nothing, True)
                    Case Else
                        spdList.subSetColHeadInf(0, idx, strHead(idx), Color.Black, Nothing, 0, 0, Nothing, True)
                End Select
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' The exec flag is cleared whether or not setup succeeds.
            spdList.subSetExecFlg(False)
        End Try
    End Sub
    Public Sub subYmChanged(ByVal prm_ym As String)
        Try
            Dim intRowCnt As Integer = 0
            Dim strYmNow As String = ""

            pri_strYm = prm_ym
            ' Clears the previous month so no stale cell can match a lookup.
            pri_CellInfo = Nothing
            spdList.subSetListDataInit(6, -1, 0, 0, 0)
            Using dtbKaisi As System.Data.DataTable = pri_clsDate.fncGetCalenDt(pri_strYm, False, False)
                spdList.subSetExecFlg(True)
                Dim intColIdx As Integer = 0
                Dim scrColor As Color
                Dim blnOth As Boolean = False
                Dim intFontSize As Integer = 0
                Dim strDay As String = ""
                For intRi As Integer = 0 To dtbKaisi.Rows.Count - 1
                    ' Calendar rows fill the grid left to right, seven per week. For example, row
                    ' index 9 lands at grid row 1, column 2.
                    intRowCnt = intRi \ 7
                    intColIdx = intRi Mod 7
                    strYmNow = dtbKaisi.Rows(intRi)("年月日").ToString.Substring(0, 6)
                    ' True here means the date is in the shown month or Prp_ThisMonth is off; the
                    ' week colour is picked with this value.
                    blnOth = If(pri_strYm <> strYmNow And _Prp_ThisMonth, False, True)
                    scrColor = pri_clsDate.fncGetWeekColor(CType(dtbKaisi.Rows(intRi)("曜日種別"), clsEnum.e_week_kind), blnOth)
                    ' After inversion, True marks an out-of-month date under Prp_ThisMonth. It
                    ' gets a font 5 points smaller (16 becomes 11) and the flag is passed to the
                    ' cell.
                    blnOth = If(blnOth, False, True)
                    intFontSize = If(blnOth, _Prp_BtnFontSize - 5, _Prp_BtnFontSize)
                    ' Parsing as an integer drops a leading zero, so "05" is shown as "5".
                    strDay = Integer.Parse(dtbKaisi.Rows(intRi)("日")).ToString
                    strDay = If(Prp_DayWide, StrConv(strDay, VbStrConv.Wide), strDay)
                    spdList.subSetCellText(intRowCnt, intColIdx, strDay, scrColor, intFontSize, -1, 99, Color.White, Nothing, "", blnOth)
                    ' The array grows by one entry per calendar row, so each index matches intRi.
                    ReDim Preserve pri_CellInfo(intRi)
                    With pri_CellInfo(intRi)
                        .strYmd = dtbKaisi.Rows(intRi)("年月日").ToString
                        .strDay = strDay
                        .intPosRow = intRowCnt
                        .intPosCol = intColIdx
                        .blnBtnOn = False
                        .blnKondate = False
                        .objForeColor = scrColor
                    End With
                Next
            End Using
            ' intRowCnt now holds the last week's row index. A 35-day table ends at index 34,
            ' giving row 4: row 4 is shown and row 5 hidden. Only a 42-day table shows row 5, and
            ' a 28-day table hides row 4.
            spdList.subSetRowVisible(4, 4, intRowCnt <> 3, False)
            spdList.subSetRowVisible(5, 5, intRowCnt = 5, False)
            ' Resizes the control to the list so hidden weeks leave no gap.
            Me.Height = spdList.fncGetHeight + 2
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub
    Public Sub subSetCursol(ByVal prm_lock As Boolean)
        If prm_lock Then
            ' Locking covers every cell. Passing False only restores the cursor and does not
            ' unlock any cell.
            spdList.subSetLock(0, 0, spdList.Prp_RowCnt - 1, spdList.Prp_ColCnt - 1, True, Nothing, Nothing)
        End If
        spdList.subSetCursol(If(prm_lock, Cursors.WaitCursor, Cursors.Default))
    End Sub
    Public Function fncGetYm() As String
        Return pri_strYm
    End Function
    ''' <summary>
    ''' Colour parameters left out arrive as Color.Empty, whose Name is "0"; that is how each colour
    ''' is checked for having been given.
    ''' </summary>
    Public Sub subSetComment(ByVal prm_ymd As String, _
                             Optional ByVal prm_bk_clr As Color = Nothing, Optional ByVal prm_bk_clr2 As Color = Nothing, _
                             Optional ByVal prm_comment As String = "", _
                             Optional ByVal prm_fore_clr As Color = Nothing)
        Try
            Dim intRow As Integer = -1
            Dim intCol As Integer = -1
            Dim intIdx As Integer = -1
            Dim strDay As String = ""
            If fncGetArrayPos(prm_ymd, intRow, intCol, intIdx) Then
                With pri_CellInfo(intIdx)
                    ' The date counts as marked if either background colour was given.
                    .blnKondate = If(prm_bk_clr.Name = "0" AndAlso prm_bk_clr2.Name = "0", False, True)
                    strDay = pri_CellInfo(intIdx).strDay
                    ' A comment puts the day between line breaks with the comment below it. A
                    ' missing fore colour falls back to the colour stored for that date. When the
                    ' first background is missing, both backgrounds are white.
                    spdList.subSetCellText(intRow, intCol, If(prm_comment.Length > 0, Environment.NewLine & strDay & Environment.NewLine & prm_comment, strDay), If(prm_fore_clr.Name = "0", pri_CellInfo(intIdx).objForeColor, prm_fore_clr), 0, 99, 99, If(prm_bk_clr.Name = "0", Color.White, prm_bk_clr), If(prm_bk_clr.Name = "0", Color.White, prm_bk_clr2), "", False)
                End With
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    Public Sub subSetCommentOnly(ByVal prm_ymd As String, ByVal prm_comment As String)
        Try
            Dim intRow As Integer = -1
            Dim intCol As Integer = -1
            Dim intIdx As Integer = -1
            Dim strDay As String = ""
            If fncGetArrayPos(prm_ymd, intRow, intCol, intIdx) Then
                strDay = pri_CellInfo(intIdx).strDay
                ' Changes only the text and passes empty colours, leaving blnKondate untouched.
                spdList.subSetCellText(intRow, intCol, If(prm_comment.Length > 0, Environment.NewLine & strDay & Environment.NewLine & prm_comment, strDay), Nothing, 0, 99, 99, Nothing, Nothing, "", False)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the selected dates in grid order.
    ''' </summary>
    Public Function fncGetBtnOnYmd() As String()
        Dim astr() As String = Nothing
        Dim intIdx As Integer = 0
        For idx As Integer = 0 To pri_CellInfo.Length - 1
            With pri_CellInfo(idx)
                If .blnBtnOn Then
                    ReDim Preserve astr(intIdx)
                    astr(intIdx) = .strYmd
                    intIdx += 1
                End If
            End With
        Next
        ' Returns Nothing when no cell is on.
        Return astr
    End Function
    ''' <summary>
    ''' Acts like a click on that date's cell, so the event is raised and in select mode the state
    ''' toggles. Calling it twice deselects the cell. An unknown date gives -1, -1, which matches no
    ''' cell and does nothing.
    ''' </summary>
    Public Sub subSetBtnOnYmd(ByVal prm_ymd As String)
        Dim intRow As Integer = -1
        Dim intCol As Integer = -1
        Dim intIdx As Integer = -1
        fncGetArrayPos(prm_ymd, intRow, intCol, intIdx)
        uscSpdList_CellClick(intRow, intCol, clsEnum.e_spd_cell_type.btn, True)
    End Sub
#End Region
#Region "プロパティ         ******************************************************"
    ''' <summary>
    ''' Each setter stores the value and repaints. The grid itself changes only when subSetInit,
    ''' subYmChanged or a click next reads the value.
    ''' </summary>
    <ComponentModel.Description("当月のみを使用可能とします。")> _
    Public Property Prp_ThisMonth() As Boolean
        Get
            Return _Prp_ThisMonth
        End Get
        Set(ByVal value As Boolean)
            _Prp_ThisMonth = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_ThisMonth As Boolean
    <ComponentModel.Description("選択許可を設定します。")> _
    Public Property Prp_Select() As Boolean
        Get
            Return _Prp_Select
        End Get
        Set(ByVal value As Boolean)
            _Prp_Select = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_Select As Boolean
    <ComponentModel.DefaultValue(clsEnum.e_com_size.midium)> _
    <ComponentModel.Description("")> _
    Public Property Prp_BtnSize() As clsEnum.e_com_size
        Get
            Return _Prp_BtnSize
        End Get
        Set(ByVal value As clsEnum.e_com_size)
            _Prp_BtnSize = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnSize As clsEnum.e_com_size
    <ComponentModel.Description("")> _
    <ComponentModel.DefaultValue(pri_conBtnFontSize)> _
    Public Property Prp_BtnFontSize() As Integer
        Get
            Return _Prp_BtnFontSize
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnFontSize = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnFontSize As Integer
    <ComponentModel.Description("日の全角表示を設定します。")> _
    <ComponentModel.DefaultValue(pri_conDayWide)> _
    Public Property Prp_DayWide() As Boolean
        Get
            Return _Prp_DayWide
        End Get
        Set(ByVal value As Boolean)
            _Prp_DayWide = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_DayWide As Boolean
#End Region
#Region "Public関数        ******************************************************"
    ''' <summary>
    ''' Replaces the list control with a new instance with a fixed layout, then rebuilds its
    ''' columns. Because the field is reassigned, the Handles clause wires the click handler to the
    ''' new instance. Dates appear only after subYmChanged.
    ''' </summary>
    Public Sub subSetFirstInit()
        spdList.Dispose()
        spdList = Nothing
        spdList = New ComCalLib.uscComList
        Me.pnlPanel.Controls.Add(Me.spdList)
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(0, 0)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(578, 466)
        Me.spdList.TabIndex = 1
        subSetInit()
    End Sub
#End Region
#Region "Private関数       ******************************************************"
    ''' <summary>
    ''' Linear search for the first cell with the given date. When nothing matches, it returns False
    ''' and all three outputs stay -1.
    ''' </summary>
    Private Function fncGetArrayPos(ByVal prm_ymd As String, ByRef prm_rowid As Integer, ByRef prm_colid As Integer, ByRef prm_idx As Integer) As Boolean
        fncGetArrayPos = False
        prm_rowid = -1
        prm_colid = -1
        prm_idx = -1
        For idx As Integer = LBound(pri_CellInfo) To UBound(pri_CellInfo)
            If pri_CellInfo(idx).strYmd = prm_ymd Then
                prm_rowid = pri_CellInfo(idx).intPosRow
                prm_colid = pri_CellInfo(idx).intPosCol
                prm_idx = idx
                fncGetArrayPos = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Linear search by grid position that returns the first matching index, or -1 when none
    ''' matches.
    ''' </summary>
    Private Function fncGetArrayIdx(ByVal prm_rowid As Integer, ByVal prm_colid As Integer) As Integer
        fncGetArrayIdx = -1
        For idx As Integer = LBound(pri_CellInfo) To UBound(pri_CellInfo)
            If pri_CellInfo(idx).intPosRow = prm_rowid AndAlso pri_CellInfo(idx).intPosCol = prm_colid Then
                fncGetArrayIdx = idx
                Exit For
            End If
        Next
    End Function
#End Region
End Class
