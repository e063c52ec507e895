Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 献立画面（原案・予定・実績）のグラフ、栄養価合計、実績使用量、栄養価タブ、食数タブ、献立再利用のテスト（施設 1601、2016年）
''' </summary>
Public Class KonScreenTests

    ''' <summary>表示されたメッセージ（本文）とプレビューの表のセル</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>メッセージには先頭のボタンで答え、プレビューはセルを読んで閉じる</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' A WinForms Timer tick is handled by whichever message loop is running, including a modal
        ' dialog's, so this handler can act while a button click in the test is still blocked
        ' inside a dialog. Each tick hands pri_msgs and this per-form callback to
        ' ScreenTests.subAnswerAll.
        ScreenTests.subAnswerAll(pri_msgs,
            Sub(frm)
                ' Only visible previews are read. A preview closed on an earlier tick is no longer
                ' Visible, so its rows are not added twice.
                If TypeOf frm Is frmBasePreview AndAlso frm.Visible Then
                    ' fncAll walks the whole control tree, so grids nested inside panels or tabs
                    ' of the preview are found too.
                    For Each grd In fncAll(frm).OfType(Of DataGridView)()
                        ' Each grid row becomes one string with its cells joined by "|". For
                        ' example, cells "a", 280 and Nothing give "a|280|", because CStr(Nothing)
                        ' is "". The tests then match fragments such as "|280|".
                        pri_msgs.AddRange(From r As DataGridViewRow In grd.Rows Select String.Join("|", From c As DataGridViewCell In r.Cells Select CStr(c.Value)))
                    Next
                    ' Closing it after reading makes it invisible, which keeps the next tick from
                    ' reading it again.
                    frm.Close()
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' Depth-first and lazy. Each child is yielded, followed by all of its descendants, and prm_ctl
    ''' itself is not included. For example, a form holding panel P that holds grid G yields P, then
    ''' G.
    ''' </summary>
    Private Shared Function fncAll(ByVal prm_ctl As Control) As IEnumerable(Of Control)
        Return prm_ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(fncAll(c)))
    End Function

    ''' <summary>施設・食品（栄養価付き）と予定・実績献立（20160410 昼 食種1 枝番1）を入れる</summary>
    Private Shared Sub subLoadMenu()
        ' Every row is deleted by its fixed key before it is inserted, so the tests can run again
        ' on the same database without key clashes. The food has 栄養価1 350 and 栄養価3 6 per 100 g. At
        ' 80 g per person that gives the 280 and the 4.8 the tests expect.
        Dim db As New clsDbMain
        Dim lst As New List(Of String) From {
            "DELETE FROM M_施設 WHERE 施設番号 = 1601", "INSERT INTO M_施設 (施設番号, 施設名) VALUES (1601, '十六小学校')",
            "DELETE FROM M_食種 WHERE 食種区分 = 16", "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (16, '十六食', 16)",
            "DELETE FROM M_献立枝番 WHERE 献立枝番 = 16", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (16, '十六枝')",
            "DELETE FROM M_食品 WHERE 食品群 = 16", "DELETE FROM M_食品成分 WHERE 食品成分群 = 16",
            "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (16, 1601, '', 16, 1601, '十六米', 'g', 1, 0.4)",
            "INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 栄養価1, 栄養価3, 栄養価7, 栄養価11) VALUES (16, 1601, '', '十六米', 350, 6, 1, 77)"}
        ' The kind is concatenated into the table names, so identical menus go into the T_献立予定
        ' tables and the T_献立実績 tables. Each menu is facility 1601, time 2, type 16, branch 16,
        ' day 20160410, with one dish holding food 1601 at 80 g per person and 使用量1 8.
        For Each strKind In {"予定", "実績"}
            lst.AddRange({"DELETE FROM T_献立" & strKind & " WHERE 施設番号 = 1601", "DELETE FROM T_献立" & strKind & "料理 WHERE 施設番号 = 1601", "DELETE FROM T_献立" & strKind & "食品 WHERE 施設番号 = 1601",
                          "INSERT INTO T_献立" & strKind & " (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (1601, 2, 16, 16, '20160410', 1)",
                          "INSERT INTO T_献立" & strKind & "料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (1601, 2, 16, 16, '20160410', 1, 1, '十六ごはん')",
                          "INSERT INTO T_献立" & strKind & "食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                          "VALUES (1601, 2, 16, 16, '20160410', 1, 0, 1, 16, 1601, '', 1, 1, 80, 80, 8, 1)"})
        Next
        ' The draft is number 16, month 201604, menu number 5, with the same food at 80 g. The
        ' draft tests open exactly these keys through kon_gen_no and kon_no.
        lst.AddRange({"DELETE FROM M_献立原案番号 WHERE 献立原案番号 = 16", "INSERT INTO M_献立原案番号 (献立原案番号, 献立原案名) VALUES (16, '十六原案')",
                      "DELETE FROM T_献立基本 WHERE 献立原案番号 = 16", "DELETE FROM T_献立基本料理 WHERE 献立原案番号 = 16", "DELETE FROM T_献立基本食品 WHERE 献立原案番号 = 16",
                      "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数) VALUES (16, '201604', 2, 16, 16, 5, 1)",
                      "INSERT INTO T_献立基本料理 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 明細数, 料理名) VALUES (16, '201604', 2, 16, 16, 5, 1, 1, '十六原案ごはん')",
                      "INSERT INTO T_献立基本食品 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 連番, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 料理内表示番号) " &
                      "VALUES (16, '201604', 2, 16, 16, 5, 1, 1, 16, 1601, '', 1, 1, 80, 80, 1)"})
        ' The statements run in list order, so each DELETE comes before the INSERT for the same
        ' key.
        db.fncDbExec(lst.ToArray)
    End Sub

    <Fact>
    Public Sub DraftPfcGraphShowsTheMenu()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        ' The standard-value row below is only inserted when the first facility's class has no row
        ' yet. The class and 個付 rows are likewise only inserted when missing. All three are
        ' removed in Finally by their test names, so pre-existing rows stay untouched.
        Dim db As New clsDbMain
        '原案の画面は先頭の施設の施設区分の基準値と比べる
        db.fncDbExec({"DELETE FROM M_基準値 WHERE 名称 = '十六基準'", "INSERT INTO M_基準値 (施設番号, 食種区分, 施設区分, 一人分量, P基準値, F基準値, C基準値, 名称, 栄養価1) SELECT TOP 1 0, 0, S.施設区分, 500, 15, 25, 60, '十六基準', 650 FROM M_施設 S WHERE NOT EXISTS (SELECT * FROM M_基準値 B WHERE B.施設番号 = 0 AND B.食種区分 = 0 AND B.棟番号 = 0 AND B.施設区分 = S.施設区分) ORDER BY S.施設番号",
                      "INSERT INTO M_施設区分 (施設区分名, 施設区分) SELECT TOP 1 '十六区分', 施設区分 FROM M_施設 WHERE 施設区分 NOT IN (SELECT 施設区分 FROM M_施設区分) ORDER BY 施設番号",
                      "INSERT INTO M_個付設定 (個付番号, 個付表示名) SELECT 0, '十六個付' WHERE NOT EXISTS (SELECT * FROM M_個付設定)"})
        ' For a draft, kon_day holds the month "201604" rather than a full date. kon_no 5 picks
        ' the T_献立基本 menu seeded by subLoadMenu.
        key.kon_gen_no = 16 : key.kon_day = "201604" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_no = 5 : key.kon_kind = clsEnum.e_kon_kind.genan
        ' The timer starts before the form opens, because opening may already raise messages.
        ' Using disposes it at the end, which stops the answering.
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
            Try
                ' The preview opened by btnPfc is read by subAnswer into pri_msgs before it
                ' closes.
                ScreenTests.fncFind(Of Button)(frm, "btnPfc").PerformClick()
                Assert.Contains(pri_msgs, Function(s) s.Contains("|280|"))  'エネルギー 350 kcal/100 g × 80 g
            Finally
                ' The form is closed before cleanup, so the cleanup always runs even when the
                ' assertion fails.
                frm.Close()
                db.fncDbExec({"DELETE FROM M_基準値 WHERE 名称 = '十六基準'", "DELETE FROM M_施設区分 WHERE 施設区分名 = '十六区分'", "DELETE FROM M_個付設定 WHERE 個付表示名 = '十六個付'"})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ServedMenuTakesTheActualUseFromItsTab()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        ' For a served menu the key carries the facility as a string and the full date.
        key.sisetu = "1601" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_day = "20160410" : key.kon_kind = clsEnum.e_kon_kind.jisseki
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Try
                '実績使用量入力タブで、実績使用量の欄（8.00）まで横に送ると画面に入る
                frm.Controls.Find("tabMain", True).OfType(Of TabControl)().First().SelectedIndex = 1
                ' DoEvents lets the new tab lay out its list before any cell text is read.
                Application.DoEvents()
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                ' The food row is found among the first four rows by its name in column 13. If it
                ' is absent, First throws and the test fails.
                Dim intRow As Integer = Enumerable.Range(0, 4).First(Function(r) lst.fncGetText(r, 13) = "十六米")
                ' The seeded 使用量1 8 shows as "8.00". Locked cells that show the same text are
                ' skipped, so the found column is the editable actual-use column.
                Dim intCol As Integer = Enumerable.Range(0, 30).First(Function(c) lst.fncGetText(intRow, c) = "8.00" AndAlso Not lst.fncGetCellLock(intRow, c))
                ' The column is scrolled to the left edge of the viewport. Its rectangle must then
                ' be non-empty and end within the client width, meaning the cell is really on
                ' screen.
                spd.SetViewportLeftColumn(0, intCol)
                Dim rect = spd.GetCellRectangle(0, 0, intRow, intCol)
                Assert.True(Not rect.IsEmpty AndAlso rect.Right <= spd.ClientSize.Width, "cell: " & rect.ToString)

                '8500 g を入れて保存すると、そのまま保存される
                lst.subSetActiveCell(intRow, intCol)
                ' Opening the editor, typing and closing the editor commits the text to the cell,
                ' as a user's edit would.
                lst.subSetCellEditing(True)
                spd.EditingControl.Text = "8500"
                lst.subSetCellEditing(False)
                ' Tool "140" is the save tool that these screens use.
                StartTests.subToolClick(frm, "140")
                ' Only one food row exists for 1601, so Rows(0) is that row. The typed 8500 is
                ' expected back unchanged as 8500.
                Assert.Equal(8500D, CDec(New clsDbMain().fncGetQueryData("SELECT 使用量1 FROM T_献立実績食品 WHERE 施設番号 = 1601").Rows(0)(0)))
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ServedMenuKeepsTheLeftoverOfItsDish()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        '出来上がり重量 10 kg の料理 1 と出来上がり重量のない料理 2（施設 2601）
        Dim db As New clsDbMain
        ' A separate facility, 2601, on 20260410 keeps these two dishes apart from the 1601 menu.
        Dim lstSql As New List(Of String) From {"DELETE FROM M_施設 WHERE 施設番号 = 2601", "INSERT INTO M_施設 (施設番号, 施設名) VALUES (2601, '二六小学校')", "DELETE FROM T_献立実績 WHERE 施設番号 = 2601", "DELETE FROM T_献立実績料理 WHERE 施設番号 = 2601", "DELETE FROM T_献立実績食品 WHERE 施設番号 = 2601",
                      "INSERT INTO T_献立実績 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (2601, 2, 16, 16, '20260410', 2)"}
        For Each intRyo In {1, 2}
            ' 出来上がり重量 is (2 - intRyo) * 10, which gives dish 1 a weight of 10 and dish 2 a weight
            ' of 0. Each dish has one food whose 連番 equals its dish number.
            lstSql.AddRange({"INSERT INTO T_献立実績料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名, 出来上がり重量) VALUES (2601, 2, 16, 16, '20260410', " & intRyo & ", 1, '二六料理', " & (2 - intRyo) * 10 & ")",
                             "INSERT INTO T_献立実績食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                             "VALUES (2601, 2, 16, 16, '20260410', " & intRyo & ", 0, " & intRyo & ", 16, 1601, '', 1, 1, 80, 80, 8, 1)"})
        Next
        db.fncDbExec(lstSql.ToArray)
        key.sisetu = "2601" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_day = "20260410" : key.kon_kind = clsEnum.e_kon_kind.jisseki
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjJsk)("frmEditKonAdjJsk", key)
            Try
                '残食入力タブで、各料理の残食量（出来上がり重量の右）に 2 kg と 3 kg を入れる
                frm.Controls.Find("tabMain", True).OfType(Of TabControl)().First().SelectedIndex = 3
                Application.DoEvents()
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                ' Row 1 is dish 1's row. Its first "10.00" is the finished weight, and the
                ' leftover column is the next one to the right.
                Dim intCol As Integer = Enumerable.Range(0, 80).First(Function(c) lst.fncGetText(1, c) = "10.00") + 1
                For Each intRow In {1, 3}
                    lst.subSetActiveCell(intRow, intCol)
                    lst.subSetCellEditing(True)
                    ' intRow \ 2 + 2 gives 2 for row 1 (1 \ 2 = 0) and 3 for row 3 (3 \ 2 = 1).
                    spd.EditingControl.Text = CStr(intRow \ 2 + 2)
                    lst.subSetCellEditing(False)
                Next
                ' For dish 1, 2 of 10 kg gives a rate of 2 / 10 = 20.0 %. Row 3, the dish without
                ' a finished weight, is expected to show 0.00 and 0.0 even though 3 was typed.
                Assert.Equal("2.00|20.0|0.00|0.0", String.Join("|", {lst.fncGetText(1, intCol), lst.fncGetText(1, intCol + 1), lst.fncGetText(3, intCol), lst.fncGetText(3, intCol + 1)}))

                '保存すると、出来上がり重量 10 kg はそのままに残食量と残食率が入る
                StartTests.subToolClick(frm, "140")
                Dim dt = db.fncGetQueryData("SELECT 出来上がり重量, 残食量, 残食率 FROM T_献立実績料理 WHERE 施設番号 = 2601 ORDER BY 料理番号")
                ' CDec(...).ToString("0.##") drops trailing zeros, so 10.00 becomes "10" and 20.0
                ' becomes "20". Rows are joined by ";" in dish order.
                Assert.Equal("10|2|20;0|0|0", String.Join(";", From r As DataRow In dt.Rows Select String.Join("|", r.ItemArray.Select(Function(v) CDec(v).ToString("0.##")))))
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PlannedMenuSumsTheNutrientsInTheMonthlyPlan()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        Dim db As New clsDbMain
        ' Output nutrient 3 is enabled for report 510 only for the length of this test. Finally
        ' removes every 510 row again.
        db.fncDbExec({"INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序) VALUES (510, 1, 3, 1)"})
        Try
            key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_KondatePlanList : key.time_div = 2 : key.shokusyu_kbn = 16
            ' The arguments are the report class, the facility code and name, the branch, an empty
            ' value and the month. The rows that come back are matched by fragments.
            Dim rows = ReportTests.fncPrintBook(key, "clsPrintKonPlanList", "1601", "十六小学校", "16", "", "201604")
            '予定献立の栄養価合計（80 g × 6 g/100 g）
            Assert.Contains("Page1!4.8||g", rows)
        Finally
            db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 510"})
        End Try
    End Sub

    <Fact>
    Public Sub CountTabKeepsTheDecimalRate()
        ' 80 g × 6 / 100 = 4.8 for nutrient 3.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        Dim db As New clsDbMain
        ' Grade 1 has 40 people from 20160401 with conversion rate 1.1, which gives the 40 × 1.1 =
        ' 44 the count tab must show.
        db.fncDbExec({"DELETE FROM M_食数設定区分 WHERE 設定区分 = 1616", "INSERT INTO M_食数設定区分 (設定区分, 設定区分名) VALUES (1616, '十六')",
                      "DELETE FROM M_学年クラス WHERE 施設番号 = 1601", "INSERT INTO M_学年クラス (施設番号, 学年番号, クラス番号, 学年名) VALUES (1601, 1, 1, '十六年')",
                      "DELETE FROM M_換算率 WHERE 施設番号 = 1601", "INSERT INTO M_換算率 (施設番号, 換算率, 食種番号, 学年番号) VALUES (1601, 1.1, 16, 1)",
                      "DELETE FROM T_食数基本 WHERE 施設番号 = 1601",
                      "INSERT INTO T_食数基本 (施設番号, 時間区分, 食種区分, 献立枝番, 適応開始日, 学年番号, クラス番号, 設定区分, 曜日区分, 人数, 食種番号) VALUES (1601, 2, 16, 16, '20160401', 1, 1, 1616, 0, 40, 16)"})
        key.sisetu = "1601" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_day = "20160410" : key.kon_kind = clsEnum.e_kon_kind.yotei
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjYti)("frmEditKonAdjYti", key)
        Try
            '食数タブ：換算率 1.1 と換算人数 40 × 1.1 = 44
            Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdSsuSet")
            ' The first three rows are each joined over their first five columns. The expected
            ' fragment may sit anywhere in any of them.
            Dim rows = Enumerable.Range(0, 3).Select(Function(r) String.Join("|", Enumerable.Range(0, 5).Select(Function(c) lst.fncGetText(r, c)))).ToList()
            Assert.Contains(rows, Function(s) s.Contains("十六年|40|1.10|44.00"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NutrientTabShowsTheMenuTotals()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        Dim db As New clsDbMain
        '栄養価列（101）と主要栄養価（100）にエネルギー
        db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 IN (100, 101)",
                      "INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序) VALUES (101, 1, 1, 1)",
                      "INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序) VALUES (100, 1, 1, 1)"})
        key.kon_gen_no = 16 : key.kon_day = "201604" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_no = 5 : key.kon_kind = clsEnum.e_kon_kind.genan
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
        Try
            'No の欄の数字はスピンボタンの下に隠れない
            Dim nud = fncAll(frm.Controls.Find("uscKonNo", True)(0)).OfType(Of NumericUpDown)().First()
            ' The spin box shows 5, which is the kon_no in the key.
            Assert.Equal("5", nud.Text)
            ' In a NumericUpDown, Controls(0) is the up/down button pair and Controls(1) is the
            ' edit box. The edit box must end at or left of the buttons.
            Assert.True(nud.Controls(1).Right <= nud.Controls(0).Left)

            '栄養価タブ：合計行（一覧のすぐ下、画面の中）と主要栄養価に 280 kcal
            frm.Controls.Find("tabMain", True).OfType(Of TabControl)().First().SelectedIndex = 1
            Application.DoEvents()
            ' Total row 0 holds the per-person grams in column 0 (80) and the energy in column 1
            ' (280).
            Dim tot = frm.Controls.Find("spdListTotal", True).OfType(Of uscComList)().First()
            Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
            ' Both rectangles are mapped through screen coordinates into the form's client
            ' coordinates, so they can be compared with each other and with ClientSize.
            Dim rctTot = frm.RectangleToClient(tot.RectangleToScreen(tot.ClientRectangle))
            Assert.Equal({"80", "280"}, {tot.fncGetText(0, 0), tot.fncGetText(0, 1)})
            ' The top of the total row may overlap the list's bottom by at most one pixel, and the
            ' whole total row must fit inside the client height.
            Assert.InRange(rctTot.Top, frm.RectangleToClient(lst.RectangleToScreen(lst.ClientRectangle)).Bottom - 1, frm.ClientSize.Height - rctTot.Height)
            ' lblEiyoVal1 shows the main nutrient enabled by setting 100.
            Assert.Equal("280", frm.Controls.Find("lblEiyoVal1", True)(0).Text)
        Finally
            frm.Close()
            db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 IN (100, 101)"})
        End Try
    End Sub

    <Fact>
    Public Sub NutrientTotalsStandUnderTheirHeadings()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        Dim db As New clsDbMain
        '栄養価列（101）に月報の 13 栄養価（先頭がエネルギー）：一覧は横に送れる
        db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 101",
                      "INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序) SELECT 101, デフォルト区分, 出力栄養価番号, 表示順序 FROM M_出力栄養価設定 WHERE 画面帳票番号 = 546"})
        ' One key serves all three forms: kon_gen_no and kon_no are used by the draft, sisetu by
        ' the planned and served forms.
        key.kon_gen_no = 16 : key.kon_no = 5 : key.sisetu = "1601" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16"
        Try
            For Each strFrm In {"frmEditKonAdjGen", "frmEditKonAdjYti", "frmEditKonAdjJsk"}
                key.kon_day = If(strFrm.EndsWith("Gen"), "201604", "20160410")
                Using tmr As New Timer With {.Interval = 300}
                    AddHandler tmr.Tick, AddressOf subAnswer
                    tmr.Start()
                    ' All three forms are opened through their common base type, so the same
                    ' checks apply to each.
                    Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjOrg)(strFrm, key)
                    Try
                        frm.Controls.Find("tabMain", True).OfType(Of TabControl)().First().SelectedTab = ScreenTests.fncFind(Of TabPage)(frm, "tabPageEiyoka")
                        Application.DoEvents()
                        Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                        Dim tot = ScreenTests.fncFind(Of uscComList)(frm, "spdListTotal")
                        '米の行の一人分量 80 g の列が合計の 0 列。合計の各列の左端は一覧の同じ列の左端と同じ x
                        Dim intRow As Integer = Enumerable.Range(0, 4).First(Function(r) lst.fncGetText(r, 13).Trim = "十六米")
                        ' The first visible column showing 80 on the rice row is the per-person
                        ' column. It lines up with total column 0.
                        Dim intHitori As Integer = Enumerable.Range(0, lst.Prp_ColCnt).First(Function(c) lst.fncGetColVisible(c) AndAlso lst.fncGetText(intRow, c) = "80")
                        ' fncX returns the screen x of a cell's left edge, so cells of two
                        ' different lists can be compared directly.
                        Dim fncX = Function(prm_lst As uscComList, prm_row As Integer, prm_col As Integer) prm_lst.PointToScreen(prm_lst.fncGetCellRectangle(prm_row, prm_col).Location).X
                        ' The check runs unscrolled and again scrolled to intHitori + 4. With
                        ' intHitori 20, the second pass compares list columns 24 and 25 against
                        ' total columns 4 and 5. Total column j sits under list column intHitori +
                        ' j.
                        For Each intLeft In {0, intHitori + 4}
                            lst.subSetLeftCol(intLeft)
                            Application.DoEvents()
                            Dim intCol As Integer = Math.Max(intLeft, intHitori)
                            ' strFrm appears in both arrays, so a failing comparison names the
                            ' form it happened in.
                            Assert.Equal({strFrm, "280", fncX(lst, intRow, intCol), fncX(lst, intRow, intCol + 1)}, {strFrm, tot.fncGetText(0, 1), fncX(tot, 0, intCol - intHitori), fncX(tot, 0, intCol + 1 - intHitori)})
                        Next
                    Finally
                        frm.Close()
                    End Try
                End Using
            Next
        Finally
            db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 101"})
        End Try
    End Sub

    <Fact>
    Public Sub DraftScreenReusesAServedOrPlannedMenu()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        key.kon_gen_no = 16 : key.kon_day = "201604" : key.time_div = 2 : key.shokusyu_kbn = 16 : key.eda = "16" : key.kon_no = 5 : key.kon_kind = clsEnum.e_kon_kind.genan
        ' strFirst records the facility the selection list showed before the pick.
        Dim strFirst As String = ""
        '献立一覧は先頭の施設で開く。利用者は十六小学校を選び、先頭の献立を選ぶ
        Dim subPick As EventHandler =
            Sub(sender, e)
                ' ToList takes a snapshot, because the invoked selection may close the form while
                ' OpenForms is being walked.
                For Each f In Application.OpenForms.OfType(Of frmBaseListSelKon)().Where(Function(x) x.Visible).ToList()
                    Dim cmb = fncAll(f.Controls.Find("uscSisetuCmb", True)(0)).OfType(Of ComboBox)().First()
                    strFirst = cmb.Text
                    cmb.SelectedIndex = Enumerable.Range(0, cmb.Items.Count).First(Function(i) cmb.GetItemText(cmb.Items(i)).Contains("十六小学校"))
                    ' subOvrListSelMain is non-public and declared on frmBaseListSelOrg, so it is
                    ' reached by reflection on that type and called with 0 as its only argument.
                    GetType(frmBaseListSelOrg).GetMethod("subOvrListSelMain", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {0})
                Next
            End Sub
        Using tmr As New Timer With {.Interval = 300}
            ' Handlers run in the order they were added, so the pick happens before subAnswer on
            ' each tick.
            AddHandler tmr.Tick, subPick
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBaseEditKonAdjGen)("frmEditKonAdjGen", key)
            Try
                'ファイル > 献立再利用 > 実施献立
                Dim tls = frm.Controls.Find("tlsToolStrip", True).OfType(Of ToolStrip)().First()
                ' Only the first level of each drop-down is searched for the item tagged "181".
                tls.Items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(i) i.DropDownItems.Cast(Of ToolStripItem)()).First(Function(i) CStr(i.Tag) = "181").PerformClick()
                Application.DoEvents()
                Assert.Empty(pri_msgs)
                ' The first facility's name must appear in strFirst, which shows the list opened
                ' on it before the pick.
                Assert.Contains(New clsDbMain().fncGetQueryData("SELECT TOP 1 施設名 FROM M_施設 ORDER BY 施設番号").Rows(0)(0).ToString, strFirst)
                Dim lst = frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
                ' Rows 1 and 2 now hold the reused dish and food names, 十六ごはん rather than the
                ' draft's own 十六原案ごはん.
                Assert.Equal({"十六ごはん", "十六米"}, {lst.fncGetText(1, 13), lst.fncGetText(2, 13).Trim})
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

End Class
