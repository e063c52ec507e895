Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' コンボのテスト：画面の設定する種類で一覧が入り、値で選んだ行が選ばれる
''' </summary>
Public Class ComboTests

    ''' <summary>ユーザーが選ぶのと同じく、表示名がその文字で終わる行を選ぶ</summary>
    Private Shared Sub subPick(ByVal prm_frm As Form, ByVal prm_strCmb As String, ByVal prm_strText As String)
        ' Finds the inner cmbCombobox named "cmbCom" inside the named uscComCmb, so the pick goes
        ' through the same combo box a user clicks.
        Dim cmb = ScreenTests.fncFind(Of cmbCombobox)(ScreenTests.fncFind(Of uscComCmb)(prm_frm, prm_strCmb), "cmbCom")
        ' Picks the first row whose displayed text ends with prm_strText, so a row still matches
        ' when its text holds more before the wanted name; First throws when no row matches, which
        ' fails the test at the pick itself.
        cmb.SelectedIndex = Enumerable.Range(0, cmb.Items.Count).First(Function(i) cmb.GetItemText(cmb.Items(i)).EndsWith(prm_strText))
        ' Lets the messages raised by the selection change run before the caller reads or changes
        ' anything else on the form.
        Application.DoEvents()
    End Sub

    ''' <summary>料理名設定：M_調理形態 の大分類・小分類を選べ、選んだ分類が呼び出し元に返る</summary>
    <Fact>
    Public Sub RyoNameSetListsTheCookingStylesAndReturnsThePickedOne()
        Dim key = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Removes any earlier copies of classes 1501 and 1502 before inserting them, so a rerun
        ' sees the same rows; only 1502 gets a minor class, with number 3.
        db.fncDbExec({"DELETE FROM M_調理形態 WHERE 調理形態大分類 IN (1501, 1502)",
                      "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名) VALUES (1501, 0, 1501, '試験大分類一')",
                      "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名) VALUES (1502, 0, 1502, '試験大分類二')",
                      "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名) VALUES (1502, 3, 1503, '試験小分類')"})
        Dim frm = ScreenTests.fncOpen(Of frmBaseRyoNameSet)("frmRyoNameSet", key)
        Try
            subPick(frm, "uscChouriDai", "試験大分類二")
            ' The minor class is picked after the major class, the order a user follows; the pair
            ' 1502, 3 asserted below is the row inserted as 試験小分類.
            subPick(frm, "uscChouriSho", "試験小分類")
            ScreenTests.fncFind(Of uscComText)(frm, "uscRyoName").Prp_Text = "試験料理"
            ' After execute, the picked classes are read back from the form's key rather than from
            ' the combo boxes.
            ScreenTests.fncFind(Of Button)(frm, "btnExecute").PerformClick()
            ' pro_srtPrmkey is a non-public instance field, so reflection looks it up on
            ' frmBaseOrg, the type given here.
            Dim ret = CType(GetType(frmBaseOrg).GetField("pro_srtPrmkey", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), clsShard.srtPrmKey)
            Assert.Equal({1502, 3}, {ret.ryori.t_dai, ret.ryori.t_sho})
        Finally
            ' Closing in Finally also runs when an assertion fails, so the form is not left open
            ' for later tests.
            frm.Close()
        End Try
    End Sub

    ''' <summary>枝番コンボ：「全て」行の下で選んだ枝番は、一覧を読み直しても選ばれたまま</summary>
    <Fact>
    Public Sub ReloadKeepsThePickedRowUnderTheAllRow()
        Dim key = ComCalHost.modStart.fncInitKey()
        ' The branch picked below must come from this shared data; if no branch text ends with
        ' 二十枝, subPick throws.
        ReportTests.subLoadData()
        Dim frm As New Form
        ' The control is built without a screen; the eda kind makes subSetInit fill it with branch
        ' rows.
        Dim usc As New uscComCmb With {.Name = "uscEda", .Prp_CmbKind = clsEnum.e_cmb_kind.eda}
        frm.Controls.Add(usc)
        ' The control has to sit on a shown form so subPick can find it by name and its messages
        ' run.
        frm.Show()
        Try
            ' "全て" is passed as the extra first row, so the picked branch sits below it; the
            ' assertion after subReload checks that the same branch text is still the selected
            ' one.
            usc.subSetInit(key, "", "全て")
            subPick(frm, "uscEda", "二十枝")
            usc.subReload()
            Assert.EndsWith("二十枝", usc.fncGetSelectedText())
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>献立再利用：献立保存のファイルを既定のまま再利用すると、献立は元の学校・枝番に戻る</summary>
    <Fact>
    Public Sub ReclKonPutsTheMenusBackUnderTheirSchoolAndBranch()
        Dim key = ComCalHost.modStart.fncInitKey()
        ' 1515 is the 食種区分 of the 食種 row and of the menu inserted below, so the key matches the
        ' test menu.
        key.shokusyu_kbn = 1515
        Dim db As New clsDbMain
        ' Kept as its own array because it runs again after saving, to empty the 2015 menus before
        ' the reuse.
        Dim strDel() As String = {"DELETE FROM T_献立予定 WHERE 献立日 LIKE '2015%'", "DELETE FROM T_献立予定料理 WHERE 献立日 LIKE '2015%'"}
        ' Seeds one menu with one dish on 2015-01-05 for school 15, branch 15 and food type 1515,
        ' after clearing any earlier copies.
        db.fncDbExec(strDel.Concat({"DELETE FROM M_施設 WHERE 施設番号 = 15", "DELETE FROM M_献立枝番 WHERE 献立枝番 = 15", "DELETE FROM M_食種 WHERE 食種区分 = 1515",
                                    "INSERT INTO M_食種 (食種区分, 食種名, 食種番号) VALUES (1515, '試験食', 1515)",
                                    "INSERT INTO M_施設 (施設番号, 施設名, 施設略称) VALUES (15, '試験学校一', '試験一')",
                                    "INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) VALUES (15, '試験枝番一')",
                                    "INSERT INTO T_献立予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (15, 0, 1515, 15, '20150105', 1)",
                                    "INSERT INTO T_献立予定料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 料理名) VALUES (15, 0, 1515, 15, '20150105', 1, '試験料理')"}).ToArray())
        ' A fresh folder named with a GUID, so the single-file check below sees only this run's
        ' output.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dksave" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)
        ' Supplies subClick, which answers the messages and the file dialog; pri_msgs gathers the
        ' message text used in failure output.
        Dim ans As New DataSaveTests

        '保存（試験学校・試験枝番の 2015/01/05）
        Dim frmSave = ScreenTests.fncOpen(Of frmBaseDkSaveKon)("frmDkSaveKon", key)
        Try
            subPick(frmSave, "uscSisetuCmb", "試験学校一")
            subPick(frmSave, "uscEdaCmb", "試験枝番一")
            Dim uscDate = ScreenTests.fncFind(Of uscComDateFromTo)(frmSave, "uscDate")
            uscDate.Prp_FromDate = #1/5/2015#
            uscDate.Prp_ToDate = #1/5/2015#
            ScreenTests.fncFind(Of uscComText)(frmSave, "uscSavePlace").Prp_Text = strDir
            ans.subClick(frmSave, "btnExec")
        Finally
            frmSave.Close()
        End Try
        ' Exactly one .calkon file is expected; otherwise the messages shown during the save
        ' become the failure text.
        Dim strFiles() As String = IO.Directory.GetFiles(strDir, "*.calkon")
        Assert.True(strFiles.Length = 1, String.Join(" / ", ans.pri_msgs))
        ' With the 2015 menus deleted, the only way the row can be there afterwards is the reuse.
        db.fncDbExec(strDel)

        '再利用（再利用先は既定のまま）
        Dim frmRecl = ScreenTests.fncOpen(Of frmBaseDkReclKon)("frmDkReclKon", key)
        Try
            ' The reuse screen's file dialog is a non-public property of frmBaseDkReclOrg; handing
            ' it to ans lets the timer fill in the file when the dialog opens.
            ans.pri_dlg = CType(GetType(frmBaseDkReclOrg).GetProperty("OpenFileDialog1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmRecl), OpenFileDialog)
            ans.pri_strFile = strFiles(0)
            ' btnRecl opens the file dialog, which is answered with pri_strFile; btnExec then runs
            ' the reuse with the target left at its default.
            ans.subClick(frmRecl, "btnRecl")
            ans.subClick(frmRecl, "btnExec")
        Finally
            frmRecl.Close()
        End Try
        ' The menu must return under school 15 and branch 15 as it was saved.
        Dim dt = db.fncGetQueryData("SELECT 施設番号, 献立枝番 FROM T_献立予定 WHERE 献立日 = '20150105'")
        ' On failure, the message lists each school-branch pair found, followed by the collected
        ' messages.
        Assert.True(dt.Rows.Count = 1 AndAlso CInt(dt.Rows(0)(0)) = 15 AndAlso CInt(dt.Rows(0)(1)) = 15,
                    String.Join(" / ", dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "-" & r(1)).Concat(ans.pri_msgs)))
    End Sub

End Class
