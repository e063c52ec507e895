Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 献立調整（予定）のテスト：ホストと同じく画面を名前で開き、データベースの献立を表示し、分量を変えて保存する
''' </summary>
Public Class KonAdjTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>開いたメッセージには先頭のボタン（はい／OK）で答える</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' Runs on every timer tick while a screen is open. Message bodies go into pri_msgs, which
        ' the tests inspect afterwards. The lambda is the extra step for each open form: a visible
        ' host save screen is closed without saving, so the planned-menu save returns to the test
        ' without a person answering it.
        ScreenTests.subAnswerAll(pri_msgs, Sub(frm) If TypeOf frm Is ComCalHost.frmEditKonSave AndAlso frm.Visible Then frm.Close()) 'ホストの保存画面は保存せずに閉じる
    End Sub

    ''' <summary>
    ''' Seeds one planned menu under key 961, opens the planned adjustment screen by name, checks
    ''' that the dish and food rows appear, and edits the per-person gram cell from 30 to 45.5. It
    ''' then saves with toolbar button 140 and reads the work-place copy of the food table.
    ''' </summary>
    <Fact>
    Public Sub PlannedMenuShowsTheDatabaseRowsAndSavesAChangedAmount()
        ' fncInitKey supplies a default key; its fields are filled below only after the rows
        ' exist, so they describe data that is already in place.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' The same condition is used for the deletes and for the final query, so the test only
        ' ever reads its own rows.
        Const strKey As String = "施設番号 = 961"
        ' Each table is cleared for the 961 rows before inserting, so a rerun starts from the same
        ' state. 料理数 1 and 明細数 1 match the single dish and single food inserted, and 一人分量g1 30 is
        ' the value the list later shows as "30.00".
        db.fncDbExec({"DELETE FROM M_施設 WHERE " & strKey, "INSERT INTO M_施設 (施設番号, 施設名) VALUES (961, '調整試験施設')",
                      "DELETE FROM M_献立枝番 WHERE 献立枝番 = 961", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (961, '試験枝')",
                      "DELETE FROM M_食種 WHERE 食種区分 = 961", "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (961, '試験食', 961)",
                      "DELETE FROM M_食品 WHERE 食品群 = 96 AND 食品コード = 961",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (96, 961, '', 96, 961, '試験にんじん', 'g', 1, 0.5)",
                      "DELETE FROM T_献立予定 WHERE " & strKey, "DELETE FROM T_献立予定料理 WHERE " & strKey, "DELETE FROM T_献立予定食品 WHERE " & strKey,
                      "INSERT INTO T_献立予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (961, 2, 961, 961, '20240401', 1)",
                      "INSERT INTO T_献立予定料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (961, 2, 961, 961, '20240401', 1, 1, '試験きんぴら')",
                      "INSERT INTO T_献立予定食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, ロット番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 使用量単価, 料理内表示番号) " &
                      "VALUES (961, 2, 961, 961, '20240401', 1, 0, 0, 1, 96, 961, '', 1, 1, 30, 30, 30, 0.5, 1)"})
        ' The key must match the inserted rows: facility "961", time 2, date "20240401", and kind
        ' yotei, which points the screen at the T_献立予定 tables.
        key.sisetu = "961" : key.time_div = 2 : key.shokusyu_kbn = 961 : key.eda = "961" : key.kon_day = "20240401" : key.kon_kind = clsEnum.e_kon_kind.yotei

        ' A Windows Forms timer ticks on the UI thread whenever messages are pumped, including
        ' inside modal dialogs. That lets subAnswer answer boxes raised while the screen loads or
        ' saves.
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            ' The form is opened by its name string as the host does; the type argument only gives
            ' the test a typed reference.
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjYti)("frmEditKonAdjYti", key)
            Try
                ' Loading must raise no message at all; any error or warning box shown during load
                ' would appear here.
                Assert.Empty(pri_msgs)
                ' Find with True searches nested containers; the first uscComList named spdList is
                ' the menu list.
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                ' Each of the first 4 rows becomes one string of its 21 cells joined by "|". Later
                ' checks can then match by text without knowing fixed column numbers.
                Dim rows = Enumerable.Range(0, 4).Select(Function(r) String.Join("|", Enumerable.Range(0, 21).Select(Function(c) lst.fncGetText(r, c)))).ToList()
                Assert.Contains(rows, Function(s) s.Contains("試験きんぴら"))
                Dim intRow As Integer = rows.FindIndex(Function(s) s.Contains("試験にんじん") AndAlso s.Contains("30.00"))
                ' FindIndex yields -1 when nothing matches. Requiring a value above 0 rejects that
                ' case and also rejects a match on the first row.
                Assert.True(intRow > 0)

                '利用者が入力できる一人分量（g）の欄を 45.5 に書き換え、保存する（小数も丸めずに保存される）
                Dim intCol As Integer = Enumerable.Range(0, 21).First(Function(c) lst.fncGetText(intRow, c) = "30.00" AndAlso Not lst.fncGetCellLock(intRow, c))
                ' The edited column is the first one that shows "30.00" and is not locked, so a
                ' read-only column with the same figure is skipped. The inner FpSpread is fetched
                ' because its EditingControl receives the typed text.
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                ' The text is written through the editor between the start and end of editing, so
                ' it goes through the same path as typing rather than being set into the cell
                ' directly.
                lst.subSetActiveCell(intRow, intCol)
                lst.subSetCellEditing(True)
                spd.EditingControl.Text = "45.5"
                lst.subSetCellEditing(False)
                ' Toolbar key "140" is the save action in every test here.
                StartTests.subToolClick(frm, "140")

                '予定献立は作業場所のテーブルに書かれ、ホストの保存画面（frmEditKonSave）に渡される
                Assert.Equal(45.5D, CDec(db.fncGetQueryData("SELECT 一人分量g1 FROM " & clsShard.pub_strWkPlace & "T_献立予定食品 WHERE " & strKey).Rows(0)(0)))
            Finally
                ' Closing in Finally keeps a failed assertion from leaving the screen open for the
                ' following tests.
                frm.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same flow as the planned case but on the T_献立実績 tables with key 962. The list is read over
    ''' 25 columns, and the unlocked cell showing 使用量1 "7.00" is changed to 9.5.
    ''' </summary>
    <Fact>
    Public Sub ServedMenuShowsTheDatabaseRows()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        Const strKey As String = "施設番号 = 962"
        ' The served food table is filled without the ロット番号 and 使用量単価 columns used in the planned
        ' insert. 使用量1 7 is the figure the list later shows as "7.00".
        db.fncDbExec({"DELETE FROM M_施設 WHERE " & strKey, "INSERT INTO M_施設 (施設番号, 施設名) VALUES (962, '実績試験施設')",
                      "DELETE FROM M_献立枝番 WHERE 献立枝番 = 962", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (962, '実績枝')",
                      "DELETE FROM M_食種 WHERE 食種区分 = 962", "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (962, '実績食', 962)",
                      "DELETE FROM M_食品 WHERE 食品群 = 96 AND 食品コード = 962",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (96, 962, '', 96, 962, '実績ごぼう', 'g', 1, 0.5)",
                      "DELETE FROM T_献立実績 WHERE " & strKey, "DELETE FROM T_献立実績料理 WHERE " & strKey, "DELETE FROM T_献立実績食品 WHERE " & strKey,
                      "INSERT INTO T_献立実績 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (962, 2, 962, 962, '20240402', 1)",
                      "INSERT INTO T_献立実績料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (962, 2, 962, 962, '20240402', 1, 1, '実績きんぴら')",
                      "INSERT INTO T_献立実績食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                      "VALUES (962, 2, 962, 962, '20240402', 1, 0, 1, 96, 962, '', 1, 1, 35, 35, 7, 1)"})
        ' kind jisseki points the screen at the served tables instead of the planned ones.
        key.sisetu = "962" : key.time_div = 2 : key.shokusyu_kbn = 962 : key.eda = "962" : key.kon_day = "20240402" : key.kon_kind = clsEnum.e_kon_kind.jisseki

        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Try
                Assert.Empty(pri_msgs)
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                ' The served list is scanned across 25 columns rather than the 21 used for planned
                ' and draft lists.
                Dim rows = Enumerable.Range(0, 4).Select(Function(r) String.Join("|", Enumerable.Range(0, 25).Select(Function(c) lst.fncGetText(r, c)))).ToList()
                Assert.Contains(rows, Function(s) s.Contains("実績きんぴら"))
                Dim intRow As Integer = rows.FindIndex(Function(s) s.Contains("実績ごぼう") AndAlso s.Contains("35.00"))
                Assert.True(intRow > 0)

                '実績使用量の欄を 9.5 に書き換え、保存する（小数も切り捨てずに保存される）
                Dim intCol As Integer = Enumerable.Range(0, 25).First(Function(c) lst.fncGetText(intRow, c) = "7.00" AndAlso Not lst.fncGetCellLock(intRow, c))
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                lst.subSetActiveCell(intRow, intCol)
                lst.subSetCellEditing(True)
                spd.EditingControl.Text = "9.5"
                lst.subSetCellEditing(False)
                StartTests.subToolClick(frm, "140")

                ' Exactly one message is expected: the save confirmation, answered by subAnswer.
                ' Any extra message during the edit or save makes the arrays differ.
                Assert.Equal({"保存します。よろしいですか？"}, pri_msgs)
                ' The served amount is read from the real table, not the work-place copy used by
                ' the planned test.
                Assert.Equal(9.5D, CDec(db.fncGetQueryData("SELECT 使用量1 FROM T_献立実績食品 WHERE " & strKey).Rows(0)(0)))
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Key 3470 seeds a served menu, writes a weather note containing { and } through the text
    ''' control, saves, and expects the note back unchanged in T_献立実績.
    ''' </summary>
    <Fact>
    Public Sub ServedMenuSavesAWeatherNoteWithBraces()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        Const strKey As String = "施設番号 = 3470"
        db.fncDbExec({"DELETE FROM M_施設 WHERE " & strKey, "INSERT INTO M_施設 (施設番号, 施設名) VALUES (3470, '天気試験施設')",
                      "DELETE FROM M_献立枝番 WHERE 献立枝番 = 3470", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (3470, '天気枝')",
                      "DELETE FROM M_食種 WHERE 食種区分 = 3470", "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (3470, '天気食', 3470)",
                      "DELETE FROM M_食品 WHERE 食品群 = 96 AND 食品コード = 3470",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (96, 3470, '', 96, 3470, '天気たまねぎ', 'g', 1, 0.5)",
                      "DELETE FROM T_献立実績 WHERE " & strKey, "DELETE FROM T_献立実績料理 WHERE " & strKey, "DELETE FROM T_献立実績食品 WHERE " & strKey,
                      "INSERT INTO T_献立実績 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (3470, 2, 3470, 3470, '20290702', 1)",
                      "INSERT INTO T_献立実績料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (3470, 2, 3470, 3470, '20290702', 1, 1, '天気スープ')",
                      "INSERT INTO T_献立実績食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                      "VALUES (3470, 2, 3470, 3470, '20290702', 1, 0, 1, 96, 3470, '', 1, 1, 20, 20, 4, 1)"})
        ' The date "20290702" and key 3470 keep these rows apart from the 962 served test.
        key.sisetu = "3470" : key.time_div = 2 : key.shokusyu_kbn = 3470 : key.eda = "3470" : key.kon_day = "20290702" : key.kon_kind = clsEnum.e_kon_kind.jisseki

        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Try
                '天気欄に括弧 { } を含むメモを書いて保存すると、そのまま保存される
                ScreenTests.fncFind(Of uscComText)(frm, "uscEnvTenTenki").Prp_Text = "晴れ{午後くもり}"
                StartTests.subToolClick(frm, "140")
                Assert.Equal({"保存します。よろしいですか？"}, pri_msgs)
                ' The stored text must equal the input character for character, braces included.
                Assert.Equal("晴れ{午後くもり}", db.fncGetQueryData("SELECT 天気 FROM T_献立実績 WHERE " & strKey).Rows(0)(0).ToString)
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DraftMenuShowsADraftDishFromTheDatabase()
        ' An empty instruction is passed, so this draft dish has no cooking instruction. The food
        ' is loaded with 25 g, which the list shows as "25.00".
        Dim key As clsShard.srtPrmKey = fncLoadDraft(963, "原案きんぴら", "", "原案れんこん", 25)

        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
            Try
                Assert.Empty(pri_msgs)
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                Dim rows = Enumerable.Range(0, 4).Select(Function(r) String.Join("|", Enumerable.Range(0, 21).Select(Function(c) lst.fncGetText(r, c)))).ToList()
                Assert.Contains(rows, Function(s) s.Contains("原案きんぴら"))
                ' The food name and its amount must sit in the same joined row string.
                Assert.Contains(rows, Function(s) s.Contains("原案れんこん") AndAlso s.Contains("25.00"))

            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DraftMenuSavesTheVendorOfAFood()
        ' Number 3471 serves as the draft number, the food code and, below, the vendor code
        ' written into the list.
        Dim key As clsShard.srtPrmKey = fncLoadDraft(3471, "業者汁", "", "業者だいこん", 30)
        Dim db As New clsDbMain

        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
            Try
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                ' Column 13 of the draft list holds the food name here; it is compared after
                ' trimming.
                Dim intRow As Integer = Enumerable.Range(0, 4).First(Function(r) lst.fncGetText(r, 13).Trim = "業者だいこん")
                '食品の業者欄に業者 3471 を入れて保存すると、献立基本食品の業者コードに書かれる
                Dim intCol As Integer = CInt([Enum].Parse(GetType(frmBaseEditKonAdjOrg).GetNestedType("e_col_no", BindingFlags.NonPublic), "gyo_cd"))
                ' The column index comes from the non-public nested enum e_col_no member gyo_cd of
                ' frmBaseEditKonAdjOrg, so the test follows the form's own column order.
                ' subSetValue puts the number straight into the cell.
                lst.subSetValue(intRow, intCol, 3471)
                StartTests.subToolClick(frm, "140")
                Assert.Equal(3471, CInt(db.fncGetQueryData("SELECT 業者コード FROM T_献立基本食品 WHERE 献立原案番号 = 3471").Rows(0)(0)))
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DraftMenuInstructionButtonOpensTheInstructionScreen()
        ' The dish carries the instruction "炒める", which is used below to locate both its row and
        ' its column.
        Dim key As clsShard.srtPrmKey = fncLoadDraft(2621, "指示野菜炒め", "炒める", "指示キャベツ", 40)
        Dim db As New clsDbMain
        Const strKey As String = "献立原案番号 = 2621"

        ' strAnswer is shared with the tick handler below, and changing it between clicks changes
        ' how the dialog is answered.
        Dim strAnswer As String = "煮る"    '調理指示設定画面で設定する文（Nothing は閉じる）
        ' intShown counts how many times the instruction dialog was seen, so each click can be
        ' checked to open it exactly once.
        Dim intShown As Integer = 0
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            ' A second handler on the same timer. A visible instruction dialog is filled and
            ' executed, or closed with btnEnd when strAnswer is Nothing. Other visible modal forms
            ' are closed, except message boxes, which subAnswer answers. ToList takes a snapshot
            ' because closing forms changes OpenForms during the loop.
            AddHandler tmr.Tick, Sub()
                                     For Each dlg As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                         If TypeOf dlg Is frmBaseThoriSijiSet Then
                                             intShown += 1
                                             If strAnswer Is Nothing Then ScreenTests.fncFind(Of Button)(dlg, "btnEnd").PerformClick() : Continue For
                                             ScreenTests.fncFind(Of TextBox)(dlg, "txtThourisiji").Text = strAnswer
                                             ScreenTests.fncFind(Of Button)(dlg, "btnExecute").PerformClick()
                                         ElseIf dlg.GetType().Name <> "MessageBoxForm" Then
                                             dlg.Close()  'ほかの入力画面は取り消す
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
            Try
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                ' The row is the first of the first four whose cells, across Prp_ColCnt columns,
                ' contain "炒める"; the next line finds that cell's column.
                Dim intRow As Integer = Enumerable.Range(0, 4).First(Function(r) Enumerable.Range(0, lst.Prp_ColCnt).Any(Function(c) lst.fncGetText(r, c) = "炒める"))
                Dim intCol As Integer = Enumerable.Range(0, lst.Prp_ColCnt).First(Function(c) lst.fncGetText(intRow, c) = "炒める")
                '献立原案作成タブの列（すべて固定列）も最後の単価単位まで一覧の見える範囲にある
                Dim intLast As Integer = Enumerable.Range(0, spd.ActiveSheet.ColumnCount).Last(Function(c) spd.ActiveSheet.Columns(c).Visible)
                ' The right edge of the row's last visible column must lie between 1 and the right
                ' edge of the visible area, so no column is scrolled off.
                Assert.InRange(spd.GetCellRectangle(0, 0, intRow, intLast).Right, 1, GridTests.fncViewRect(spd).Right)
                ' Index 2 selects the instruction tab, and DoEvents lets the layout change take
                ' effect before cells are measured.
                ScreenTests.fncFind(Of TabControl)(frm, "tabMain").SelectedIndex = 2
                Application.DoEvents()

                '調理指示タブの指示ボタン列は一覧の見える範囲にあり、マウスで押せる
                Dim rc As Drawing.Rectangle = spd.GetCellRectangle(0, 0, intRow, intCol + 1)
                ' The button column is taken as the one just right of the instruction text. An
                ' empty rectangle means that cell is not shown at all.
                Assert.False(rc.IsEmpty)
                Assert.InRange(rc.Right, 1, GridTests.fncViewRect(spd).Right)
                ' One click must open the dialog once and write "煮る" back into the instruction
                ' cell.
                GridTests.subClick(spd, intRow, intCol + 1)
                Assert.Equal(1, intShown)
                Assert.Equal("煮る", lst.fncGetText(intRow, intCol))

                '閉じたときは元の調理指示のまま
                strAnswer = Nothing
                ' With strAnswer Nothing the dialog is closed with btnEnd, so the count reaches 2
                ' and the text stays "煮る".
                GridTests.subClick(spd, intRow, intCol + 1)
                Assert.Equal(2, intShown)
                Assert.Equal("煮る", lst.fncGetText(intRow, intCol))

                StartTests.subToolClick(frm, "140")
                ' Saving writes the changed instruction into T_献立基本料理 for this draft number.
                Assert.Equal("煮る", CStr(db.fncGetQueryData("SELECT 調理指示 FROM T_献立基本料理 WHERE " & strKey).Rows(0)(0)))
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    ''' <summary>原案 prm_intNo（2024年4月の昼、食種・枝番も同じ番号）に料理 1 品（調理指示つき）と食品 1 つを入れ、原案画面のキーを返す</summary>
    Private Shared Function fncLoadDraft(ByVal prm_intNo As Integer, ByVal prm_strRyo As String, ByVal prm_strSiji As String, ByVal prm_strShn As String, ByVal prm_intHitori As Integer) As clsShard.srtPrmKey
        ' Only this condition embeds the number directly. The other statements use {0} for the
        ' number and {1} for the per-person amount, filled by String.Format at the end. Names are
        ' joined into those strings before formatting, so they must not contain { or }.
        Dim strKey As String = "献立原案番号 = " & prm_intNo
        ' Example: fncLoadDraft(963, …, 25) formats the food insert as VALUES (963, '202404', 2,
        ' 963, 963, 1, 1, 1, 96, 963, '', 1, 1, 25, 25, 1).
        Call New clsDbMain().fncDbExec({"DELETE FROM M_献立原案番号 WHERE " & strKey, "INSERT INTO M_献立原案番号 (献立原案番号, 献立原案名) VALUES ({0}, '試験原案')",
                      "DELETE FROM M_献立枝番 WHERE 献立枝番 = {0}", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES ({0}, '原案枝')",
                      "DELETE FROM M_食品 WHERE 食品群 = 96 AND 食品コード = {0}",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (96, {0}, '', 96, {0}, '" & prm_strShn & "', 'g', 1, 0.5)",
                      "DELETE FROM T_献立基本 WHERE " & strKey, "DELETE FROM T_献立基本料理 WHERE " & strKey, "DELETE FROM T_献立基本食品 WHERE " & strKey,
                      "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数) VALUES ({0}, '202404', 2, {0}, {0}, 1, 1)",
                      "INSERT INTO T_献立基本料理 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 明細数, 料理名, 調理指示) VALUES ({0}, '202404', 2, {0}, {0}, 1, 1, 1, '" & prm_strRyo & "', '" & prm_strSiji & "')",
                      "INSERT INTO T_献立基本食品 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 連番, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 料理内表示番号) " &
                      "VALUES ({0}, '202404', 2, {0}, {0}, 1, 1, 1, 96, {0}, '', 1, 1, {1}, {1}, 1)"}.Select(Function(q) String.Format(q, prm_intNo, prm_intHitori)).ToArray())
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' For a draft, kon_day holds the year-month "202404" rather than a full date. kon_no 1
        ' matches 献立番号, and the meal type and branch equal the draft number, as in the inserted
        ' rows.
        key.kon_gen_no = prm_intNo : key.kon_day = "202404" : key.time_div = 2 : key.shokusyu_kbn = prm_intNo : key.eda = CStr(prm_intNo) : key.kon_no = 1 : key.kon_kind = clsEnum.e_kon_kind.genan
        Return key
    End Function

End Class
