Imports System.Windows.Forms

''' <summary>
''' 設定画面一つに一つ：ホストと同じく名前で開き、入力して登録し、データベース（と帳票）で確かめる
''' </summary>
Public Class SettingScreenTests

    <Fact>
    Public Sub HolidaySettingShowsTheYearsHolidaysAndSavesANewOne()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        Dim intNendo As Integer = If(Date.Today.Month < 4, Date.Today.Year - 1, Date.Today.Year)
        db.fncDbExec({"DELETE FROM M_休日 WHERE 休日年度 = '" & intNendo & "'",
                      "INSERT INTO M_休日 (休日年度, 休日コード, 休日開始年月日, 休日終了年月日, 休日名) VALUES ('" & intNendo & "', 1, '" & intNendo & "0429', '" & intNendo & "0429', '試験の日')"})
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditHoliday)("frmEditHoliday", key)
        Try
            Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
            Assert.Equal("試験の日", lst.fncGetText(0, 2))
            lst.subSetValue(1, 2, "試験休み")
            lst.subSetValue(1, 3, New Date(intNendo, 8, 13))
            lst.subSetValue(1, 4, New Date(intNendo, 8, 16))
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Dim dt = db.fncGetQueryData("SELECT 休日名, 休日開始年月日, 休日終了年月日 FROM M_休日 WHERE 休日年度 = '" & intNendo & "' ORDER BY 休日コード")
        Assert.Equal({"試験の日", "試験休み"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray)
        Assert.Equal(intNendo & "0813-" & intNendo & "0816", dt.Rows(1)(1).ToString & "-" & dt.Rows(1)(2).ToString)
    End Sub

    <Fact>
    Public Sub ReportTitleSettingSavesTheChangedTitle()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_Zanshoku
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditPrintTitle)("frmEditPrintTitle", key)
        Try
            ScreenTests.fncFind(Of uscComText)(frm, "txtTitle").Prp_Text = "試験残食表"
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Assert.Equal("試験残食表", New clsDbMain().fncGetQueryData("SELECT 変更帳票タイトル FROM M_画面帳票 WHERE 画面帳票番号 = " & CInt(clsEnum.e_gmn_prt_no.p_Zanshoku)).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub StampBoxSettingSavesTheNamesAndTicks()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_HozonNisshi
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditOuin)("frmEditOuin", key)
        Try
            ScreenTests.fncFind(Of TextBox)(frm, "TxtOuin1").Text = "校長"
            ScreenTests.fncFind(Of CheckBox)(frm, "ChkOuin1").Checked = True
            ScreenTests.fncFind(Of TextBox)(frm, "TxtOuin2").Text = "栄養士"
            ScreenTests.fncFind(Of CheckBox)(frm, "ChkOuin2").Checked = False
            EditScreenTests.subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Dim dt = New clsDbMain().fncGetQueryData("SELECT 表示名, 出力フラグ FROM M_押印 WHERE 画面帳票番号 = " & CInt(clsEnum.e_gmn_prt_no.p_HozonNisshi) & " AND 出力項目番号 <= 2 ORDER BY 出力項目番号")
        Assert.Equal({"校長|1", "栄養士|0"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString).ToArray)
    End Sub

End Class
