Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' ライブラリ内に呼び元の無い clsCommon の入口（ホストが呼ぶ）：メニュー・画面、起動時チェック、確認メッセージ（施設 3300 台、2033年）
''' </summary>
Public Class HostEntryTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>メッセージを読み、先頭のボタン（はい）で答える</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ScreenTests.subAnswerAll(pri_msgs)
    End Sub

    ''' <summary>メッセージに答えながら処理を呼ぶ</summary>
    Private Function fncAsk(Of T)(ByVal prm_fnc As Func(Of T)) As T
        ' The timer starts before prm_fnc runs, so it ticks inside the modal message loop and
        ' answers the box. Returning from inside Using still disposes the timer after prm_fnc
        ' ends.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Return prm_fnc()
        End Using
    End Function

    Private Shared Function fncScalar(ByVal prm_sql As String) As Object
        ' Returns the first column of the first row, so it throws if the query gives no rows.
        Return New clsDbMain().fncGetQueryData(prm_sql).Rows(0)(0)
    End Function

    <Fact>
    Public Sub MenuAndToolButtonAreAddedForAMenuId()
        Dim tls As New tlsToolStrip
        Dim mns As New mnsMenuStrip
        ' Only "3301" is in the dictionary, so only that ID gets a tool button with its tooltip.
        ' 3302, added with False and the file kind, appears only as a child of the first menu
        ' item.
        Dim dic As New Dictionary(Of String, clsEnum.e_tool_menu_kind) From {{"3301", clsEnum.e_tool_menu_kind.toolRegist}}
        Dim com As New clsCommon
        com.subSetMenuToolSet(tls, mns, dic, 3301, clsEnum.e_menu_kbn.par, "試験登録")
        com.subSetMenuToolSet(tls, mns, dic, 3302, clsEnum.e_menu_kbn.file, "試験子", False)
        Assert.Equal({"3301|登録"}, tls.Items.Cast(Of ToolStripItem).Select(Function(b) b.Tag & "|" & b.ToolTipText))
        Dim itm = CType(mns.Items(0), ToolStripMenuItem)
        Assert.Equal({"3301|試験登録", "3302|試験子"}, {itm.Tag & "|" & itm.Text, itm.DropDownItems(0).Tag & "|" & itm.DropDownItems(0).Text})
    End Sub

    <Fact>
    Public Sub HostFormIsMadeByName()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim com As New clsCommon
        ' Using disposes the created form. An unknown name is expected to raise
        ' clsShard.ThrowException rather than return Nothing.
        Using frm = com.fncGetForm(key, "frmPicSet")
            Assert.IsType(Of ComCalHost.frmPicSet)(frm)
        End Using
        com.subCloseForm("frmPicSet", key)
        Assert.Throws(Of clsShard.ThrowException)(Function() com.fncGetForm(key, "frmNone"))
    End Sub

    <Fact>
    Public Sub FolderPickerReturnsTheChosenFolder()
        ' The trailing separator is removed so the string matches the path the picker is expected
        ' to return.
        Dim strDir As String = IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick,
                Sub(s, e)
                    ' Every tick clicks any button labelled "OK" on a visible form, found through
                    ' fncAll. This closes the folder dialog once it is open.
                    For Each frm In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                        Dim btn = fncAll(frm).OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")
                        If btn IsNot Nothing Then btn.PerformClick()
                    Next
                End Sub
            tmr.Start()
            Assert.Equal(strDir, New clsCommon().fncSetFolderPath(Nothing, strDir))
        End Using
    End Sub

    Private Shared Function fncAll(ByVal prm_ctl As Control) As IEnumerable(Of Control)
        ' Recursive flatten: each child is followed by all its descendants, so buttons inside
        ' panels are found too.
        Return prm_ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(fncAll(c)))
    End Function

    <Fact>
    Public Sub ClosingTheMenuDeletesTheMergeTempBooks()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' The directory name includes the process ID, so test runs in separate processes do not
        ' share it. It is deleted in Finally.
        key.pic_dir = IO.Path.Combine(IO.Path.GetTempPath(), "g11_" & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(key.pic_dir)
        For Each strName In {"Temp_1.xls", "Keep.xls"}
            IO.File.WriteAllText(IO.Path.Combine(key.pic_dir, strName), "")
        Next
        ' pub_PreviewType is shared static state. It is saved and restored so the excel setting
        ' does not leak into other tests.
        Dim kind = clsShard.pub_PreviewType
        clsShard.pub_PreviewType = clsEnum.e_preview_type.excel
        Try
            Call New clsCommon().subFormCloseBefore_Menu(key)
            ' Only the file starting with "Temp_" is removed; Keep.xls stays.
            Assert.Equal({"Keep.xls"}, IO.Directory.GetFiles(key.pic_dir).Select(Function(f) IO.Path.GetFileName(f)))
        Finally
            clsShard.pub_PreviewType = kind
            IO.Directory.Delete(key.pic_dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub OuterProgramRunsToItsEnd()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "g11_" & Process.GetCurrentProcess().Id & ".txt")
        IO.File.Delete(strFile)
        ' The file is checked right after the call returns, so the test requires proOpenProcess to
        ' wait for the process to end.
        Call New clsCommon().proOpenProcess("/bin/touch", strFile)
        Assert.True(IO.File.Exists(strFile))
        IO.File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub StartupChecksReadTheMasters()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' 3302 is inserted before 3301 in the same group, so fncGetFirstSisetuNo(3300) returning
        ' 3301 shows it picks the lowest number, not the first row inserted.
        db.fncDbExec({"DELETE FROM M_施設 WHERE 施設番号 BETWEEN 3300 AND 3399", "DELETE FROM M_ユーザー WHERE ユーザー名 = 'U3300'",
                      "INSERT INTO M_施設 (施設番号, 施設名, 発注グループ番号) VALUES (3302, '試験二', 3300), (3301, '試験一', 3300)",
                      "INSERT INTO M_ユーザー (ユーザー名) VALUES ('U3300')",
                      "DELETE FROM M_業者 WHERE 業者コード = 3300", "INSERT INTO M_業者 (業者コード, 業者名) VALUES (3300, '試験業者')"})
        Dim com As New clsCommon
        Try
            Assert.True(com.fncUserChk())
            Assert.True(com.fncSisetuChk())
            Assert.True(com.fncGyousyaChk())
            Assert.Equal(3302, com.fncLoginSisetuChk(3302))
            ' 3399 does not exist after the cleanup above, and the expected result is the lowest
            ' facility number in the table.
            Assert.Equal(CInt(fncScalar("SELECT MIN(施設番号) FROM M_施設")), com.fncLoginSisetuChk(3399))
            Assert.Equal(3301, com.fncGetFirstSisetuNo(3300))
            '予算基本フラグの立つ最初の施設（無ければ 1）
            Const strBase As String = "SELECT COALESCE(MIN(施設番号), 1) FROM M_施設 WHERE 予算基本フラグ = 1"
            ' The expected value uses the same query before and after flagging 3302, so the assert
            ' holds whatever other facilities carry the flag.
            Assert.Equal(CInt(fncScalar(strBase)), com.fncGetYosanBaseSisetu())
            db.fncDbExec({"UPDATE M_施設 SET 予算基本フラグ = 1 WHERE 施設番号 = 3302"})
            Assert.Equal(CInt(fncScalar(strBase)), com.fncGetYosanBaseSisetu())
        Finally
            db.fncDbExec({"DELETE FROM M_施設 WHERE 施設番号 BETWEEN 3300 AND 3399", "DELETE FROM M_ユーザー WHERE ユーザー名 = 'U3300'", "DELETE FROM M_業者 WHERE 業者コード = 3300"})
        End Try
    End Sub

    <Fact>
    Public Sub MealCountMethodCheckStopsWhenAFacilityUsesIt()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' 基準食数 is 1 here and is changed to 0 below. Those two settings produce the refusal and the
        ' pass.
        db.fncDbExec({"DELETE FROM M_施設 WHERE 施設番号 = 3303", "INSERT INTO M_施設 (施設番号, 施設名, 基準食数) VALUES (3303, '試験三', 1)"})
        Try
            '料理毎の施設があれば止める
            Assert.False(fncAsk(Function() New clsCommon().fncChkKanriShokusuu("試験", True, True)))
            Assert.Equal({"食数管理方法が料理毎の場合は使用できません。"}, pri_msgs)
            pri_msgs.Clear()
            db.fncDbExec({"UPDATE M_施設 SET 基準食数 = 0 WHERE 施設番号 = 3303"})
            Assert.True(fncAsk(Function() New clsCommon().fncChkKanriShokusuu("試験", True, True)))
            Assert.Empty(pri_msgs)
        Finally
            db.fncDbExec({"DELETE FROM M_施設 WHERE 施設番号 = 3303"})
        End Try
    End Sub

    <Fact>
    Public Sub StocktakingCheckFindsTheMonthsStock()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Call New clsDbMain().fncDbExec({"DELETE FROM T_在庫 WHERE 発注集計グループ = 3300",
            "INSERT INTO T_在庫 (発注集計グループ, 年月日, 食品群, 食品コード, 食品枝番, 在庫量) VALUES (3300, '20330400', 1, 3300, '', 5)"})
        Dim com As New clsCommon
        ' The stock row is found for its own month and not for the following month.
        Assert.True(com.fncChkTanaorosi(3300, "203304", 1, 3300, ""))
        Assert.False(com.fncChkTanaorosi(3300, "203305", 1, 3300, ""))
    End Sub

    <Fact>
    Public Sub CookingDaySettingIsReadForTheWeekday()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' Weekday classes 1 and 2 are given settings 1 and 0. A date outside the applicable range
        ' gives False even though the weekday row has 1.
        Call New clsDbMain().fncDbExec({"DELETE FROM M_施設調理日設定 WHERE 施設番号 = 3300",
            "INSERT INTO M_施設調理日設定 (施設番号, 時間区分, 曜日区分, 適用開始日, 適用終了日, 調理日設定) VALUES (3300, 2, 1, '20330101', '20331231', 1), (3300, 2, 2, '20330101', '20331231', 0)"})
        Dim com As New clsCommon
        Assert.True(com.fncChkThoribiSet(3300, "20330410", 2))   '日曜
        Assert.False(com.fncChkThoribiSet(3300, "20330411", 2))  '月曜は 0
        Assert.False(com.fncChkThoribiSet(3300, "20340409", 2))  '適用期間外
    End Sub

    ''' <summary>施設 3300・時間区分 2・食種 3300・枝番 3300 の 2033/04/10 の行</summary>
    Private Shared Sub subLoadKon(ByVal ParamArray prm_sql() As String)
        Dim lst As New List(Of String)
        ' Clears facility 3300 from the four tables first, so each test sees only the rows it
        ' passes in.
        For Each strTbl In {"T_献立予定食品", "T_献立実績", "T_食数実績", "T_食数予定"}
            lst.Add("DELETE FROM " & strTbl & " WHERE 施設番号 = 3300")
        Next
        lst.AddRange({"DELETE FROM M_食種 WHERE 食種区分 = 3300", "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (3300, '試験食', 3300)"})
        ' {0} becomes the shared column list and {1} the matching values, so every row shares one
        ' facility, time, meal type, branch and date. For example, "({0}, 人数) VALUES ({1}, 30)"
        ' turns into full column and value lists ending in 人数 and 30.
        lst.AddRange(prm_sql.Select(Function(s) String.Format(s, "施設番号, 時間区分, 食種区分, 献立枝番, 献立日", "3300, 2, 3300, 3300, '20330410'")))
        Call New clsDbMain().fncDbExec(lst.ToArray)
    End Sub

    <Fact>
    Public Sub OrderRecalcAsksOnlyForRegisteredMenus()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadKon("INSERT INTO T_献立予定食品 ({0}, 連番, 発注登録区分, ステータス) VALUES ({1}, 1, 1, 1)")
        Dim com As New clsCommon
        ' The first call goes through fncAsk and shows exactly one message. The later calls run
        ' without the timer, so a message box would block them. Their Ignore result is returned
        ' without asking.
        Assert.Equal(DialogResult.Yes, fncAsk(Function() com.fncShowMsgHatyuRecalc(3300, 2, 3300, {3300}, {"20330410"})))
        Assert.Single(pri_msgs)
        '本登録でない献立は無い／その日の献立は無い
        Assert.Equal(DialogResult.Ignore, com.fncShowMsgHatyuRecalc(3300, 2, 3300, {3300}, {"20330410"}, True))
        Assert.Equal(DialogResult.Ignore, com.fncShowMsgHatyuRecalc(3300, 2, 3300, {3300}, {"20330411"}))
    End Sub

    <Fact>
    Public Sub ActualsClearAsksWhenActualsExist()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadKon("INSERT INTO T_献立実績 ({0}, 実績登録フラグ) VALUES ({1}, 1)", "INSERT INTO T_食数実績 ({0}, 食種番号, 人数) VALUES ({1}, 3300, 30)")
        Dim com As New clsCommon
        Assert.Equal(DialogResult.Yes, fncAsk(Function() com.fncShowMsgJskClear(3300, 2, 3300, {3300}, {"20330410"})))
        ' Single() also requires that exactly one message was shown.
        Assert.Contains("実績献立・実績食数", pri_msgs.Single())
        Assert.Equal(DialogResult.Ignore, com.fncShowMsgJskClear(3300, 2, 3300, {3300}, {"20330411"}))
    End Sub

    <Fact>
    Public Sub FacilityClearsAskWhenCountsExist()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadKon("INSERT INTO T_食数予定 ({0}, 人数) VALUES ({1}, 30)", "INSERT INTO T_食数実績 ({0}, 食種番号, 人数) VALUES ({1}, 3300, 30)")
        Dim com As New clsCommon
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        ' pkg_shohin_kind is global. It is switched to the facility kind for these calls and
        ' restored in Finally.
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            ' The date range is given by the two strings, with Nothing for the date array. The
            ' Ignore call below passes dates instead and uses time class 3, which has no rows.
            Assert.Equal(DialogResult.Yes, fncAsk(Function() com.fncShowMsgYtiSsuClearSisetu({3300}, {2}, {3300}, {3300}, Nothing, "20330401", "20330430")))
            Assert.Contains("予定食数", pri_msgs.Single())
            Assert.Equal(DialogResult.Ignore, com.fncShowMsgYtiSsuClearSisetu({3300}, {3}, {3300}, {3300}, {"20330410"}))
            '実績献立が無くても実績食数があれば聞く
            Assert.Equal(DialogResult.Yes, fncAsk(Function() com.fncShowMsgJskClearSisetu({3300}, {3300}, {3300}, {"20330410"})))
            ' 2 because pri_msgs is not cleared, so this counts the earlier message plus the one
            ' from the actuals clear.
            Assert.Equal(2, pri_msgs.Count)
            Assert.Equal(DialogResult.Ignore, com.fncShowMsgJskClearSisetu({3300}, {3300}, {3300}, Nothing, "20330411", "20331231"))
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Sub

End Class
