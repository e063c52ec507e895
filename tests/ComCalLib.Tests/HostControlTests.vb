Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' ホストだけが使うコントロール一つに一つ：画面に置き、公開の呼び出しで動かす
''' </summary>
Public Class HostControlTests

    ''' <summary>コントロールを見えるフォームに置く（ハンドルとレイアウトを作る）</summary>
    Private Shared Function fncHost(Of T As Control)(ByVal prm_ctl As T) As T
        ' The form is shown so the control gets a handle and a layout. It is never disposed here;
        ' each test closes it in Finally through FindForm.
        Dim frm As New Form
        frm.Controls.Add(prm_ctl)
        frm.Show()
        Application.DoEvents()
        Return prm_ctl
    End Function

    <Fact>
    Public Sub DishButtonsReportTheDishesAndTheChosenIntake()
        Dim usc = fncHost(New uscRyoBtn)
        Try
            usc.subSetInit()
            ' Index 0 of the name array is an empty slot; dishes start at 1. The first argument,
            ' 2, is the dish count, so "みそ汁" is the last dish in use.
            usc.subSetRyoInfo(2, {"", "ごはん", "みそ汁"})
            ' Decimal(12) has indexes 0 to 12. Slot 0 is left unused so the indexes line up with
            ' the 1-based dishes.
            Dim decRyou(12) As Decimal
            For i As Integer = 1 To 12 : decRyou(i) = 1D : Next
            decRyou(2) = 0.5D
            usc.subSetSesshuSelected(decRyou)
            ' Skip(1) drops slot 0. Dishes 1 and 2 are enabled, and dish 3 is not because only 2
            ' dishes were set.
            Assert.Equal({True, True, False}, usc.fncGetRyoEnable().Skip(1).Take(3).ToArray)
            ' Dish 2 keeps its 0.5, showing the chosen intake comes back per dish.
            Assert.Equal({1D, 0.5D}, usc.fncGetSesshuRyou().Skip(1).Take(2).ToArray)
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    ''' <summary>摂取量の倍率が四つのどれでもない料理は、前の料理の選択でなく「全部」になる</summary>
    <Fact>
    Public Sub DishWithAnUnknownIntakeGetsAllNotTheDishBefore()
        Dim usc = fncHost(New uscRyoBtn)
        Try
            usc.subSetInit()
            usc.subSetRyoInfo(3, {"", "ごはん", "みそ汁", "お茶"})
            Dim decRyou(12) As Decimal
            ' Dish 3 is left at 0, which is none of the four multipliers. The assert expects 1 for
            ' it, not the 0.5 of dish 2 before it.
            decRyou(1) = 1D : decRyou(2) = 0.5D
            usc.subSetSesshuSelected(decRyou)
            Assert.Equal({1D, 0.5D, 1D}, usc.fncGetSesshuRyou().Skip(1).Take(3).ToArray)
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    ''' <summary>栄養価グラフ：項目が十より少なくても初期化できる</summary>
    <Fact>
    Public Sub NutrientGraphTakesFewerThanTenItems()
        Dim usc = fncHost(New uscEiyokaGraph)
        Try
            ' Three names with group sizes 1, 1 and 1 that add up to the name count. The later
            ' graph test uses 3, 3 and 4 for 10 names.
            usc.subSetInit({"エネルギー", "たんぱく質", "脂質"}, 1, 1, 1)
            Assert.Equal(3, usc.fncGetCategryCnt())
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CheckGroupAndToggleGroupReportTheirChoice()
        Dim chk = fncHost(New uscComChkGrp With {.Prp_BtnTitle1 = "朝", .Prp_BtnTitle2 = "昼", .Prp_BtnTitle3 = "夕"})
        Dim tgl = fncHost(New uscComMltSelTgl With {.Prp_BtnTitle1 = "月", .Prp_BtnTitle2 = "火", .Prp_BtnTitle3 = "水"})
        Try
            Dim lstChanged As New List(Of Integer)
            ' The event passes the button index. subSetCheck uses zero-based index 1, which is the
            ' second title, "昼", and it raises exactly one event.
            AddHandler chk.evtCheckedChanged, Sub(i) lstChanged.Add(i)
            chk.subSetCheck(1, True)
            Assert.Equal({1}, lstChanged)
            Assert.Equal("昼", chk.fncGetBtnSelectedTitle())
            Assert.Equal(3, chk.fncGetBntCnt())

            tgl.subSetSelectedIndex(0, 2)
            Dim intSel() As Integer = Nothing
            ' The selected indexes come back through the ByRef array, in ascending order, as
            ' passed to subSetSelectedIndex.
            tgl.subGetSelectedIndex(intSel)
            Assert.Equal({0, 2}, intSel)
        Finally
            chk.FindForm.Close()
            tgl.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ItemizedTextBoxesRaiseTheirChangeAndDatePickerTakesADate()
        Dim txt = fncHost(New uscComTextItemizeEx)
        Dim txt6 = fncHost(New uscComTextItemize)
        Dim dtp = fncHost(New dtpDateTimePicker)
        Try
            Dim lstChanged As New List(Of Object)
            AddHandler txt.evtTextChanged, Sub(s, e) lstChanged.Add(s)
            AddHandler txt6.evtTextChanged, Sub(s, e) lstChanged.Add(s)
            ' Setting Text on one inner box of each control raises that control's evtTextChanged
            ' with the inner box as sender. The list shows one event per box, in order.
            txt.txtTxt(11).Text = "12"
            txt6.txtTxt(6).Text = "6"
            Assert.Equal({txt.txtTxt(11), txt6.txtTxt(6)}, lstChanged)
            dtp.subSetValue(New Date(2026, 4, 20))
            ' Only the date part is compared, so any time of day kept in Value does not matter.
            Assert.Equal(New Date(2026, 4, 20), dtp.Value.Date)
        Finally
            txt.FindForm.Close()
            txt6.FindForm.Close()
            dtp.FindForm.Close()
        End Try
    End Sub

    ''' <summary>作ったばかりの日付ピッカーの年を一つ上げると、その日付になる</summary>
    <Fact>
    Public Sub FreshDatePickerTakesTheFirstChange()
        Dim dtp = fncHost(New dtpDateTimePicker)
        Try
            ' The new date is taken from the picker's own starting value, so the test does not
            ' depend on any fixed date.
            Dim datNext As Date = dtp.Value.Date.AddYears(1)
            dtp.Value = datNext
            Assert.Equal(datNext, dtp.Value.Date)
        Finally
            dtp.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LargeDateTakesItsStartDateAndTimeComboListsTheMealTimes()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        ' The facility is given as the string "20". The time combo's list comes from subSetInit
        ' with this key, so value 2 is only accepted if that list contains it.
        key.sisetu = "20"
        Dim dte = fncHost(New uscComDateLarge)
        Dim tim = fncHost(New uscTimeKbn12)
        Try
            ' The yyyyMMdd string passed to subSetInit becomes the starting date.
            dte.subSetInit(key, "20200601")
            Assert.Equal(New Date(2020, 6, 1), dte.Prp_FromDate)
            tim.subSetInit(key)
            tim.Prp_SelectedValue = 2
            Assert.Equal(2, tim.Prp_SelectedValue)
        Finally
            dte.FindForm.Close()
            tim.FindForm.Close()
        End Try
    End Sub

    ''' <summary>大きい日付：ホストが変更を取り消すと、値も元の日付のまま</summary>
    <Fact>
    Public Sub LargeDateKeepsItsDateWhenTheHostCancelsTheChange()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        Dim dte = fncHost(New uscComDateLarge)
        Try
            dte.subSetInit(key, "20290401")
            ' The handler sets the ByRef flag to True on every change, so assigning Prp_FromDate
            ' is refused and the start date stays.
            AddHandler dte.evtBeforeYmdChanged, Sub(ByRef c As Boolean) c = True
            dte.Prp_FromDate = New Date(2029, 4, 10)
            Assert.Equal(New Date(2029, 4, 1), dte.Prp_FromDate)
        Finally
            dte.FindForm.Close()
        End Try
    End Sub

    ''' <summary>数値：最小が1なら空の文字で最小になり、最大を値より下げると値もそこまで下がる</summary>
    <Fact>
    Public Sub NumberBoxesTakeEmptyTextAndALowerMaximum()
        ' Minimum 1, so empty text gives 1. The second box starts at 50, and lowering its maximum
        ' to 10 pulls the value down to 10.
        Dim num12 = fncHost(New uscComNum12 With {.Prp_MinValue = 1})
        Dim num = fncHost(New uscComNum With {.Prp_Value = 50})
        Try
            num12.Prp_Text = ""
            Assert.Equal(1D, num12.Prp_Value)
            num.Prp_MaxValue = 10
            Assert.Equal(10D, num.Prp_Value)
        Finally
            num12.FindForm.Close()
            num.FindForm.Close()
        End Try
    End Sub

    ''' <summary>範囲コンボ：一つの表を渡しても、開始と終了は別々に選べる</summary>
    <Fact>
    Public Sub ComboRangeOnOneTableKeepsFromAndToApart()
        Dim cmb = fncHost(New uscComCmbFromTo)
        Try
            Dim dt As New DataTable
            dt.Columns.Add("ID", GetType(Integer)) : dt.Columns.Add("NM")
            For i As Integer = 3441 To 3443 : dt.Rows.Add(i, "試験" & i) : Next
            ' One DataTable feeds both the From and the To list. The assert checks that setting To
            ' to 3443 leaves From at 3441.
            cmb.subSetDataSource("ID", "NM", dt)
            cmb.Prp_SelectedValueF = 3441
            cmb.Prp_SelectedValueT = 3443
            Assert.Equal({3441, 3443}, {cmb.Prp_SelectedValueF, cmb.Prp_SelectedValueT})
        Finally
            cmb.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FoodCodeBoxGivesTheNextFreeCodeOfTheGroup()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Group 97 is cleared and given codes 1 and 2, so the next free code the box offers is 3.
        db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 = 97", "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 呼び名) VALUES (97, 1, '', '試験一'), (97, 2, '', '試験二')"})
        Dim shn = fncHost(New uscShnCode12 With {.Prp_VisibleEda = True})
        Try
            shn.subSetInit(key)
            shn.subGetShnCode(97)
            Assert.Equal(3, shn.Prp_uscCodeValue)
        Finally
            shn.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SupplierRadioComboGivesTheChoiceAndTheSupplier()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Call New clsDbMain().fncDbExec({"DELETE FROM M_業者 WHERE 業者コード IN (2301, 2302)", "INSERT INTO M_業者 (業者コード, 業者名, 業者略称) VALUES (2301, '試験乾物', '乾物'), (2302, '試験鮮魚', '鮮魚')"})
        ' 業者の種類は見出しだけ。リストの中身（業者）は subSetCmbKind で渡す
        Dim usc = fncHost(New uscComRadioCmb With {.Prp_CmbKind = uscComRadioCmb.e_cmb_kind.Gyousha})
        Try
            usc.subSetCmbKind(clsEnum.e_cmb_kind.gyousha)
            usc.subSetInit(key)
            ' The combo stays disabled until rdoKobetsu is clicked, and clicking rdoAll disables
            ' it again.
            Assert.False(usc.cmbCom.Enabled)
            ScreenTests.fncFind(Of RadioButton)(usc, "rdoKobetsu").PerformClick()
            Assert.True(usc.cmbCom.Enabled)
            usc.Prp_SelectedValue = 2302
            Assert.Equal(2302, usc.Prp_SelectedValue)
            ' Only the end of the text, after the colon, is checked, so the prefix before it can
            ' change without breaking the test.
            Assert.EndsWith(":試験鮮魚", usc.fncGetSelectedText())
            ScreenTests.fncFind(Of RadioButton)(usc, "rdoAll").PerformClick()
            Assert.False(usc.cmbCom.Enabled)
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NutrientGraphDrawsTheReferenceAndTheSelectionBars()
        Dim usc = fncHost(New uscEiyokaGraph)
        Try
            ' ホストと同じく栄養価 10 項目（黄 3・赤 3・緑 4）
            usc.subSetInit(Enumerable.Range(1, 10).Select(Function(i) "栄養価" & i).ToArray, 3, 3, 4)
            usc.subSetValue_All({100D, 80D, 80D, 50D, 40D, 40D, 30D, 30D, 30D, 30D})
            usc.subDraw_All()
            usc.subSetValue_Sel({120D, 50D, 50D, 40D, 40D, 40D, 20D, 20D, 20D, 20D})
            usc.subDraw_Sel()
            Dim spd = ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(usc, "spdListImg")
            ' 基準の棒は濃い色（黄・赤・緑）、選択の棒は薄い色。高さは値に比例（0～150）
            Dim intBase = ShnKsiGraphTests.fncBarHeight(spd, Color.FromArgb(255, 255, 0))
            Assert.InRange(intBase / ShnKsiGraphTests.fncBarHeight(spd, Color.FromArgb(255, 0, 0)), 1.8, 2.2)
            Assert.InRange(ShnKsiGraphTests.fncBarHeight(spd, Color.FromArgb(255, 255, 180)) / intBase, 1.1, 1.3)
            Dim lblBase = ScreenTests.fncFind(Of lblLabel)(usc, "lblBase1")
            Dim lblData = ScreenTests.fncFind(Of lblLabel)(usc, "lblData1")
            ' Labels show each value as a percentage with one decimal. lblData1 shows 120.0% and
            ' is expected in red.
            Assert.Equal({"100.0%", "120.0%", "50.0%"}, {lblBase.Text, lblData.Text, ScreenTests.fncFind(Of lblLabel)(usc, "lblData2").Text})
            Assert.Equal(Color.Red, lblData.ForeColor)
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MenuNumberRangeLiftsToUpToFromAndItsListButtonHandsBackTheDraft()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' Test rows for draft 2300: a branch name, a menu base row with one dish, and that dish.
        ' Old rows are deleted first so the list holds only this draft.
        Call New clsDbMain().fncDbExec({"DELETE FROM M_献立枝番 WHERE 献立枝番 = 2300", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (2300, '試験枝')",
            "DELETE FROM T_献立基本 WHERE 献立原案番号 = 2300", "DELETE FROM T_献立基本料理 WHERE 献立原案番号 = 2300",
            "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数) VALUES (2300, '202304', 0, 0, 2300, 3, 1)",
            "INSERT INTO T_献立基本料理 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 明細数, 料理名) VALUES (2300, '202304', 0, 0, 2300, 3, 1, 0, '試験親子丼')"})
        ' The key fields match the inserted rows, so the list opened by btnListTo finds draft
        ' 2300.
        key.kon_gen_no = 2300 : key.kon_day = "20230401" : key.time_div = 0 : key.shokusyu_kbn = 0 : key.eda = "2300"
        Dim usc = fncHost(New uscKonBase14)
        Try
            usc.subSetInit(key)
            ' From を To より上にすると To が From に合わせて上がる
            usc.Prp_ValueKonNoTo = 5
            ' To is set first and From is then set above it, so To is lifted to 8.
            usc.Prp_ValueKonNoFrom = 8
            Assert.Equal({8D, 8D}, {usc.Prp_ValueKonNoFrom, usc.Prp_ValueKonNoTo})

            Dim lstSel As New List(Of String)
            AddHandler usc.evtSelected, Sub(ft, k) lstSel.Add(CInt(ft) & "|" & String.Join("|", k.select_inf))
            ' btnListTo opens the draft list while PerformClick is still running. The timer looks
            ' for the visible, enabled list form and clicks row 0, column 1, with a raw button
            ' down and up, packed as in GridTests.subClick. IsDisposed is checked before each
            ' message because a selection closes the list.
            Using tmr As New Timer With {.Interval = 200}
                ' 開いた原案一覧の 1 行目をクリックする
                AddHandler tmr.Tick,
                    Sub(s, e)
                        Dim frm = Application.OpenForms.OfType(Of frmBaseListSelGen)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                        If frm Is Nothing Then Exit Sub
                        Dim spd = ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(ScreenTests.fncFind(Of uscComList)(frm, "spdList"), "spdList")
                        Dim rc As Rectangle = spd.GetCellRectangle(0, 0, 0, 1)
                        For Each msg In {&H201, &H202}
                            If Not spd.IsDisposed Then spd.WindowTarget.OnMessage(Message.Create(spd.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr(((rc.Y + rc.Height \ 2) << 16) Or (rc.X + rc.Width \ 2))))
                        Next
                    End Sub
                tmr.Start()
                ScreenTests.fncFind(Of Button)(usc, "btnListTo").PerformClick()
            End Using
            ' Expected entry: the To side, then select_inf joined by "|". It holds the draft
            ' number, month, time, meal type, branch and menu number of the inserted row.
            Assert.Equal({CInt(clsEnum.e_from_to.To) & "|2300|202304|0|0|2300|3"}, lstSel)
        Finally
            usc.FindForm.Close()
        End Try
    End Sub

    ''' <summary>レジストリ：書いた値を読み、消すと読めず、二度目の削除は False</summary>
    <Fact>
    Public Sub RegistryValueIsWrittenReadAndDeleted()
        Dim reg As New clsRegist
        ' The same key path is used for write, read and both deletes. The second delete returns
        ' False because the value is already gone.
        Const strPath As String = "Software\ComCalLibTests"
        reg.SetReg("id", "2301", strPath)
        Assert.Equal("2301", reg.GetReg("id", strPath))
        Assert.True(reg.DeleteReg("id", strPath))
        Assert.True(String.IsNullOrEmpty(reg.GetReg("id", strPath)))
        Assert.False(reg.DeleteReg("id", strPath))
    End Sub

End Class
