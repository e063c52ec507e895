Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 起動例（ホストの役割）のテスト：コマンドラインの値、商品種別、ホストの例外表示、ホストの画面（保存・画像設定）
''' </summary>
Public Class StartTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)
    ''' <summary>メッセージ以外の画面が開いたときの操作（画面を渡す）</summary>
    Private pri_act As Action(Of Form)

    ''' <summary>開いたメッセージには先頭のボタン（OK／はい）で答え、それ以外の開いた画面には pri_act を行う</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' Runs on each timer tick. The lambda acts only on visible screens, and the
        ' null-conditional call does nothing while pri_act is unset, so a test that needs only
        ' message answers can leave it empty.
        ScreenTests.subAnswerAll(pri_msgs, Sub(frm) If frm.Visible Then pri_act?.Invoke(frm))
    End Sub

    ''' <summary>ボタンを利用者のクリックと同じ道（ウィンドウのメッセージ：左ボタンの押し・離し）で押す</summary>
    Private Shared Sub subUserClick(ByVal prm_btn As Control)
        ' WndProc is fetched by reflection as a non-public static member of NativeWindow. Its
        ' second parameter is an enum type, so each integer message is converted with
        ' Enum.ToObject before the call.
        Dim mth = GetType(NativeWindow).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Static)
        For Each intMsg As Integer In {&H201, &H202}
            ' The press is sent with wParam 1 and the release with 0. lParam packs the point (5,
            ' 5) as y in the high word and x in the low word: 5 << 16 = 327680, Or 5 = 327685.
            mth.Invoke(Nothing, {prm_btn.Handle, [Enum].ToObject(mth.GetParameters()(1).ParameterType, intMsg), New IntPtr(If(intMsg = &H201, 1, 0)), New IntPtr(5 << 16 Or 5)})
        Next
    End Sub

    <Fact>
    Public Sub ArrayConditionOnTheCommandLinePrintsTheReport()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_GyoShiharai
        ' The key carries the report number, and the remaining strings are the report's
        ' conditions, including the comma-joined branch list 1401,1402.
        Dim lstRows = ReportTests.fncPrintBook(key, "clsPrintGyoShiharai", "1401", "試験校", "1401,1402", "20140401", "20140430", "0", "9999", "yotei", "False")
        '配列の条件（献立枝番 1401,1402）で抽出まで進む（この年のデータは無い）
        Assert.Equal({"MSG:該当するデータがありません。"}, lstRows)
    End Sub

    <Fact>
    Public Sub StartSetsTheSchoolEditionAndTheDishListPrints()
        ' Cleared to 0 first, so the following assertion proves that fncInitKey sets the school
        ' edition rather than finding it already set.
        clsShard.pub_PkgInfo.pkg_shohin_kind = 0
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Assert.Equal(clsEnum.e_shohin_kind.school, clsShard.pub_PkgInfo.pkg_shohin_kind)
        Dim db As New clsDbMain
        ' Each insert is preceded by a delete of the same keys, so reruns do not duplicate rows.
        ' The 個付設定 row is added only when that table is empty.
        db.fncDbExec({"INSERT INTO M_個付設定 (個付番号, 個付表示名) SELECT 1, '試験' WHERE NOT EXISTS (SELECT * FROM M_個付設定)",
                      "DELETE FROM M_調理形態 WHERE 調理形態大分類 = 14", "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態名) VALUES (14, 1, 14, '試験形態')",
                      "DELETE FROM M_料理 WHERE 料理番号 = 1400", "DELETE FROM M_料理明細 WHERE 料理番号 = 1400",
                      "INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数, 調理指示) VALUES (14, 1, 0, 0, 1400, '試験カレー', 1, '煮る')",
                      "INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 一人分量g1) VALUES (14, 1, 0, 0, 1400, 1, 14, 1400, 20)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyoList
        Dim lstRows = ReportTests.fncPrintBook(key, "clsPrintRyoMasList2", "1", "14", "15", "0", "0", "0", "0")
        Assert.Contains(lstRows, Function(s) s.Contains("試験カレー"))
    End Sub

    <Fact>
    Public Sub ErrorOfANewEntryInTheListIsShownAndTheProgramGoesOn()
        Dim blnClicked As Boolean = False
        Dim blnOpenAfter As Boolean = False
        '一覧の「新規作成」を押し、エラーの表示に答えた後も一覧が開いていれば閉じる
        pri_act = Sub(frm)
                      ' Only the list screen matters here. The first tick that sees it presses the
                      ' new-entry button. A later tick, once a message has been answered, records
                      ' that the list survived the error and closes it.
                      If TypeOf frm IsNot frmBaseListSelMas Then Exit Sub
                      If Not blnClicked Then
                          blnClicked = True
                          ' BeginInvoke queues the click to run after this tick handler returns,
                          ' so the error dialog it raises is answered by a later tick instead of
                          ' blocking inside this one.
                          frm.BeginInvoke(Sub() subUserClick(ScreenTests.fncFind(Of Button)(frm, "btnFormDsp")))
                      ElseIf pri_msgs.Count > 0 Then
                          blnOpenAfter = True
                          frm.Close()
                      End If
                  End Sub
        ' The timer is started before Main, so its ticks can answer dialogs and act on screens
        ' that Main opens.
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            ComCalHost.modStart.Main({"frmListSelMas", "gmn_prt_no=m_kjkbo"})
        End Using
        ' Exactly one message is expected, the error text prefixed with "画面："; any further dialog
        ' would fail this check.
        Assert.Single(pri_msgs)
        Assert.StartsWith("画面：", pri_msgs(0))
        Assert.True(blnOpenAfter)
    End Sub

    ''' <summary>献立調整の試験用の施設・枝番・食種・食品（番号 prm_no）と、献立テーブル（予定・実績）の献立1件</summary>
    Private Shared Sub subMakeKon(ByVal db As clsDbMain, ByVal prm_no As Integer, ByVal prm_strKind As String, ByVal prm_day As String)
        ' One number, prm_no, keys the facility, branch, food type and food code. prm_strKind
        ' chooses the 予定 or 実績 tables. Each row is deleted before it is inserted, leaving one menu
        ' with one dish and one food at 30 g per person.
        Dim strKey As String = "施設番号 = " & prm_no
        db.fncDbExec({"DELETE FROM M_施設 WHERE " & strKey, String.Format("INSERT INTO M_施設 (施設番号, 施設名) VALUES ({0}, '起動試験施設')", prm_no),
                      "DELETE FROM M_献立枝番 WHERE 献立枝番 = " & prm_no, String.Format("INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES ({0}, '起動枝')", prm_no),
                      "DELETE FROM M_食種 WHERE 食種区分 = " & prm_no, String.Format("INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES ({0}, '起動食', {0})", prm_no),
                      "DELETE FROM M_食品 WHERE 食品群 = 14 AND 食品コード = " & prm_no,
                      String.Format("INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (14, {0}, '', 14, {0}, '起動だいこん', 'g', 1, 0.5)", prm_no),
                      "DELETE FROM T_献立" & prm_strKind & " WHERE " & strKey, "DELETE FROM T_献立" & prm_strKind & "料理 WHERE " & strKey, "DELETE FROM T_献立" & prm_strKind & "食品 WHERE " & strKey,
                      String.Format("INSERT INTO T_献立{1} (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES ({0}, 2, {0}, {0}, '{2}', 1)", prm_no, prm_strKind, prm_day),
                      String.Format("INSERT INTO T_献立{1}料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES ({0}, 2, {0}, {0}, '{2}', 1, 1, '起動の煮物')", prm_no, prm_strKind, prm_day),
                      String.Format("INSERT INTO T_献立{1}食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                                    "VALUES ({0}, 2, {0}, {0}, '{2}', 1, 0, 1, 14, {0}, '', 1, 1, 30, 30, 30, 1)", prm_no, prm_strKind, prm_day)})
    End Sub

    ''' <summary>画面のツールバーのボタン（Tag）を押す</summary>
    Friend Shared Sub subToolClick(ByVal prm_frm As Form, ByVal prm_strTag As String)
        ' The ToolStrip is searched through all nested controls. The item is matched by its Tag,
        ' and First throws if no item carries that Tag. DoEvents then lets messages queued by the
        ' click run before the caller continues.
        prm_frm.Controls.Find("tlsToolStrip", True).OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) CStr(i.Tag) = prm_strTag).PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ChangedPlannedMenuIsSavedThroughTheHostSaveScreen()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        subMakeKon(db, 1401, "予定", "20140401")
        ' These key values match the rows seeded by subMakeKon(1401), so the screen loads that
        ' planned menu.
        key.sisetu = "1401" : key.time_div = 2 : key.shokusyu_kbn = 1401 : key.eda = "1401" : key.kon_day = "20140401" : key.kon_kind = clsEnum.e_kon_kind.yotei
        '保存画面が開いたら「保存」を押す
        pri_act = Sub(frm) If TypeOf frm Is ComCalHost.frmEditKonSave Then frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "保存").PerformClick()
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjYti)("frmEditKonAdjYti", key)
            Try
                '一人分量（g）30 を 42 に書き換えて保存する
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                ' The food's row is found by scanning the first 4 rows and 21 columns for the
                ' seeded food name.
                Dim intRow As Integer = Enumerable.Range(0, 4).First(Function(r) Enumerable.Range(0, 21).Any(Function(c) lst.fncGetText(r, c) = "起動だいこん"))
                ' The seeded 30 g shows as "30.00". The lock check skips a read-only cell with the
                ' same text.
                Dim intCol As Integer = Enumerable.Range(0, 21).First(Function(c) lst.fncGetText(intRow, c) = "30.00" AndAlso Not lst.fncGetCellLock(intRow, c))
                lst.subSetActiveCell(intRow, intCol)
                lst.subSetCellEditing(True)
                ' The new value is typed into the spread's editing control between entering and
                ' leaving edit mode, so leaving edit commits it to the cell.
                ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(lst, "spdList").EditingControl.Text = "42"
                lst.subSetCellEditing(False)
                ' Tag "140" is the toolbar save. The confirmation screen it opens is answered by
                ' pri_act pressing 保存.
                subToolClick(frm, "140")
                '保存後に読み直した画面に保存した分量が出る
                Assert.Contains(Enumerable.Range(0, 21), Function(c) lst.fncGetText(intRow, c) = "42.00")
            Finally
                frm.Close()
            End Try
        End Using
        Assert.Empty(pri_msgs)
        ' The stored value is checked as well, proving the edit reached the database and not only
        ' the grid.
        Assert.Equal(42D, CDec(db.fncGetQueryData("SELECT 一人分量g1 FROM T_献立予定食品 WHERE 施設番号 = 1401").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub PictureSetOnTheServedMenuIsSavedIntoTheImageTable()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        subMakeKon(db, 1402, "実績", "20140402")
        key.sisetu = "1402" : key.time_div = 2 : key.shokusyu_kbn = 1402 : key.eda = "1402" : key.kon_day = "20140402" : key.kon_kind = clsEnum.e_kon_kind.jisseki
        ' A 4×4 PNG is written to the temp folder as the picture file to register.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "StartTests.png")
        Using bmp As New Drawing.Bitmap(4, 4)
            bmp.Save(strFile, Drawing.Imaging.ImageFormat.Png)
        End Using
        '画像設定画面が開いたらファイルを入れて「設定」を押す
        pri_act = Sub(frm)
                      If TypeOf frm IsNot ComCalHost.frmPicSet Then Exit Sub
                      ScreenTests.fncFind(Of TextBox)(frm, "txtFile").Text = strFile
                      ScreenTests.fncFind(Of Button)(frm, "btnSet").PerformClick()
                  End Sub
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Try
                ScreenTests.fncFind(Of Button)(frm, "btnPicSet").PerformClick()
                ' DoEvents lets the picture screen open and be filled by the timer before the save
                ' is pressed.
                Application.DoEvents()
                subToolClick(frm, "140")
            Finally
                frm.Close()
            End Try
        End Using
        ' The only message expected is the save confirmation.
        Assert.Equal({"保存します。よろしいですか？"}, pri_msgs)
        Dim strId As String = CStr(db.fncGetQueryData("SELECT イメージファイル FROM T_献立実績 WHERE 施設番号 = 1402").Rows(0)(0))
        Assert.StartsWith("K_", strId)
        ' The ID written on the menu row must exist in the image table, which is read through the
        ' separate picture connection string.
        Assert.Equal(1, db.fncGetQueryData("SELECT ID FROM M_画像管理 WHERE ID = '" & strId & "'", clsShard.pub_CnStrPic).Rows.Count)
    End Sub

End Class
