Imports System.Windows.Forms

''' <summary>
''' ホストだけが使うコントロール一つに一つ：画面に置き、公開の呼び出しで動かす
''' </summary>
Public Class HostControlTests

    ''' <summary>コントロールを見えるフォームに置く（ハンドルとレイアウトを作る）</summary>
    Private Shared Function fncHost(Of T As Control)(ByVal prm_ctl As T) As T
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
            usc.subSetRyoInfo(2, {"", "ごはん", "みそ汁"})
            Dim decRyou(12) As Decimal
            For i As Integer = 1 To 12 : decRyou(i) = 1D : Next
            decRyou(2) = 0.5D
            usc.subSetSesshuSelected(decRyou)
            Assert.Equal({True, True, False}, usc.fncGetRyoEnable().Skip(1).Take(3).ToArray)
            Assert.Equal({1D, 0.5D}, usc.fncGetSesshuRyou().Skip(1).Take(2).ToArray)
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
            AddHandler chk.evtCheckedChanged, Sub(i) lstChanged.Add(i)
            chk.subSetCheck(1, True)
            Assert.Equal({1}, lstChanged)
            Assert.Equal("昼", chk.fncGetBtnSelectedTitle())
            Assert.Equal(3, chk.fncGetBntCnt())

            tgl.subSetSelectedIndex(0, 2)
            Dim intSel() As Integer = Nothing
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
        Dim dtp = fncHost(New dtpDateTimePicker)
        Try
            Dim intChanged As Integer = 0
            AddHandler txt.evtTextChanged, Sub(s, e) intChanged += 1
            txt.txtTxt(11).Text = "12"
            Assert.Equal(1, intChanged)
            dtp.subSetValue(New Date(2026, 4, 20))
            Assert.Equal(New Date(2026, 4, 20), dtp.Value.Date)
        Finally
            txt.FindForm.Close()
            dtp.FindForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LargeDateTakesItsStartDateAndTimeComboListsTheMealTimes()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.sisetu = "20"
        Dim dte = fncHost(New uscComDateLarge)
        Dim tim = fncHost(New uscTimeKbn12)
        Try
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

    <Fact>
    Public Sub FoodCodeBoxGivesTheNextFreeCodeOfTheGroup()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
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

End Class
