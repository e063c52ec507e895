Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 一覧（uscComList）へのマウス・キー操作、グラフの描画、画像設定ボタンのテスト。
''' 操作はコントロールのウィンドウメッセージとして送る（利用者の操作と同じ経路）
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' Win32 message numbers that subSend passes to a control. WM_KEYDOWN goes through the key
    ''' handling (arrows, Enter). WM_CHAR carries a typed character. The button pair makes one left
    ''' click.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_CHAR As Integer = &H102
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202

    ''' <summary>コントロールへウィンドウメッセージを送る</summary>
    Friend Shared Sub subSend(ByVal prm_ctl As Control, ByVal prm_msg As Integer, ByVal prm_wp As Integer, ByVal prm_lp As Integer)
        ' Reading Handle creates the window if it does not exist yet. OnMessage hands the message
        ' straight to the control's window procedure, so it runs at once instead of waiting in the
        ' OS queue. DoEvents then runs any messages that the handling posted, so the caller's
        ' asserts see the finished result.
        Dim m As Message = Message.Create(prm_ctl.Handle, prm_msg, New IntPtr(prm_wp), New IntPtr(prm_lp))
        prm_ctl.WindowTarget.OnMessage(m)
        Application.DoEvents()
    End Sub

    ''' <summary>セルの中央を左クリックする</summary>
    Friend Shared Sub subClick(ByVal prm_spd As FpSpread, ByVal prm_row As Integer, ByVal prm_col As Integer)
        ' Viewport 0,0 gives the cell's rectangle in client pixels. Mouse messages pack y into the
        ' high 16 bits and x into the low 16. Example: X=40, Y=20, W=120, H=18 gives x=100, y=29,
        ' so lp = 29<<16 Or 100 = 1900644.
        Dim rc As Rectangle = prm_spd.GetCellRectangle(0, 0, prm_row, prm_col)
        Dim lp As Integer = ((rc.Y + rc.Height \ 2) << 16) Or (rc.X + rc.Width \ 2)
        ' wParam 1 is MK_LBUTTON, meaning the button is held, on the down message; the up message
        ' sends 0.
        subSend(prm_spd, WM_LBUTTONDOWN, 1, lp)
        ' 押した時点で画面が閉じることがある
        If Not prm_spd.IsDisposed Then subSend(prm_spd, WM_LBUTTONUP, 0, lp)
    End Sub

    ''' <summary>横のスクロールバーの右矢印を prm_intCnt 回クリックする</summary>
    Friend Shared Sub subClickBarRight(ByVal prm_spd As FpSpread, ByVal prm_intCnt As Integer)
        ' The first child control of the horizontal bar takes the clicks. The point is the
        ' vertical middle, 5 pixels in from the right edge, where the right arrow is. Each down/up
        ' pair is one click, so prm_intCnt pairs scroll that many steps.
        Dim bar As Control = prm_spd.HorizontalScrollBar.Controls(0)
        Dim lp As Integer = ((bar.Height \ 2) << 16) Or (bar.Width - 5)
        For i As Integer = 1 To prm_intCnt
            subSend(bar, WM_LBUTTONDOWN, 1, lp)
            subSend(bar, WM_LBUTTONUP, 0, lp)
        Next
    End Sub

    ''' <summary>グリッドのセルが見える領域（スクロールバーを除く）</summary>
    Friend Shared Function fncViewRect(ByVal prm_spd As FpSpread) As Rectangle
        ' Starts from the client area and takes off the scroll bar sizes only while each bar is
        ' visible. The result stays in client coordinates with its origin at 0,0.
        Return New Rectangle(0, 0, prm_spd.ClientSize.Width - If(prm_spd.VerticalScrollBar.Visible, prm_spd.VerticalScrollBar.Width, 0), prm_spd.ClientSize.Height - If(prm_spd.HorizontalScrollBar.Visible, prm_spd.HorizontalScrollBar.Height, 0))
    End Function

    ''' <summary>列 prm_intCol の全体がグリッドの（縦のバーを除く）幅の中に見えているか</summary>
    Friend Shared Function fncColShown(ByVal prm_spd As FpSpread, ByVal prm_intCol As Integer) As Boolean
        ' Uses the viewport's top row so the rectangle comes from a row that is on screen. An
        ' empty rectangle counts as not shown. A column clipped by the vertical bar fails the
        ' Right check.
        Dim rc As Rectangle = prm_spd.GetCellRectangle(0, 0, prm_spd.GetViewportTopRow(0), prm_intCol)
        Return Not rc.IsEmpty AndAlso rc.Right <= fncViewRect(prm_spd).Right
    End Function

    ''' <summary>編集できる文字列列 2 列・3 行の一覧を載せたフォーム</summary>
    Private Shared Function fncEditList(ByRef prm_frm As Form) As uscComList
        ' The form is returned ByRef so the test can close it in Finally. It is shown before
        ' subSetInit so the grid has a handle and a size. Then the columns are added, then 3 rows.
        ' The final DoEvents finishes layout before any click uses GetCellRectangle.
        prm_frm = New Form With {.Size = New Size(400, 300)}
        Dim lst As New uscComList With {.Dock = DockStyle.Fill}
        prm_frm.Controls.Add(lst)
        prm_frm.Show()
        lst.subSetInit(clsEnum.e_spd_op_mode.nomal)
        lst.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名称", 120, False)
        lst.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "備考", 120, False)
        lst.subSetListDataInit(3)
        Application.DoEvents()
        Return lst
    End Function

    <Fact>
    Public Sub ClickOnARowOfTheMasterListHandsItToTheCallerAndCloses()
        ' The two supplier rows are deleted before being inserted, so the test can run again
        ' without duplicate codes.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード IN (911, 912)",
                      "INSERT INTO M_業者 (業者略称, 業者名, 業者コード) VALUES ('一', '試験業者一', 911)",
                      "INSERT INTO M_業者 (業者略称, 業者名, 業者コード) VALUES ('二', '試験業者二', 912)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.m_gyousha

        ' 献立の画面と同じく、呼び元へのコールバック付きでモードレスに開く
        Dim calls As New List(Of String)
        ' The callback records kind, code and extra text joined by colons. The assert at the end
        ' compares the first entry with the selection of supplier 912.
        Dim frm As New frmBaseListSelMas(Sub(k, strCode, strEtc) calls.Add(CInt(k) & ":" & strCode & ":" & strEtc), True)
        frm.subShowForm(New Form, key, False, False)
        Application.DoEvents()
        Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
        ' The row is found by the code in column 1 rather than by position, because the list order
        ' depends on the whole table. First throws if 912 is missing.
        Dim intRow = Enumerable.Range(0, lst.Prp_RowCnt).First(Function(r) lst.fncGetText(r, 1) = "912")

        ' Clicking column 2 both fires the callback and disposes the form, which is why subClick
        ' checks IsDisposed before sending the button-up.
        subClick(ScreenTests.fncFind(Of FpSpread)(lst, "spdList"), intRow, 2)

        Assert.Equal(CInt(clsEnum.e_callback.sel) & ":912:二", calls.First())
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub TextTypedIntoACellReachesTheListValueAndItsChangeEvent()
        Dim frm As Form = Nothing
        Dim lst As uscComList = fncEditList(frm)
        Try
            Dim changed As New List(Of String)
            ' The handler reads the cell text while the event runs, so each entry records the
            ' value that was visible at that moment.
            AddHandler lst.evtChange, Sub(r, c) changed.Add(r & "," & c & "=" & lst.fncGetText(r, c))
            Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")

            ' 2 行目の備考をクリックし、文字を打って Enter で確定する
            subClick(spd, 1, 1)
            ' The first character goes to the grid itself, which opens the editor with "A" in it.
            ' The following characters must go to EditingControl because the grid no longer holds
            ' the keyboard input.
            subSend(spd, WM_CHAR, AscW("A"c), 0)
            Assert.NotNull(spd.EditingControl)
            For Each ch As Char In "BC"
                subSend(spd.EditingControl, WM_CHAR, AscW(ch), 0)
            Next
            subSend(spd.EditingControl, WM_KEYDOWN, Keys.Enter, 0)

            Assert.Null(spd.EditingControl)
            Assert.Equal("ABC", lst.fncGetText(1, 1))
            ' Exactly one entry: the change fires once, when Enter commits, not once per
            ' character.
            Assert.Equal({"1,1=ABC"}, changed)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ActiveCellSetWithTheFormFocusGivesTheOldRowItsColourBack()
        Dim frm As Form = Nothing
        Dim lst As uscComList = fncEditList(frm)
        Try
            ' 行 0 が選択色の時にフォームのフォーカスで行 2 へ移ると、行 0 は触れていない行 1 と同じ色に戻る
            Assert.Equal(clsShard.fncGetColor(clsEnum.e_color.list_sel), lst.fncGetCellBackColor(0, 0))
            lst.subSetActiveCell(2, 0, clsEnum.e_focus_set.fcs_form)
            Assert.Equal(clsShard.fncGetColor(clsEnum.e_color.list_sel), lst.fncGetCellBackColor(2, 0))
            Assert.Equal(lst.fncGetCellBackColor(1, 0), lst.fncGetCellBackColor(0, 0))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KeyPressedInTheGridReachesKeyDownBeforeThenKeyDown()
        Dim frm As Form = Nothing
        Dim lst As uscComList = fncEditList(frm)
        Try
            Dim seen As New List(Of String)
            ' Entries are added in the order the events fire, so the assert checks the order as
            ' well as the key.
            AddHandler lst.evtKeyDownBefore, Sub(e) seen.Add("before " & e.KeyCode.ToString())
            AddHandler lst.evtKeyDown, Sub(e)
                                           seen.Add("down " & e.KeyCode.ToString())
                                           ' Setting Handled here is what keeps the grid from
                                           ' acting on the key.
                                           e.Handled = True
                                       End Sub
            Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")

            ' 画面が Handled にしたキーでは、グリッドはアクティブセルを動かさない
            subClick(spd, 0, 0)
            ' Down would normally move the active cell from row 0 to row 1. The assert expects row
            ' 0 because evtKeyDown handled the key.
            subSend(spd, WM_KEYDOWN, Keys.Down, 0)

            Assert.Equal({"before Down", "down Down"}, seen)
            Assert.Equal(0, spd.ActiveSheet.ActiveRowIndex)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BarGraphImageHasBarsAsHighAsTheValues()
        ' A fixed temp path, overwritten on every run, then read back as a bitmap.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "GridTests_bar.png")
        Dim graph As New uscGraphImgBar
        graph.subSetInit({"少", "多"}, {40D, 160D}, strFile)
        graph.subSetDataCnt(1)
        graph.fncCreateImg()

        ' 1 本目（40）は LimeGreen、2 本目（160）は Orange で塗られる
        Using bmp As New Bitmap(strFile)
            ' For each pixel column x, counts the pixels whose ARGB exactly matches the colour,
            ' then takes the largest count. That is the tallest vertical run of that colour, so a
            ' bar's height is measured without its width. The exact match leaves out blended edge
            ' pixels.
            Dim fncHeight = Function(c As Color) Enumerable.Range(0, bmp.Width).Max(Function(x) Enumerable.Range(0, bmp.Height).Count(Function(y) bmp.GetPixel(x, y).ToArgb() = c.ToArgb()))
            Dim intLow As Integer = fncHeight(Color.LimeGreen)
            Dim intHigh As Integer = fncHeight(Color.Orange)
            Assert.True(intLow > 10, "bar 1: " & intLow)
            ' 160 / 40 = 4. The range 3.6 to 4.4 allows for pixel rounding of both bars. The check
            ' above that intLow is over 10 also keeps the division away from zero.
            Assert.InRange(intHigh / intLow, 3.6, 4.4)
        End Using
    End Sub

    <Fact>
    Public Sub PicSetButtonRunsItsHandler()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' 画像設定画面（ホストの frmPicSet）とエラーの表示は閉じて進める
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" OrElse TypeOf f Is ComCalHost.frmPicSet).ToList()
                                     box.Close()
                                 Next
                             End Sub
        tmr.Start()
        Try
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Dim btn = ScreenTests.fncFind(Of Button)(frm, "btnPicSet")
            btn.PerformClick()

            ' 画像設定画面へ渡すキー（種別 K、表示名は日付、初回、現在の画像）を処理が作った
            Dim fld = GetType(frmBaseOrg).GetField("pro_srtPrmkey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim prm() As Object = CType(fld.GetValue(frm), clsShard.srtPrmKey).prm_ary_key
            Assert.Equal("K", prm(0))
            frm.Close()
        Finally
            ' The timer is disposed in Finally so it stops even when an assert fails. Otherwise it
            ' would keep closing forms during later tests.
            tmr.Dispose()
        End Try
    End Sub

End Class
