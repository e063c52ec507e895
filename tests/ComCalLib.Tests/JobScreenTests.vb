Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 残りの画面（一覧選択・データ保守）の仕事一つに一つ：ホストと同じく名前で開き、主な仕事をして、DB か返った選択を確かめる。
''' 試験データは施設 2250・献立枝番 2250・献立原案 2250・食品 20-2250（2020年8月）
''' </summary>
Public Class JobScreenTests

    ''' <summary>原案 2250（2020年8月・昼 0・食種 0・枝番 2250）の料理 2 つと、施設 2250 の 2020-08-03 の予定献立</summary>
    Private Shared Sub subLoad()
        ' Each table is cleared by these keys before the inserts, so the data is the same however
        ' often the tests run.
        Const strGen As String = "献立原案番号 = 2250"
        Const strSis As String = "施設番号 = 2250"
        ' Notable values: the 基準値 for 施設区分 22 gives energy 600; grades 1 and 2 have 30 and 28
        ' people, and a grade 0, class 0 row holds 2 牛乳のみ and 1 牛乳なし; the planned day 2020-08-03
        ' has one dish, 予定唐揚げ, with food 20-2250 at 60.
        Call New clsDbMain().fncDbExec({
            "DELETE FROM M_施設 WHERE " & strSis, "INSERT INTO M_施設 (施設番号, 施設名, 施設略称, 献立枝番, 施設区分, 基準学年) VALUES (2250, '二二五〇小', '二二五〇', 2250, 22, 1)",
            "DELETE FROM M_施設区分 WHERE 施設区分 = 22", "INSERT INTO M_施設区分 (施設区分, 施設区分名) VALUES (22, '試験区分')",
            "DELETE FROM M_基準値 WHERE 施設区分 = 22", "INSERT INTO M_基準値 (施設番号, 食種区分, 施設区分, 一人分量, 名称, 栄養価1, 栄養価3, 栄養価7, 栄養価11) VALUES (0, 0, 22, 1, '二二五〇基準', 600, 20, 18, 85)",
            "DELETE FROM M_献立枝番 WHERE 献立枝番 = 2250", "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (2250, '試験枝')",
            "DELETE FROM M_献立原案番号 WHERE " & strGen, "INSERT INTO M_献立原案番号 (献立原案番号, 献立原案名) VALUES (2250, '試験原案')",
            "DELETE FROM T_献立基本 WHERE " & strGen, "DELETE FROM T_献立基本料理 WHERE " & strGen, "DELETE FROM T_献立基本食品 WHERE " & strGen,
            "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数, 反映年月日) VALUES (2250, '202008', 0, 0, 2250, 1, 2, '20200803')",
            "INSERT INTO T_献立基本料理 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 明細数, 料理名) VALUES (2250, '202008', 0, 0, 2250, 1, 1, 1, '原案カレー'), (2250, '202008', 0, 0, 2250, 1, 2, 1, '原案サラダ')",
            "INSERT INTO T_献立基本食品 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 連番, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 料理内表示番号) VALUES (2250, '202008', 0, 0, 2250, 1, 1, 1, 20, 2001, '', 1, 1, 80, 80, 1), (2250, '202008', 0, 0, 2250, 1, 2, 2, 20, 2002, '', 1, 1, 30, 30, 1)",
            "DELETE FROM M_食品 WHERE 食品群 = 20 AND 食品コード = 2250", "DELETE FROM M_食品成分 WHERE 食品成分群 = 20 AND 食品成分コード = 2250",
            "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (20, 2250, '', 20, 2250, '試験鶏肉', 'g', 1, 1.2)",
            "INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 栄養価1) VALUES (20, 2250, '', '試験鶏肉', 200)",
            "DELETE FROM T_献立予定 WHERE " & strSis, "DELETE FROM T_献立予定料理 WHERE " & strSis, "DELETE FROM T_献立予定食品 WHERE " & strSis,
            "INSERT INTO T_献立予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (2250, 0, 0, 2250, '20200803', 1)",
            "INSERT INTO T_献立予定料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (2250, 0, 0, 2250, '20200803', 1, 1, '予定唐揚げ')",
            "INSERT INTO T_献立予定食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 料理内表示番号) VALUES (2250, 0, 0, 2250, '20200803', 1, 0, 1, 20, 2250, '', 1, 1, 60, 60, 1)",
            "DELETE FROM M_学年クラス WHERE " & strSis, "INSERT INTO M_学年クラス (施設番号, 個付番号, 学年番号, クラス番号, 学年名, クラス名, 換算率) VALUES (2250, 0, 1, 1, '1年', '1組', 1), (2250, 0, 2, 1, '2年', '1組', 1)",
            "DELETE FROM T_食数基本 WHERE " & strSis,
            "INSERT INTO T_食数基本 (施設番号, 時間区分, 食種区分, 食種番号, 献立枝番, 適応開始日, 学年番号, クラス番号, 人数, 牛乳のみ, 牛乳なし) VALUES (2250, 0, 0, 0, 2250, '20200801', 1, 1, 30, 0, 0), (2250, 0, 0, 0, 2250, '20200801', 2, 1, 28, 0, 0), (2250, 0, 0, 0, 2250, '20200801', 0, 0, 0, 2, 1)"})
    End Sub

    ''' <summary>キーに原案 2250 を入れる</summary>
    Private Shared Function fncKey() As clsShard.srtPrmKey
        ' Every test starts here: a fresh key, reloaded rows and an empty message list.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoad()
        ' pri_msgs is Shared and outlives each test, so it must be emptied here or earlier
        ' messages would break the exact-list assertions.
        pri_msgs.Clear()
        ' Points the key at draft 2250, day 2020-08-01, time 0, meal kind 0, branch 2250 and
        ' facility 2250.
        key.kon_gen_no = 2250 : key.kon_day = "20200801" : key.time_div = 0 : key.shokusyu_kbn = 0 : key.eda = "2250" : key.sisetu = "2250" : key.kon_no = 1
        Return key
    End Function

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private Shared pri_msgs As New List(Of String)

    ''' <summary>True の間に出るメッセージには二つ目のボタン（いいえ）で答える</summary>
    Private Shared pri_blnNo As Boolean

    ''' <summary>開いているメッセージに先頭のボタン（はい／OK）で答え、本文を pri_msgs に残す。答えたら True</summary>
    Private Shared Function fncAnswer() As Boolean
        ' The list is copied first because answering a message closes it and changes OpenForms
        ' during the loop; the loop stops at the first form answered, so each call answers at most
        ' one message.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Button index 1 (いいえ) while pri_blnNo is set, else 0.
            If ScreenTests.fncAnswerMsg(frm, pri_msgs, If(pri_blnNo, 1, 0)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>ボタンを押す。その間に出るメッセージには先頭のボタンで答える</summary>
    Private Shared Sub subClick(ByVal prm_frm As Form, ByVal prm_strBtn As String)
        ' A Windows Forms timer ticks on the UI thread, also inside a message box's modal loop, so
        ' it can answer boxes that appear while PerformClick is still running.
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick,
                Sub(s, e)
                    fncAnswer()
                End Sub
            tmr.Start()
            ' PerformClick returns only after the click handler, and any message boxes it opened,
            ' have finished.
            ScreenTests.fncFind(Of Button)(prm_frm, prm_strBtn).PerformClick()
            ' Lets messages already queued by the click run before the timer is disposed.
            Application.DoEvents()
        End Using
    End Sub

    ''' <summary>
    ''' 保存画面で prm_subSave の条件を入れて一時フォルダへ保存し、prm_subDel で消してから、再利用画面でそのファイルを読んで実行する
    ''' </summary>
    Private Shared Sub subSaveRecl(ByVal prm_key As clsShard.srtPrmKey, ByVal prm_strKind As String, ByVal prm_strExt As String, ByVal prm_subSave As Action(Of Form), ByVal prm_subDel As Action, Optional ByVal prm_subRecl As Action(Of Form) = Nothing)
        ' Both screens get the key with db_version set to the database's current version.
        prm_key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        ' A new folder for each call, so the file count check below sees only this save's file.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dksave" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)
        ' A DataSaveTests instance supplies the click helper, the message list and the file-dialog
        ' answer used on both screens.
        Dim ds As New DataSaveTests
        ' The form name is frmDkSave followed by the kind, e.g. frmDkSaveGen for Gen.
        Dim frmSave = ScreenTests.fncOpen(Of frmBaseDkSaveOrg)("frmDkSave" & prm_strKind, prm_key)
        Try
            ScreenTests.fncFind(Of uscComText)(frmSave, "uscSavePlace").Prp_Text = strDir
            prm_subSave(frmSave)
            ds.subClick(frmSave, "btnExec")
        Finally
            ' Closed in Finally so a failed save cannot leave the form open for later tests.
            frmSave.Close()
        End Try
        Dim strFiles() As String = IO.Directory.GetFiles(strDir, "*." & prm_strExt)
        ' Exactly one file with the given extension must exist; on failure, the messages shown
        ' during the save explain why.
        Assert.True(strFiles.Length = 1, String.Join(" / ", ds.pri_msgs))
        ' With the data removed here, the later checks can pass only if the reuse brings it back.
        prm_subDel()

        Dim frmRecl = ScreenTests.fncOpen(Of frmBaseDkReclOrg)("frmDkRecl" & prm_strKind, prm_key)
        Try
            ' The reuse screen's OpenFileDialog1 property is not public, so it is fetched by
            ' reflection; ds is handed that dialog and the saved file before btnRecl is clicked.
            ds.pri_dlg = CType(GetType(frmBaseDkReclOrg).GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmRecl), OpenFileDialog)
            ds.pri_strFile = strFiles(0)
            ds.subClick(frmRecl, "btnRecl")
            ' Optional settings on the reuse screen, applied after the file is read and before
            ' execution.
            If prm_subRecl IsNot Nothing Then prm_subRecl(frmRecl)
            ds.subClick(frmRecl, "btnExec")
        Finally
            frmRecl.Close()
        End Try
        ' Messages collected by ds are copied here so the assertions and failure text in this
        ' class can see them.
        pri_msgs.AddRange(ds.pri_msgs)
    End Sub

    ''' <summary>
    ''' 一覧画面を名前でモーダルに開き、prm_strText を含む行をクリックして選ばせる。返ったキーを返す
    ''' </summary>
    Private Shared Function fncPick(Of T As frmBaseListSelOrg)(ByVal prm_strName As String, ByVal prm_key As clsShard.srtPrmKey, ByVal prm_strText As String) As clsShard.srtPrmKey
        ' Shown in the failure text if the list form was never read.
        Dim strRows As String = "(開かない)"
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    ' Message boxes are answered first; that tick ends there, and the list is
                    ' looked at on a later tick.
                    If fncAnswer() Then Exit Sub
                    ' 読込の終わった（入力できる）画面の行を、画面が閉じるまでクリックする
                    Dim frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                    If frm Is Nothing Then Exit Sub
                    Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
                    Dim rows = Enumerable.Range(0, lst.Prp_RowCnt).Select(Function(r) String.Join("|", Enumerable.Range(0, lst.Prp_ColCnt).Select(Function(c) lst.fncGetText(r, c)))).ToList()
                    strRows = String.Join(" / ", rows)
                    ' If no row holds the text, the form is closed so the modal call returns and
                    ' the assertion fails with the rows seen.
                    If Not rows.Any(Function(r) r.Contains(prm_strText)) Then frm.Close() : Exit Sub
                    subClickRow(lst, prm_strText)
                End Sub
            tmr.Start()
            ' This call returns only when the form has closed; the last argument is True only when
            ' ComCalLib holds no type of this name.
            Call New clsCommon().subShowNextForm(New Form, prm_strName, prm_key, False, True, True, GetType(clsCommon).Assembly.GetType("ComCalLib." & prm_strName) Is Nothing)
        End Using
        ' The pick comes back in prm_key; selected stays False when the form closed without one.
        Assert.True(prm_key.selected, strRows & String.Join(" / ", pri_msgs))
        Return prm_key
    End Function

    ''' <summary>一覧で prm_strText を含む行の、文字のあるセル（無ければ 1 列目）を左クリックする（隠れた列は押せない）</summary>
    Private Shared Sub subClickRow(ByVal prm_lst As uscComList, ByVal prm_strText As String)
        ' First throws if no row holds the text; fncPick has already checked that one does.
        Dim intRow = Enumerable.Range(0, prm_lst.Prp_RowCnt).First(Function(r) String.Join("|", Enumerable.Range(0, prm_lst.Prp_ColCnt).Select(Function(c) prm_lst.fncGetText(r, c))).Contains(prm_strText))
        ' The search starts at column 1; FirstOrDefault gives 0 when no cell holds the text, and
        ' Math.Max below turns that into column 1.
        Dim intCol = Enumerable.Range(1, prm_lst.Prp_ColCnt - 1).FirstOrDefault(Function(c) prm_lst.fncGetText(intRow, c).Contains(prm_strText))
        Dim spd = ScreenTests.fncFind(Of FpSpread)(prm_lst, "spdList")
        ' The cell's rectangle in the spread; its centre is the click point.
        Dim rc As Rectangle = spd.GetCellRectangle(0, 0, intRow, Math.Max(intCol, 1))
        ' &H201 and &H202 are the Win32 left-button down and up messages, sent as one click.
        For Each msg In {&H201, &H202}
            ' The down message may already close the form and dispose the spread; the up message
            ' is skipped then.
            If spd.IsDisposed Then Exit For
            ' wParam 1 on the down message flags the left button as held; lParam packs y into the
            ' high 16 bits and x into the low ones, e.g. a 60 × 20 cell at (100, 40) is clicked at
            ' x 130, y 50.
            Dim m As Message = Message.Create(spd.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr(((rc.Y + rc.Height \ 2) << 16) Or (rc.X + rc.Width \ 2)))
            ' Delivered straight to the control's window procedure, so the spread handles it as a
            ' mouse click.
            spd.WindowTarget.OnMessage(m)
        Next
    End Sub

    ''' <summary>
    ''' 画面を名前でモーダルに開き、入力できるようになったら prm_sub をする（その間のメッセージには先頭のボタンで答え、
    ''' 閉じなければ 10 秒で閉じる）。閉じて返ったキーを返す
    ''' </summary>
    Private Shared Function fncDialog(Of T As Form)(ByVal prm_strName As String, ByVal prm_key As clsShard.srtPrmKey, ByVal prm_sub As Action(Of T)) As clsShard.srtPrmKey
        ' Counts ticks from the first one that finds the form usable.
        Dim intTick As Integer = 0
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    If fncAnswer() Then Exit Sub
                    Dim frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                    If frm Is Nothing Then Exit Sub
                    intTick += 1
                    ' prm_sub is queued with BeginInvoke on the first such tick only, so the tick
                    ' handler returns at once and later ticks can still answer messages that
                    ' prm_sub raises.
                    If intTick = 1 Then frm.BeginInvoke(New Action(Sub() prm_sub(frm)))
                    ' At 200 ms per tick, 50 ticks is 10 seconds before a form that is still open
                    ' gets closed.
                    If intTick > 50 Then frm.Close()
                End Sub
            tmr.Start()
            ' Returns once the form is closed.
            Call New clsCommon().subShowNextForm(New Form, prm_strName, prm_key, False, True)
        End Using
        Return prm_key
    End Function

    <Fact>
    Public Sub DraftListHandsThePickedDraftToTheCaller()
        ' The picked row belongs to draft 2250; tab-joined parts of select_inf are turned into |
        ' for the comparison.
        Dim key = fncPick(Of frmBaseListSelGen)("frmListSelGen", fncKey(), "原案サラダ")
        Assert.Equal("2250|202008|0|0|2250|1", String.Join("|", key.select_inf).Replace(vbTab, "|"))
    End Sub

    ''' <summary>施設なしの原案キーでも基本献立一覧が開き、時間区分は施設番号 0 の時間（試験データに無し）だけを並べる</summary>
    <Fact>
    Public Sub DraftListOpensWithoutASchool()
        Dim key = fncKey()
        ' No facility in the key.
        key.sisetu = Nothing
        Using tmr As New Timer With {.Interval = 200}
            ' Only answers messages; the assertion below requires that none appeared.
            AddHandler tmr.Tick, Sub(s, e) fncAnswer()
            tmr.Start()
            ' The form is still open after this call returns, so Single below finds it, and
            ' exactly one must be open.
            Call New clsCommon().subShowNextForm(New Form, "frmHListSelGen", key, False, False, True, False)
        End Using
        Dim frm = Application.OpenForms.OfType(Of frmHListSelGen)().Single()
        Try
            Assert.Empty(pri_msgs)
            Dim cmb = ScreenTests.fncFind(Of cmbCombobox)(ScreenTests.fncFind(Of uscComCmb)(frm, "uscTimeKbn"), "cmbCom")
            ' Only the all-times entry, because the test data has no time division for facility 0.
            Assert.Equal({"全ての時間区分"}, cmb.Items.Cast(Of Object).Select(Function(o) cmb.GetItemText(o)))
            Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
            ' The list still shows the draft's dish.
            Assert.Contains(Enumerable.Range(0, lst.Prp_RowCnt), Function(r) Enumerable.Range(0, lst.Prp_ColCnt).Any(Function(c) lst.fncGetText(r, c) = "原案カレー"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DraftListByDateShowsTheDayTheDraftWasSpreadTo()
        ' 8月 3日 is the 反映年月日 20200803 given to the draft in subLoad.
        Dim key = fncPick(Of frmBaseListSelGenDate)("frmListSelGenDate", fncKey(), "8月 3日")
        Assert.Equal("2250|202008|0|0|2250|1", String.Join("|", key.select_inf).Replace(vbTab, "|"))
    End Sub

    <Fact>
    Public Sub FacilityBaseMenuListHandsThePickedMenuToTheCaller()
        ' The expected string has no tab, so select_inf is compared without the replace.
        Dim key = fncPick(Of frmHListSelGen)("frmHListSelGen", fncKey(), "原案カレー")
        Assert.Equal("2250|202008|0|0|2250|1", String.Join("|", key.select_inf))
    End Sub

    <Fact>
    Public Sub FacilityMenuListHandsThePickedPlannedDayToTheCaller()
        Dim key = fncKey()
        ' Planned menus are listed; prm_ary_key carries one True for this screen.
        key.kon_kind = clsEnum.e_kon_kind.yotei : key.prm_ary_key = {True}
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu '施設版の画面（ホストは pkg_shohin_kind=sisetsu で開く）
        Try
            ' 予定唐揚げ is the dish of the planned day 2020-08-03.
            key = fncPick(Of frmHListSelKon)("frmHListSelKon", key, "予定唐揚げ")
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
        Assert.Equal("2250|0|0|2250|20200803", String.Join("|", key.select_inf).Replace(vbTab, "|"))
    End Sub

    <Fact>
    Public Sub FacilityFoodListHandsThePickedFoodToTheCaller()
        Dim key = fncKey()
        ' Food group 20 and code 0 go on the key before the list opens.
        key.shnGun = 20 : key.shnCode = 0
        key = fncPick(Of frmHListSelShn)("frmHListSelShn", key, "試験鶏肉")
        ' The group, the code, an empty branch and the name of the food added in subLoad.
        Assert.Equal({"20", "2250", "", "試験鶏肉"}, key.select_inf)
    End Sub

    <Fact>
    Public Sub BaseMealCountListSumsTheGradesOfADayAndHandsItToTheCaller()
        ' 58 is grades 1 and 2 together, 30 + 28, followed by each grade and by the 牛乳のみ 2 and
        ' 牛乳なし 1 of subLoad's grade 0 row.
        Dim key = fncPick(Of frmBaseListSelShsBase)("frmListSelShsBase", fncKey(), "|58|30|28|2|1")
        ' Facility, branch and the 適応開始日 2020-08-01 of the picked row.
        Assert.Equal("2250|2250|20200801", String.Join("|", key.select_inf).Replace(vbTab, "|"))
    End Sub

    <Fact>
    Public Sub MenuDeleteDeletesThePlannedMenusOfTheRangeAfterConfirmingTheCount()
        Dim key = fncKey()
        Dim frm = ScreenTests.fncOpen(Of frmBaseDkDelKon)("frmDkDelKon", key)
        Try
            ' Facility and branch are set by value, and then the range is the whole of August.
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscSisetuCmb").Prp_SelectedValue = 2250
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscEdaCmb").Prp_SelectedValue = 2250
            Dim dte = ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate")
            dte.Prp_FromDate = #8/1/2020# : dte.Prp_ToDate = #8/31/2020#
            ' The timer answers the delete confirmation with はい.
            subClick(frm, "btnExec")
        Finally
            frm.Close()
        End Try
        ' The count 1 is the single planned day, 2020-08-03; the end message follows.
        Assert.Equal({"削除対象件数は1件です。よろしいですか？", "処理が終了しました。"}, pri_msgs)
        Dim db As New clsDbMain
        ' The facility's dish and food rows are gone along with the day.
        Assert.Equal(0, db.fncGetQueryData("SELECT * FROM T_献立予定料理 WHERE 施設番号 = 2250").Rows.Count)
        Assert.Equal(0, db.fncGetQueryData("SELECT * FROM T_献立予定食品 WHERE 施設番号 = 2250").Rows.Count)
    End Sub

    ''' <summary>原案の削除は原案番号 0 の献立（学校版の原案）を月で消す</summary>
    <Fact>
    Public Sub DraftDeleteDeletesTheDraftsOfTheMonth()
        Dim key = fncKey()
        Dim db As New clsDbMain
        ' Draft number 0 with branch 2250, so these rows do not overlap draft 2250 from subLoad.
        Dim strKey As String = "献立原案番号 = 0 AND 献立枝番 = 2250"
        ' Two drafts in 202008 (menus 1 and 2) and one in 202009; 202008 menu 1 and the 202009
        ' menu each get one dish row.
        db.fncDbExec({"DELETE FROM T_献立基本 WHERE " & strKey, "DELETE FROM T_献立基本料理 WHERE " & strKey,
                      "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数) VALUES (0, '202008', 0, 0, 2250, 1, 1), (0, '202008', 0, 0, 2250, 2, 1), (0, '202009', 0, 0, 2250, 1, 1)",
                      "INSERT INTO T_献立基本料理 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 料理名) VALUES (0, '202008', 0, 0, 2250, 1, 1, '削除カレー'), (0, '202009', 0, 0, 2250, 1, 1, '残すカレー')"})
        Dim frm = ScreenTests.fncOpen(Of frmBaseDkDelGen)("frmDkDelGen", key)
        Try
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscEdaCmb").Prp_SelectedValue = 2250
            ' Only the From date is set, naming the month to delete.
            ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate").Prp_FromDate = #8/1/2020#
            subClick(frm, "btnExec")
        Finally
            frm.Close()
        End Try
        ' Two is the count of the two August base rows.
        Assert.Equal({"削除対象件数は2件です。よろしいですか？", "処理が終了しました。"}, pri_msgs)
        ' The September draft remains.
        Assert.Equal({"202009"}, db.fncGetQueryData("SELECT 献立年月 FROM T_献立基本 WHERE " & strKey).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        ' Only September's dish row is left.
        Assert.Equal(1, db.fncGetQueryData("SELECT * FROM T_献立基本料理 WHERE " & strKey).Rows.Count)
    End Sub

    <Fact>
    Public Sub SavedDraftFileBringsTheDeletedDraftBack()
        Dim key = fncKey()
        Dim db As New clsDbMain
        Const strKey As String = "献立原案番号 = 2250"
        ' Kind Gen opens frmDkSaveGen and frmDkReclGen, and the saved file must end in .calgen.
        subSaveRecl(key, "Gen", "calgen",
            Sub(frm)
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscEdaCmb").Prp_SelectedValue = 2250
                ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate").Prp_FromDate = #8/1/2020#
            End Sub,
            Sub() db.fncDbExec({"DELETE FROM T_献立基本 WHERE " & strKey, "DELETE FROM T_献立基本料理 WHERE " & strKey, "DELETE FROM T_献立基本食品 WHERE " & strKey}))
        ' Both dishes of draft 2250, 原案カレー and 原案サラダ, came back.
        Assert.True(db.fncGetQueryData("SELECT * FROM T_献立基本料理 WHERE " & strKey).Rows.Count = 2, String.Join(" / ", pri_msgs))
        ' Dish 2 is 原案サラダ, whose food was 30 per person in subLoad.
        Assert.Equal(30D, CDec(db.fncGetQueryData("SELECT 一人分量1 FROM T_献立基本食品 WHERE 料理番号 = 2 AND " & strKey).Rows(0)(0)))
    End Sub

    ''' <summary>原案の再利用（未登録の原案のみ追加）で再利用先 2029年6月に同じ献立番号が既にあり何も追加されないと、その原案の反映年月日は消えない</summary>
    <Fact>
    Public Sub DraftReuseThatAddsNothingKeepsTheReflectionDates()
        Dim key = fncKey()
        Dim db As New clsDbMain
        Const strKey As String = "献立原案番号 = 2250 AND 献立年月 = '202906'"
        ' Menu 1 of 2029-06 already exists with 反映年月日1 set, so reusing draft 2250 there meets the
        ' same 献立番号.
        db.fncDbExec({"DELETE FROM T_献立基本 WHERE " & strKey,
                      "INSERT INTO T_献立基本 (献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理数, 反映年月日1) VALUES (2250, '202906', 0, 0, 2250, 1, 1, '20290601')"})
        ' Nothing is deleted between save and reuse; the reuse step only sets its option and its
        ' target month.
        subSaveRecl(key, "Gen", "calgen",
            Sub(frm)
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscEdaCmb").Prp_SelectedValue = 2250
                ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate").Prp_FromDate = #8/1/2020#
            End Sub, Sub() Return,
            Sub(frm)
                ' Turns on uscReclChk and moves the target to June 2029.
                ScreenTests.fncFind(Of uscComChk)(frm, "uscReclChk").Prp_Checked = True
                ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDateSaki").Prp_FromDate = #6/1/2029#
            End Sub)
        ' Read before the cleanup; the cleanup comes before the assertion so a failure leaves no
        ' 2029 row behind.
        Dim strDates As String = String.Join(",", db.fncGetQueryData("SELECT 反映年月日1 FROM T_献立基本 WHERE " & strKey).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        db.fncDbExec({"DELETE FROM T_献立基本 WHERE " & strKey})
        Assert.True(strDates = "20290601", strDates & " / " & String.Join(" / ", pri_msgs))
    End Sub

    <Fact>
    Public Sub SavedDishFileBringsTheDeletedDishBack()
        Dim key = fncKey()
        ' Meal kind 2250 keeps the dish apart from other M_料理 rows.
        key.shokusyu_kbn = 2250
        Dim db As New clsDbMain
        Const strKey As String = "食種区分 = 2250 AND 料理番号 = 2250"
        ' The same delete pair serves both as setup and as the step between save and reuse.
        Dim strDel() As String = {"DELETE FROM M_料理 WHERE " & strKey, "DELETE FROM M_料理明細 WHERE " & strKey}
        ' Large division 22 has 表示順 2250 and small division 50; 23, with 表示順 2249, sits just
        ' before it.
        db.fncDbExec(strDel.Concat({"DELETE FROM M_調理形態 WHERE 調理形態大分類 IN (22, 23)",
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (22, 0, 2250, '試験大', '試験大'), (22, 50, 2251, '試験小', '試験小'), (23, 0, 2249, '試験前', '試験前')",
            "INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (22, 50, 2250, 0, 2250, '試験唐揚げ', 1)",
            "INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1) VALUES (22, 50, 2250, 0, 2250, 1, 20, 2250, '', 1, 1, 60, 60)"}).ToArray())
        ' 利用者と同じく調理形態大分類（表示順）を選ぶと小分類が読まれる
        subSaveRecl(key, "Ryo", "calryo",
            Sub(frm)
                ' From and To both at 2250 limit the save to that one large division.
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscChoriDaiFrom").Prp_SelectedValue = 2250
                ScreenTests.fncFind(Of uscComCmb)(frm, "uscChoriDaiTo").Prp_SelectedValue = 2250
            End Sub, Sub() db.fncDbExec(strDel))
        ' The dish came back at its place.
        Assert.True(db.fncGetQueryData("SELECT * FROM M_料理 WHERE 料理名 = '試験唐揚げ' AND " & strKey).Rows.Count = 1, String.Join(" / ", pri_msgs))
        ' Its detail row keeps 60 per person.
        Assert.Equal(60D, CDec(db.fncGetQueryData("SELECT 一人分量1 FROM M_料理明細 WHERE " & strKey).Rows(0)(0)))
    End Sub

    ''' <summary>保存したデータ一式を「全て」(0) または「個々に指定」(1、初期の選択：システム・マスター・原案ほか) で再利用すると、消した原案が戻る</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SavedDataFileBringsTheDeletedDraftBack(ByVal prm_intReclObj As Integer)
        Dim key = fncKey()
        Dim db As New clsDbMain
        Const strKey As String = "献立原案番号 = 2250"
        ' The whole data set needs no settings on the save screen; on the reuse screen uscReclObj
        ' is set to 0 or 1 from the InlineData.
        subSaveRecl(key, "Data", "calhs", Sub(frm) Return,
            Sub() db.fncDbExec({"DELETE FROM T_献立基本 WHERE " & strKey, "DELETE FROM T_献立基本料理 WHERE " & strKey, "DELETE FROM T_献立基本食品 WHERE " & strKey}),
            Sub(frm) ScreenTests.fncFind(Of uscRadioGrpEx)(frm, "uscReclObj").Prp_BtnSelectedIdx = prm_intReclObj)
        ' Both dishes and the one base row are back.
        Assert.True(db.fncGetQueryData("SELECT * FROM T_献立基本料理 WHERE " & strKey).Rows.Count = 2, String.Join(" / ", pri_msgs))
        Assert.Equal(1, db.fncGetQueryData("SELECT * FROM T_献立基本 WHERE " & strKey).Rows.Count)
    End Sub

    ''' <summary>必須の入力の検査：再利用元のファイルを選ばずに実行すると、選択を求めて何もしない</summary>
    <Fact>
    Public Sub DataReuseWithNoSourceFileAsksForOne()
        Dim key = fncKey()
        ' Set the same way as in subSaveRecl before the reuse screen opens.
        key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        Dim frm = ScreenTests.fncOpen(Of frmBaseDkReclData)("frmDkReclData", key)
        Try
            ' No file has been chosen, so only the required-input message appears.
            subClick(frm, "btnExec")
        Finally
            frm.Close()
        End Try
        Assert.Equal({"再利用元を指定して下さい。"}, pri_msgs)
    End Sub

    ''' <summary>範囲にデータが無い検査：献立の削除で献立の無い月を選ぶと「該当するデータがありません」と出て何も消さない</summary>
    <Fact>
    Public Sub MenuDeleteOnAMonthWithNoMenuSaysThereIsNoDataAndDeletesNothing()
        Dim key = fncKey()
        Dim frm = ScreenTests.fncOpen(Of frmBaseDkDelKon)("frmDkDelKon", key)
        Try
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscSisetuCmb").Prp_SelectedValue = 2250
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscEdaCmb").Prp_SelectedValue = 2250
            Dim dte = ScreenTests.fncFind(Of uscComDateFromTo)(frm, "uscDate")
            ' September 2020, which has no planned menu for 2250.
            dte.Prp_FromDate = #9/1/2020# : dte.Prp_ToDate = #9/30/2020#
            subClick(frm, "btnExec")
        Finally
            frm.Close()
        End Try
        Assert.Equal({"該当するデータがありません。"}, pri_msgs)
        ' The August dish row is still there.
        Assert.Equal(1, New clsDbMain().fncGetQueryData("SELECT * FROM T_献立予定料理 WHERE 施設番号 = 2250").Rows.Count)
    End Sub

    ''' <summary>料理登録の一括保存：キーの料理をその料理の場所（調理形態・食種・番号）へ料理マスタとして書く</summary>
    <Fact>
    Public Sub DishRegistrationInBatchWritesTheDishIntoTheDishMaster()
        Dim key = fncKey()
        Dim db As New clsDbMain
        Const strKey As String = "食種区分 = 2250 AND 料理番号 = 2251"
        db.fncDbExec({"DELETE FROM M_料理 WHERE " & strKey, "DELETE FROM M_料理明細 WHERE " & strKey})
        ' Unit price 72 and 60 per person in the first hitori entry; the second entry is left at
        ' its defaults.
        Dim shn As New clsShard.srtRyoriShn With {.mei_no = 1, .shnGun = "20", .shnCode = "2250", .shnEda = "", .h_tani = 1, .u_tani = 1, .tanka = 72,
            .hitori = {New clsShard.srtRyoriHitori With {.h_bun = 60, .h_g = 60}, New clsShard.srtRyoriHitori}}
        ' Place 22-50, meal kind 2250, number 2251.
        key.ryori = New clsShard.srtRyori With {.t_dai = 22, .t_sho = 50, .shokusyu_kbn = 2250, .ryo_no = 2251, .name = "登録唐揚げ", .kana = "", .tyori_siji = "揚げる", .memo = "", .img_id = "", .mei_cnt = 1, .shn = {shn}}
        ' Mode ry_save_ry is put into the key before the screen opens.
        key.subSetPrmKey(clsEnum.e_ryo_save_mode.ry_save_ry)
        ' Opening and closing is enough: no button is clicked, yet afterwards the dish is in the
        ' master.
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditRyoSave)("frmEditRyoSave", key)
        frm.Close()
        Assert.True(db.fncGetQueryData("SELECT * FROM M_料理 WHERE 料理名 = '登録唐揚げ' AND 調理指示 = '揚げる' AND 調理形態大分類 = 22 AND 調理形態小分類 = 50 AND " & strKey).Rows.Count = 1, String.Join(" / ", pri_msgs))
        ' The detail row holds the group, the code, the per-person amount and the price given in
        ' the key.
        Assert.Equal("20|2250|60|72", String.Join("|", db.fncGetQueryData("SELECT 食品群, 食品コード, 一人分量1, 単価 FROM M_料理明細 WHERE " & strKey).Rows(0).ItemArray))
    End Sub

    ''' <summary>
    ''' 料理登録（対話）：調理形態 2400（大）-1（小）の料理番号 2 に「旧煮物」を置き、キーに登録する料理「登録煮物」（食品 20-2250 を 60）と
    ''' prm_ary_key を入れて名前でモーダルに開き、prm_sub をする。返ったキーを返す
    ''' </summary>
    Private Shared Function fncRyoSave(ByVal prm_ary_key() As Object, ByVal prm_sub As Action(Of frmBaseEditRyoSave), Optional ByVal prm_blnPreset As Boolean = False) As clsShard.srtPrmKey
        Dim key = fncKey()
        ' Slot 2400-1 number 2 holds 旧煮物 with no details; no other dish exists under 2400.
        Call New clsDbMain().fncDbExec({"DELETE FROM M_調理形態 WHERE 調理形態大分類 = 2400", "DELETE FROM M_料理 WHERE 調理形態大分類 = 2400", "DELETE FROM M_料理明細 WHERE 調理形態大分類 = 2400",
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (2400, 0, 2400, '二四大', '二四大'), (2400, 1, 2401, '二四小', '二四小')",
            "INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (2400, 1, 0, 0, 2, '旧煮物', 0)"})
        ' The same food, at 60 per person.
        Dim shn As New clsShard.srtRyoriShn With {.mei_no = 1, .shnGun = "20", .shnCode = "2250", .shnEda = "", .h_tani = 1, .u_tani = 1,
            .hitori = {New clsShard.srtRyoriHitori With {.h_bun = 60, .h_g = 60}, New clsShard.srtRyoriHitori}}
        key.ryori = New clsShard.srtRyori With {.name = "登録煮物", .kana = "", .tyori_siji = "", .memo = "", .img_id = "", .mei_cnt = 1, .shn = {shn}}
        '取込（再利用）では呼出元が元の料理のキーを入れ、その場所が開いて選ばれている
        If prm_blnPreset Then key.ryori.t_dai = 2400 : key.ryori.t_sho = 1 : key.ryori.ryo_no = 2
        ' The first element is the save mode; the import case adds a second element.
        key.prm_ary_key = prm_ary_key
        ' The dialog is opened by name, and prm_sub runs once the dialog is usable.
        Return fncDialog(Of frmBaseEditRyoSave)("frmEditRyoSave", key, prm_sub)
    End Function

    ''' <summary>
    ''' 料理登録の一覧で調理形態 2400-1 を選び（読込で先頭の番号が選ばれて出る登録の確認は断る）、
    ''' prm_strText を含む行（料理名か空き番号）をクリックする（確認には「はい」）
    ''' </summary>
    Private Shared Sub subPickSlot(ByVal prm_frm As frmBaseEditRyoSave, ByVal prm_strText As String)
        ' Each top node's Tag is the large and small division joined by a tab; 2400 with 0 is the
        ' large node, and its first child is the one selected.
        Dim trv = ScreenTests.fncFind(Of TreeView)(prm_frm, "trvTkt")
        ' Selecting the node loads the list and selects the first number, which raises a
        ' confirmation; pri_blnNo makes the timer answer it with いいえ.
        pri_blnNo = True
        trv.SelectedNode = trv.Nodes.Cast(Of TreeNode)().First(Function(n) n.Tag.ToString = "2400" & vbTab & "0").Nodes(0)
        ' Reset before the row click so that its confirmation gets はい.
        pri_blnNo = False
        ' The text 旧煮物 picks number 2; a bare number such as 3 picks an empty slot.
        subClickRow(ScreenTests.fncFind(Of uscComList)(prm_frm, "spdListRyo"), prm_strText)
    End Sub

    ''' <summary>料理画面からの登録：選んだ場所に上書きし、その場所のキーを呼出元へ返す</summary>
    <Fact>
    Public Sub DishRegistrationFromTheDishScreenOverwritesThePickedSlotAndHandsItsKeyBack()
        ' Mode ryo_save_ryo, with slot number 2, which holds 旧煮物.
        Dim key = fncRyoSave({clsEnum.e_ryo_save_mode.ryo_save_ryo}, Sub(frm) subPickSlot(frm, "旧煮物"))
        Dim db As New clsDbMain
        Assert.True(db.fncGetQueryData("SELECT * FROM M_料理 WHERE 料理名 = '登録煮物' AND 調理形態大分類 = 2400 AND 調理形態小分類 = 1 AND 料理番号 = 2").Rows.Count = 1, String.Join(" / ", pri_msgs))
        Assert.Equal("20|2250|60", String.Join("|", db.fncGetQueryData("SELECT 食品群, 食品コード, 一人分量1 FROM M_料理明細 WHERE 料理番号 = 2 AND 調理形態大分類 = 2400").Rows(0).ItemArray))
        ' The returned key carries slot 2400-1-2.
        Assert.Equal("2400|1|2", String.Join("|", key.ryori.t_dai, key.ryori.t_sho, key.ryori.ryo_no))
    End Sub

    ''' <summary>献立画面からの登録：一覧の空き番号 3 を選ぶと、新しい料理として入れたメモとともに料理マスタに書く</summary>
    <Fact>
    Public Sub DishRegistrationFromTheMenuScreenPutsANewDishWithItsMemoIntoAFreeNumber()
        fncRyoSave({clsEnum.e_ryo_save_mode.ryo_save_kon},
            Sub(frm)
                ' The memo is typed before the slot is picked.
                ScreenTests.fncFind(Of uscComText)(frm, "uscMemo").Prp_Text = "2400memo"
                ' 3 is a number with no dish under 2400-1.
                subPickSlot(frm, "3")
            End Sub)
        Assert.True(New clsDbMain().fncGetQueryData("SELECT * FROM M_料理 WHERE 料理名 = '登録煮物' AND メモ = '2400memo' AND 調理形態大分類 = 2400 AND 調理形態小分類 = 1 AND 料理番号 = 3").Rows.Count = 1, String.Join(" / ", pri_msgs))
        ' The last message shown mentions 新規登録.
        Assert.Contains("新規登録", pri_msgs.Last())
    End Sub

    ''' <summary>料理の再利用（個々に確認）からの取込：登録は開いた場所に書いて dk_exec、スキップは書かずに dk_skip を返す（中止は次の再利用の試験）</summary>
    <Theory>
    <InlineData("btnUpdate", clsEnum.e_dk_kakunin.dk_exec, "登録煮物")>
    <InlineData("btnKakuninSkip", clsEnum.e_dk_kakunin.dk_skip, "旧煮物")>
    Public Sub DishImportSavesOnRegisterAndReturnsTheAnswer(ByVal prm_strBtn As String, ByVal prm_answer As clsEnum.e_dk_kakunin, ByVal prm_strName As String)
        ' prm_blnPreset opens with slot 2400-1-2 already chosen, and the button is clicked right
        ' away.
        Dim key = fncRyoSave({clsEnum.e_ryo_save_mode.ryo_save_dk, clsEnum.e_dk_kakunin.dk_exec}, Sub(frm) ScreenTests.fncFind(Of Button)(frm, prm_strBtn).PerformClick(), True)
        ' The answer comes back in prm_ary_key(0).
        Assert.Equal(prm_answer, CType(key.prm_ary_key(0), clsEnum.e_dk_kakunin))
        ' Only the register button replaces 旧煮物 with 登録煮物.
        Assert.Equal(prm_strName, New clsDbMain().fncGetQueryData("SELECT 料理名 FROM M_料理 WHERE 調理形態大分類 = 2400 AND 調理形態小分類 = 1 AND 料理番号 = 2").Rows(0)(0))
    End Sub

    ''' <summary>料理の再利用を「個々に確認する」で実行し、最初の取込の確認で中止すると、残りの料理は確かめずに止める（どれも書かない）</summary>
    <Fact>
    Public Sub DishReuseOneByOneEndsAtTheFirstStop()
        Dim key = fncKey()
        ' Meal kind 2400 is the key of the two dishes.
        key.shokusyu_kbn = 2400
        Dim db As New clsDbMain
        Const strKey As String = "食種区分 = 2400 AND 調理形態大分類 = 2400"
        Dim strDel() As String = {"DELETE FROM M_料理 WHERE " & strKey, "DELETE FROM M_料理明細 WHERE " & strKey}
        ' Division 2400-1 holds dishes 2401 and 2402, each with one detail; large division 2401
        ' has no dish.
        db.fncDbExec(strDel.Concat({"DELETE FROM M_調理形態 WHERE 調理形態大分類 IN (2400, 2401)",
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (2400, 0, 2400, '二四大', '二四大'), (2400, 1, 2401, '二四小', '二四小'), (2401, 0, 2410, '二四次', '二四次')",
            "INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (2400, 1, 2400, 0, 2401, '再煮物一', 1), (2400, 1, 2400, 0, 2402, '再煮物二', 1)",
            "INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1) VALUES (2400, 1, 2400, 0, 2401, 1, 20, 2250, '', 1, 1, 60, 60), (2400, 1, 2400, 0, 2402, 1, 20, 2250, '', 1, 1, 60, 60)"}).ToArray())
        ' Records each confirmation form already answered.
        Dim seen As New HashSet(Of Form)
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    Dim frm = Application.OpenForms.OfType(Of frmBaseEditRyoSave)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                    ' Each new form gets btnEnd clicked once, queued with BeginInvoke; seen.Add
                    ' returns False for a form already handled.
                    If frm IsNot Nothing AndAlso seen.Add(frm) Then frm.BeginInvoke(New Action(AddressOf ScreenTests.fncFind(Of Button)(frm, "btnEnd").PerformClick))
                End Sub
            tmr.Start()
            ' Save and reuse run inside the Using, so the timer watches for confirmation forms
            ' throughout; uscUwagaki is set to index 2 before the reuse runs.
            subSaveRecl(key, "Ryo", "calryo",
                Sub(frm)
                    ScreenTests.fncFind(Of uscComCmb)(frm, "uscChoriDaiFrom").Prp_SelectedValue = 2400
                    ScreenTests.fncFind(Of uscComCmb)(frm, "uscChoriDaiTo").Prp_SelectedValue = 2400
                End Sub, Sub() db.fncDbExec(strDel),
                Sub(frm) ScreenTests.fncFind(Of uscRadioGrpEx)(frm, "uscUwagaki").Prp_BtnSelectedIdx = 2)
        End Using
        ' Exactly one confirmation form was seen, so the second dish was never asked about.
        Assert.True(seen.Count = 1, seen.Count & ": " & String.Join(" / ", pri_msgs))
        ' Neither dish was written back.
        Assert.Equal(0, db.fncGetQueryData("SELECT * FROM M_料理 WHERE " & strKey).Rows.Count)
    End Sub

    ''' <summary>再利用確認（削除）：削除フラグで実行ボタンが「削　除」になり、実行・スキップ・中止の答えを prm_ary_key(0) に返す</summary>
    <Fact>
    Public Sub ConfirmDialogReturnsTheAnswerOfEachButton()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim strCaption As String = ""
        ' Select is lazy: ToArray runs the three dialogs one after another, in button order.
        Dim answers = {"btnExecute", "btnKakuninSkip", "btnEnd"}.Select(
            Function(b)
                ' Set again before each opening, because every dialog writes its answer into
                ' prm_ary_key.
                key.subSetPrmKey(clsEnum.e_save_kind.gen, True)
                Return CType(fncDialog(Of frmBaseDkKakunin)("frmDkKakunin", key,
                    Sub(frm)
                        ' Read on each opening; the assertion uses the value from the last dialog.
                        strCaption = ScreenTests.fncFind(Of Button)(frm, "btnExecute").Text
                        ScreenTests.fncFind(Of Button)(frm, b).PerformClick()
                    End Sub).prm_ary_key(0), clsEnum.e_dk_kakunin)
            End Function).ToArray()
        ' The execute button's caption on the last dialog.
        Assert.Equal("削　除", strCaption)
        ' Execute, skip and stop, in button order.
        Assert.Equal({clsEnum.e_dk_kakunin.dk_exec, clsEnum.e_dk_kakunin.dk_skip, clsEnum.e_dk_kakunin.dk_stop}, answers)
    End Sub

    ''' <summary>基準値の学校区分を選ぶと、原案の献立の PFC グラフをプレビューに出す（プレビューの本を保存して読む）</summary>
    <Fact>
    Public Sub StandardSchoolPickPreviewsThePfcGraphOfTheDraftMenu()
        Dim key = fncKey()
        ' Report data is loaded as well, on top of subLoad.
        ReportTests.subLoadData()
        '呼出元の原案入力画面がワークに置いた原案を読む
        Call New clsDbMain().fncDbExec({"T_献立基本", "T_献立基本料理", "T_献立基本食品"}.SelectMany(Function(t) {"DELETE FROM WK_" & t, "INSERT INTO WK_" & t & " SELECT * FROM " & t & " WHERE 献立原案番号 = 2250"}).ToArray())
        key.subSetPrmKey(22, 2250, 2250, 2250, "試験枝", "202008", 1)
        ' A unique .xls path for the saved preview book.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "kijun" & Guid.NewGuid.ToString("N") & ".xls")
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    If fncAnswer() Then Exit Sub
                    ' Once the preview is open, its book is saved as .xls and the preview is
                    ' closed.
                    Dim pre = Application.OpenForms.OfType(Of frmBasePreview)().FirstOrDefault(Function(f) f.Visible)
                    If pre IsNot Nothing Then
                        ScreenTests.fncFind(Of AdvanceSoftware.VBReport7.ViewerControl)(pre, "viewerControl").SaveAs(strFile, AdvanceSoftware.VBReport7.xlsVersion.xls2003)
                        pre.Close()
                        Exit Sub
                    End If
                    Dim frm = Application.OpenForms.OfType(Of frmBaseKijunSclSel)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                    ' More than one message means something beyond the 実行 marker was shown, so the
                    ' selection form is closed to end the modal call.
                    If frm IsNot Nothing AndAlso pri_msgs.Count > 1 Then frm.Close() : Exit Sub
                    ' 実行 goes into pri_msgs as a marker so btnExecute is clicked only once; it
                    ' also counts in the check above.
                    If frm IsNot Nothing AndAlso Not pri_msgs.Contains("実行") Then pri_msgs.Add("実行") : frm.BeginInvoke(New Action(AddressOf ScreenTests.fncFind(Of Button)(frm, "btnExecute").PerformClick))
                End Sub
            tmr.Start()
            ' Returns once the selection form is closed.
            Call New clsCommon().subShowNextForm(New Form, "frmKijunSclSel", key, False, True)
        End Using
        ' The file is missing when no preview appeared; the messages tell why.
        Assert.True(IO.File.Exists(strFile), String.Join(" / ", pri_msgs))
        Dim rows As New List(Of String)
        Using fs As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)
            ' NPOI reads the .xls, and each row becomes its cells' text joined by |.
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
            For Each row As NPOI.SS.UserModel.IRow In wb.GetSheetAt(0)
                rows.Add(String.Join("|", row.Cells.Select(Function(c) c.ToString())))
            Next
        End Using
        ' 600 is the energy standard of 施設区分 22 from subLoad, 306 is the draft's energy, and 51 is
        ' 306 / 600 as a percentage.
        Assert.Contains("エネルギー|kcal|600|||306|||51", rows)
    End Sub

End Class
