Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' マスタ・設定画面（特記事項、出力アレルギー、アレルギー色、出力栄養価、利用者管理、一覧への入力）のテスト
''' </summary>
Public Class MasterScreenTests

    ''' <summary>画面上のグリッド本体</summary>
    Private Shared Function fncSpread(ByVal prm_ctl As Control) As FpSpread
        Return If(TryCast(prm_ctl, FpSpread), prm_ctl.Controls.Cast(Of Control).Select(Function(c) fncSpread(c)).FirstOrDefault(Function(c) c IsNot Nothing))
    End Function

    ''' <summary>画面の一覧（名前 spdList の uscComList）</summary>
    Private Shared Function fncList(ByVal prm_frm As Form) As uscComList
        Return prm_frm.Controls.Find("spdList", True).OfType(Of uscComList)().First()
    End Function

    ''' <summary>グリッドのセルを左クリックする</summary>
    Private Shared Sub subClickCell(ByVal prm_spd As FpSpread, ByVal prm_row As Integer, ByVal prm_col As Integer)
        ' Takes the cell's rectangle in the top-left row and column viewport (0, 0), in the grid's
        ' client coordinates. The point 3 pixels in from its corner falls inside the cell rather
        ' than on its border.
        Dim rc As Drawing.Rectangle = prm_spd.GetCellRectangle(0, 0, prm_row, prm_col)
        ' Calls the protected Control.OnMouseDown through reflection so the grid runs its own
        ' mouse-down handling without real input. Only the press is sent (left button, one click,
        ' no wheel delta), with no matching mouse-up.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(prm_spd, {New MouseEventArgs(MouseButtons.Left, 1, rc.X + 3, rc.Y + 3, 0)})
    End Sub

    ''' <summary>画面帳票番号 1717 の試験用帳票</summary>
    Private Shared Sub subAddReport(ByVal prm_db As clsDbMain)
        ' Deletes before inserting so a rerun still leaves exactly one row for report 1717, with
        ' output nutrient count and nutrient count both 10.
        prm_db.fncDbExec({"DELETE FROM M_画面帳票 WHERE 画面帳票番号 = 1717", "INSERT INTO M_画面帳票 (画面帳票番号, 画面帳票名, 出力栄養価数, 栄養価数) VALUES (1717, '試験帳票17', 10, 10)"})
    End Sub

    <Fact>
    Public Sub SpecialNoteIsAddedAndFoodCompositionsAreListedInTheFacilityEdition()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Deleting the whole group 17 first keeps reruns from stacking duplicate composition rows
        ' under code 1717.
        db.fncDbExec({"DELETE FROM M_食品構成 WHERE 食品構成グループコード = 17", "INSERT INTO M_食品構成 (食品構成名, 食品構成グループコード, 食品構成コード) VALUES ('試験構成17', 17, 1717)"})
        ' The screen number in the key decides which master the shared edit screen loads, so it
        ' must be set before opening.
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.g_tokki
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditMas)("frmEditMas", key)
        Try
            ' The selection list checked below expects this name paired with code 17 in its
            ' columns 1 and 2.
            fncList(frm).subSetValue(16, 2, "試験特記17")
            EditScreenTests.subUpdate(frm)
        Finally
            ' Closed in Finally so a failed save does not leave the form open for the next test.
            frm.Close()
        End Try
        ' Opens the selection list through clsCommon with a throwaway parent form, pumps messages
        ' so it is shown, and returns the newest instance. Last matters because two lists are open
        ' at once.
        Dim fncOpenList = Function(k As clsShard.srtPrmKey)
                              Call New clsCommon().subShowNextForm(New Form, "frmHListSelMas", k, False, False, True, False)
                              Application.DoEvents()
                              Return Application.OpenForms.OfType(Of frmHListSelMas)().Last()
                          End Function
        ' The first list is opened for the special-note number; the key is then switched to food
        ' composition for the second. Both stay open until the Finally below.
        Dim lstTokki = fncOpenList(key)
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.g_shnksi
        Dim lstKsi = fncOpenList(key)
        Try
            ' Reads columns 1 and 2 of the first 30 rows as "code|name". For example, a row with
            ' 17 and 試験特記17 gives "17|試験特記17".
            Dim fncRows = Function(f As Form) Enumerable.Range(0, 30).Select(Function(r) fncList(f).fncGetText(r, 1) & "|" & fncList(f).fncGetText(r, 2)).ToList()
            Assert.Contains("17|試験特記17", fncRows(lstTokki))
            Assert.Contains("1717|試験構成17", fncRows(lstKsi))
        Finally
            lstTokki.Close()
            lstKsi.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AllergyOutputSettingReadsBackTheTickedItem()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        subAddReport(db)
        ' The item is inserted with display flag 0, and the report's old output settings are
        ' cleared, so the read after saving sees only what this test ticked.
        db.fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード = 17", "INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード, 表示フラグ) VALUES ('試験17', 17, 0)",
                      "DELETE FROM M_出力アレルギー設定 WHERE 画面帳票番号 = 1717"})
        key.gmn_prt_no = 1717
        ' Treats the grid as blocks of three columns and searches the first column of each block
        ' (0, 3, 6, …) for code "17". With 9 columns, Prp_ColCnt \ 3 = 3 gives columns 0, 3 and 6.
        ' First throws if the code is not shown.
        Dim fncCell = Function(l As uscComList) Enumerable.Range(0, l.Prp_RowCnt).SelectMany(Function(r) Enumerable.Range(0, l.Prp_ColCnt \ 3).Select(Function(b) New Drawing.Point(b * 3, r))).First(Function(p) l.fncGetText(p.Y, p.X) = "17")
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditAllergySet)("frmEditAllergySet", key)
        Try
            Dim lst = fncList(frm)
            Dim p = fncCell(lst)
            ' The tick box sits one column to the right of the code.
            lst.subSetValue(p.Y, p.X + 1, True)
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        ' Row 0 must be report 1717 with item 17; the table was emptied for 1717 above, so this
        ' row can only come from the save.
        Assert.Equal("1717|17", String.Join("|", db.fncGetQueryData("SELECT 画面帳票番号, アレルギー項目コード FROM M_出力アレルギー設定 WHERE 画面帳票番号 = 1717").Rows(0).ItemArray))
        ' Reopening proves the screen reads the saved tick back, not just that it was written.
        frm = ScreenTests.fncOpen(Of frmBaseEditAllergySet)("frmEditAllergySet", key)
        Try
            Dim lst = fncList(frm)
            Dim p = fncCell(lst)
            Assert.True(CBool(lst.fncGetValue(p.Y, p.X + 1)))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AllergyColoursOpenAndAreKeptWhenTheItemsAreSaved()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード = 17", "INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード, 表示フラグ, 表示色, 表示記号) VALUES ('試験17', 17, 1, '#FF0000', 'Z')"})
        Dim frmColor = ScreenTests.fncOpen(Of frmBaseAllergyColorSet)("frmAllergyColorSet", key)
        Try
            Dim lst = fncList(frmColor)
            ' The colour is held in the tag of column 2, not in its text, so the tags of every row
            ' whose code column reads "17" are collected.
            Assert.Contains("#FF0000", Enumerable.Range(0, lst.Prp_RowCnt).Where(Function(r) lst.fncGetText(r, 0) = "17").Select(Function(r) CStr(lst.fncGetTag(r, 2))))
        Finally
            frmColor.Close()
        End Try
        ' The item master is opened and saved with no edits. Colour and symbol must survive, which
        ' the next assertion checks.
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.m_arlkmk
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditMas)("frmEditMas", key)
        Try
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Assert.Equal("#FF0000|Z", String.Join("|", db.fncGetQueryData("SELECT 表示色, 表示記号 FROM M_アレルギー項目 WHERE アレルギー項目コード = 17").Rows(0).ItemArray))
        ' The row with code pub_AlrFukusuCd must exist exactly once after the save: neither lost
        ' nor duplicated.
        Assert.Equal(1, db.fncGetQueryData("SELECT * FROM M_アレルギー項目 WHERE アレルギー項目コード = " & clsShard.pub_AlrFukusuCd).Rows.Count)
    End Sub

    ''' <summary>入所者変更一覧（施設版）の変更前の欄：空のアレルギー欄（0）は重複色の行（コード 0）の名前にならない</summary>
    <Fact>
    Public Sub ResidentChangeListLeavesAnEmptyAllergySlotBlank()
        Dim key = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hNyushosyaChangeList
        ' pub_PkgInfo is shared global state, so the product kind is saved and restored in Finally
        ' to keep other tests on their own edition.
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            Dim lstRows = ReportTests.fncPrintBook(key, "clsHPrintNyuushoshaChgList", "2201", "試験施設A", "1,3,5", "20220110", "0", "", "0")
            ' The printed rows are joined into the failure message so a wrong name in the before
            ' column is visible at once.
            Assert.True(lstRows.Any(Function(r) r.Contains("試験卵")) AndAlso Not lstRows.Any(Function(r) r.Contains("重複")), String.Join(" / ", lstRows))
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Sub

    <Fact>
    Public Sub ChosenOutputNutrientsReadBack()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        subAddReport(db)
        ' Clearing report 1717's nutrient settings makes row 0 of the chosen list below the
        ' protein just ticked.
        db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 1717"})
        key.gmn_prt_no = 1717
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditEiyo)("frmEditEiyo", key)
        Try
            ScreenTests.fncFind(Of uscEiyokaList)(frm, "spdListEiyo").subEiyokaSelChecked(CInt(clsEnum.e_eiyo_no.tanpaku), True, True)
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        frm = ScreenTests.fncOpen(Of frmBaseEditEiyo)("frmEditEiyo", key)
        Try
            ' After reopening, the chosen list is filled from the saved setting, so row 0, column
            ' 2 names protein.
            Assert.Contains("たんぱく", ScreenTests.fncFind(Of uscComList)(frm, "spdListSelect").fncGetText(0, 2))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MovingAnEmptyOutputRowToTheTopKeepsTheChosenNutrients()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' A separate report, 3472, keeps this test's settings apart from report 1717 used above.
        db.fncDbExec({"DELETE FROM M_画面帳票 WHERE 画面帳票番号 = 3472", "INSERT INTO M_画面帳票 (画面帳票番号, 画面帳票名, 出力栄養価数, 栄養価数) VALUES (3472, '試験帳票3472', 10, 10)",
                      "DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 3472"})
        key.gmn_prt_no = 3472
        Dim lstMsg As New List(Of String)
        ' The timer runs on the UI thread and keeps ticking while message boxes pump their modal
        ' loop. Any message is answered and recorded in lstMsg, so the test cannot hang.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub() ScreenTests.subAnswerAll(lstMsg)
        tmr.Start()
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditEiyo)("frmEditEiyo", key)
        Try
            ScreenTests.fncFind(Of uscEiyokaList)(frm, "spdListEiyo").subEiyokaSelChecked(CInt(clsEnum.e_eiyo_no.KCAL), True, True)
            ScreenTests.fncFind(Of uscEiyokaList)(frm, "spdListEiyo").subEiyokaSelChecked(CInt(clsEnum.e_eiyo_no.TANPAKU), True, True)
            '選んだ 2 項目の下の空き行で「先頭へ」を押しても、空き行は先頭に来ない
            ScreenTests.fncFind(Of uscComList)(frm, "spdListSelect").subSetActiveRow(3)
            ' With row 3 active (an empty row below the two chosen items), "move to top" must
            ' neither move the empty row nor raise a message.
            ScreenTests.fncFind(Of Button)(frm, "btnMoveTop").PerformClick()
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
            ' Stopped only after the form is closed, so messages raised during closing are still
            ' answered.
            tmr.Stop()
        End Try
        Assert.Empty(lstMsg)
        ' Ordered by display order, the saved numbers must be just the two chosen ones in their
        ' chosen order. An empty row moved to the top would change or break this sequence.
        Assert.Equal("1|3", String.Join("|", db.fncGetQueryData("SELECT 出力栄養価番号 FROM M_出力栄養価設定 WHERE 画面帳票番号 = 3472 ORDER BY 表示順序").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString)))
    End Sub

    <Fact>
    Public Sub OutputNutrientsOfTheMonthlyMenuAreAsManyAsItsFourPlaces()
        Dim key = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_GekkanKondate
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditEiyo)("frmEditEiyo", key)
        Try
            ' The monthly menu report limits the choice to 4 nutrients, shown in the count label.
            Assert.Equal("選択可能項目数： 4", ScreenTests.fncFind(Of lblLabel)(frm, "lblSelMaxSu").Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PasswordButtonOfUserManagementSetsANewPassword()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditUserKanri)("frmEditUserKanri", key)
        ' Clicking the password cell opens the change dialog modally and blocks, so this timer
        ' polls every 100 ms for the visible dialog and fills it in.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Application.OpenForms.OfType(Of frmBasePassChange)().FirstOrDefault()
                                 If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                 ' Stopped before filling in so a later tick cannot enter the same
                                 ' dialog again while OK is being handled.
                                 tmr.Stop()
                                 ScreenTests.fncFind(Of uscComText)(dlg, "uscNewPassWord_User").Prp_Text = "pw17"
                                 ScreenTests.fncFind(Of uscComText)(dlg, "uscNewPassWordChk_User").Prp_Text = "pw17"
                                 ScreenTests.fncFind(Of btnButton)(dlg, "btnOK_User").PerformClick()
                             End Sub
        Try
            Dim lst = fncList(frm)
            tmr.Start()
            ' Row 0, column 5 is the password button cell. The click returns only after the timer
            ' handler has pressed OK.
            subClickCell(fncSpread(lst), 0, 5)
            ' The new password is kept in the cell's tag rather than its text.
            Assert.Equal("pw17", CStr(lst.fncGetTag(0, 5)))
        Finally
            tmr.Stop()
            ' Clears the base form's protected edit flag through reflection before closing, since
            ' the dialog above changed the list.
            GetType(frmBaseEditOrg).GetField("pro_blnEditFlg", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, False)
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WholeMonthShowsInTheCalendarAndAClickedSaturdayReachesTheCallback()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim strDay As String = ""
        ' The callback receives the clicked day as a yyyyMMdd string and stores it in strDay.
        Dim frm As New frmBaseCalen("201701", Sub(k, d) strDay = d, True)
        frm.subShowForm(New Form, key, False, False)
        Application.DoEvents()
        Try
            Dim ctl As Control = frm.Controls.Find("uscCalender", True)(0)
            Dim spd = fncSpread(ctl)
            ' 最後の週の土曜（右下のセル）までスクロールバーに掛からずに見え、カレンダーは画面に収まる
            Dim rcView As Drawing.Rectangle = GridTests.fncViewRect(spd)
            ' January 2017 starts on a Sunday and fills five weeks of seven days. Row 4, column 6
            ' is therefore its last Saturday, the bottom-right cell.
            Dim rc As Drawing.Rectangle = spd.GetCellRectangle(0, 0, 4, 6)
            ' Height > 0 rules out a collapsed row; the containment check fails if a scroll bar
            ' covers any part of the cell.
            Assert.True(rc.Height > 0 AndAlso rcView.Contains(rc), rc.ToString & " / " & rcView.ToString)
            Assert.True(frm.ClientRectangle.Contains(ctl.Bounds))
            ' Rows start on Sunday in column 0, so the fourth row's Saturday is 7 + 7 + 7 + 7 =
            ' the 28th, giving "20170128".
            subClickCell(spd, 3, 6)
            Assert.Equal("20170128", strDay)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LetterTypedIntoAMasterGridCellEditsIt()
        Dim key = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.m_kirikata
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditMas)("frmEditMas", key)
        Try
            Dim spd = fncSpread(fncList(frm))
            ' Builds a Windows WM_CHAR message carrying the letter f, addressed to the grid's
            ' handle.
            Dim msg As Message = Message.Create(spd.Handle, &H102, New IntPtr(AscW("f"c)), IntPtr.Zero)
            ' False means the grid did not swallow the key as a command key, so the letter goes on
            ' to edit the cell.
            Assert.False(spd.PreProcessMessage(msg))
        Finally
            frm.Close()
        End Try
    End Sub

End Class
