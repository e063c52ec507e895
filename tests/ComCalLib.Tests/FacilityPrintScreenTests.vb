Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 施設版の印刷条件画面（施設献立表・発注・献立・個人）：名前で開き、条件のコンボが試験データから入り、
''' 印刷実行の入力チェックが通る・断ることを確かめる（施設 2201・2202、食種 2201、棟 22、入所者 2201・2202）
''' </summary>
Public Class FacilityPrintScreenTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>メッセージには先頭のボタンで答え、献立一覧は開いた種別（1 予定、2 実績）と施設を読んで閉じ、個人一覧では試験花子を選ぶ</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' OnMouseDown is protected on Control, so it is reached by reflection with these flags.
        Const flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' pri_msgs goes to the shared answerer, and the lambda below appends the list results to
        ' the same list, so a test reads messages and list results from one place.
        ScreenTests.subAnswerAll(pri_msgs,
            Sub(frm)
                ' Only a visible list is read, so once it has been closed a later tick does not
                ' record it a second time.
                If TypeOf frm Is frmBaseListSelKon AndAlso frm.Visible Then
                    ' Recorded as LIST:index:facility. The tests expect LIST:2:2202 after choosing
                    ' actual menus at facility 2202, and fncList returns these entries.
                    pri_msgs.Add("LIST:" & ScreenTests.fncFind(Of uscComRadioGrp)(frm, "uscKonKind").Prp_rdoSelectedIdx & ":" & ScreenTests.fncFind(Of uscComCmb)(frm, "uscSisetuCmb").Prp_SelectedValue)
                    ' Closing the list lets the button click that opened it return to the test.
                    frm.Close()
                ElseIf TypeOf frm Is frmHListSelKojin AndAlso frm.Visible AndAlso frm.Enabled Then
                    '個人一覧では「試験花子」の行を左クリックする
                    Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
                    ' The spread grid is found inside the list control under the same name.
                    Dim spd = ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(lst, "spdList")
                    ' Takes the first row whose column 2 text is the name. If no row matches,
                    ' First throws and the test fails instead of clicking some other row. Column 2
                    ' is also the cell whose rectangle is used for the click.
                    Dim rc = spd.GetCellRectangle(0, 0, Enumerable.Range(0, lst.Prp_RowCnt).First(Function(r) lst.fncGetText(r, 2) = "試験花子"), 2)
                    ' Presses 3 pixels inside the cell's top-left corner, so the point lands
                    ' within the cell rather than on its border.
                    GetType(Control).GetMethod("OnMouseDown", flg).Invoke(spd, {New MouseEventArgs(MouseButtons.Left, 1, rc.X + 3, rc.Y + 3, 0)})
                End If
            End Sub)
    End Sub

    ''' <summary>施設版で画面を名前で開き（frmH* はホストと同じく名前を変えずに）、試験を行って閉じる</summary>
    Private Sub subRun(Of T As Form)(ByVal prm_strName As String, ByVal prm_strSisetu As String, ByVal prm_test As Action(Of T))
        ' A fresh key is taken for each screen, so one test's facility cannot carry over into the
        ' next.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        ' The screen starts from this facility; the Kon test passes 2202 and expects it to be
        ' preselected.
        key.sisetu = prm_strSisetu
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        ' A Windows Forms timer ticks on the UI thread's message loop. It is therefore started
        ' before the screen opens, so that dialogs raised while the screen opens, or by a button
        ' click, are answered during DoEvents or inside a modal loop.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Try
                ' Only the last argument depends on the name: it is False for names starting with
                ' frmH and True for other names such as frmPrintSisetuKon.
                Call New clsCommon().subShowNextForm(New Form, prm_strName, key, False, False, True, Not prm_strName.StartsWith("frmH"))
                ' Lets the newly shown form process its pending messages before it is looked up.
                Application.DoEvents()
                ' Last takes the most recently opened form of type T, in case an earlier form of
                ' that type is still open.
                Dim frm = Application.OpenForms.OfType(Of T)().Last()
                Try
                    prm_test(frm)
                Finally
                    ' Closed in Finally, so a failed assertion does not leave the screen open for
                    ' the tests that follow.
                    frm.Close()
                End Try
            Finally
                ' The package kind is restored before Using disposes the timer.
                clsShard.pub_PkgInfo.pkg_shohin_kind = kind
            End Try
        End Using
    End Sub

    ''' <summary>コンボの全ての行の表示文字</summary>
    Private Shared Function fncItems(ByVal prm_frm As Form, ByVal prm_strName As String) As String
        ' Each condition is a user control that holds a ComboBox named cmbCom.
        Dim cmb = ScreenTests.fncFind(Of ComboBox)(ScreenTests.fncFind(Of Control)(prm_frm, prm_strName), "cmbCom")
        ' GetItemText gives the displayed text even for bound items. Joining with | lets a test
        ' match one item with Contains or the whole list with Equal.
        Return String.Join("|", From o In cmb.Items Select cmb.GetItemText(o))
    End Function

    ''' <summary>開始日の献立一覧を押し、開いた一覧の種別と施設を返す</summary>
    Private Function fncList(ByVal prm_frm As Form) As List(Of String)
        ' Cleared so that only entries produced by this click are returned.
        pri_msgs.Clear()
        ' The list button belongs to the start-date control uscDateFrom, not to the form itself.
        ScreenTests.fncFind(Of Button)(ScreenTests.fncFind(Of Control)(prm_frm, "uscDateFrom"), "btnList").PerformClick()
        ' Returns a copy, so the next Clear does not empty the result.
        Return pri_msgs.ToList()
    End Function

    ''' <summary>印刷実行を押し、出たメッセージを返す</summary>
    Private Function fncPrint(ByVal prm_frm As Form) As String
        ' Cleared first, so an empty result means this click raised no message, which the tests
        ' read as the print check passing.
        pri_msgs.Clear()
        ScreenTests.fncFind(Of Button)(prm_frm, "btnPrint").PerformClick()
        ' Gives pending timer ticks a chance to answer before the messages are read.
        Application.DoEvents()
        Return String.Join("|", pri_msgs)
    End Function

    ''' <summary>施設献立表：施設と選択メニューが一覧され、日付は翌月の初日から末日、献立一覧は選んだ施設で開き、印刷実行は通る</summary>
    <Fact>
    Public Sub SisetuKonListsFacilitiesAndMenusForNextMonth()
        subRun(Of frmBasePrintSisetuKon)("frmPrintSisetuKon", "2201",
            Sub(frm)
                Assert.Contains("試験施設A", fncItems(frm, "uscSisetuCmb"))
                Assert.Contains("基本", fncItems(frm, "uscSelectCmb"))
                Dim dte = ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate")
                ' Example: on any day in March, dtmFirst is April 1, and the expected end is May 1
                ' minus one day, which is April 30.
                Dim dtmFirst As Date = New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(1)
                Assert.Equal({dtmFirst, dtmFirst.AddMonths(1).AddDays(-1)}, {dte.Prp_FromDate.Date, dte.Prp_ToDate.Date})
                ' Changing the facility is expected to carry into the list, which then opens
                ' actual menus for 2202.
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscSisetuCmb").Prp_SelectedValue = 2202
                Assert.Equal({"LIST:2:2202"}, fncList(frm))
                Assert.Equal("", fncPrint(frm))
            End Sub)
    End Sub

    ''' <summary>発注帳票：発注グループにその施設の略称が並び、日付は今日の一日、献立一覧はグループの先頭の施設の予定献立で開き、印刷実行は通る</summary>
    <Fact>
    Public Sub HacchuListsOrderGroupsForToday()
        subRun(Of frmHPrintBaseHacchu)("frmHPrintBaseHacchu", "2201",
            Sub(frm)
                Assert.Contains("：施設A,施設B", fncItems(frm, "uscHacchuuGrpCmb"))
                Dim dte = ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate")
                ' Both ends of the range are today, with the time of day dropped.
                Assert.Equal({Date.Today, Date.Today}, {dte.Prp_FromDate.Date, dte.Prp_ToDate.Date})
                ' Group 2201 is the group whose facilities were listed above as 施設A,施設B.
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscHacchuuGrpCmb").Prp_SelectedValue = 2201
                Assert.Equal({"LIST:1:2201"}, fncList(frm))
                Assert.Equal("", fncPrint(frm))
            End Sub)
    End Sub

    ''' <summary>献立帳票：キーの施設が選ばれ、その施設の食種と選択メニュー、実績を選ぶと献立一覧が実績の献立をその施設で開き、印刷実行は通る</summary>
    <Fact>
    Public Sub HKonListsTheFacilityDietsAndKinds()
        subRun(Of frmHPrintBaseKon)("frmHPrintBaseKon", "2202",
            Sub(frm)
                ' The facility comes from the key that subRun set to 2202.
                Assert.Equal(2202, ScreenTests.fncFind(Of uscComCmb)(frm, "uscCmbShisetsu").Prp_SelectedValue)
                Assert.Contains("試験常食", fncItems(frm, "uscCmbShokushu"))
                Assert.Contains("基本", fncItems(frm, "uscCmbSel"))
                Dim rdo = ScreenTests.fncFind(Of uscRadioGrpEx)(frm, "uscRdoShurui")
                Assert.Equal({"予定献立", "実績献立"}, {rdo.Prp_BtnTitle1, rdo.Prp_BtnTitle2})
                ' Index 1 is the second button, 実績献立, yet the list records it as 2: the radio
                ' index counts from 0 while the list's kind counts from 1.
                rdo.Prp_BtnSelectedIdx = 1
                Assert.Equal({"LIST:2:2202"}, fncList(frm))
                Assert.Equal("", fncPrint(frm))
            End Sub)
    End Sub

    ''' <summary>個人帳票：施設の入所者区分が並び、棟を選ぶとその部屋が出る。入所者のいる施設は印刷実行が通り、個人一覧で選んだ人の氏名が出て、いない施設では「該当するデータがありません」で断る</summary>
    <Fact>
    Public Sub KojinListsRoomsAndRefusesAFacilityWithoutResidents()
        subRun(Of frmHPrintBaseKojin)("frmHPrintBaseKojin", "2201",
            Sub(frm)
                ' Checked with Equal, so the order and the leading "all classes" entry both
                ' matter.
                Assert.Equal("全ての入所者区分|1:入所者区分1|2:入所者区分2", fncItems(frm, "uscCmbNyuusho"))
                Dim tou = ScreenTests.fncFind(Of uscComCmb)(frm, "uscCmbTou")
                ' Choosing ward 22 is what fills the room combo that is checked next.
                tou.Prp_SelectedValue = 22
                Assert.Contains("101号", fncItems(frm, "uscCmbRoom"))
                ' The first print passes with only ward and room chosen, before any resident has
                ' been picked.
                Assert.Equal("", fncPrint(frm))
                ' Opens the personal list, and the timer's answerer clicks 試験花子's row, which is
                ' meant to fill the name label.
                ScreenTests.fncFind(Of Button)(frm, "btnList").PerformClick()
                Assert.Equal("試験花子", ScreenTests.fncFind(Of Label)(frm, "lblKojinName").Text)
                Assert.Equal("", fncPrint(frm))
                ' Facility 2202 has no residents in the test data, so the same print must now be
                ' refused.
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscCmbShisetsu").Prp_SelectedValue = 2202
                Assert.Equal("該当するデータがありません。", fncPrint(frm))
            End Sub)
    End Sub

End Class
