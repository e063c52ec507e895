Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' データ保守（保存・再利用）のテスト：ホストと同じく画面を名前で開き、ボタンから実行する
''' </summary>
Public Class DataSaveTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Friend pri_msgs As New List(Of String)
    ''' <summary>ファイル選択ダイアログに入れるファイル</summary>
    Friend pri_strFile As String = ""
    ''' <summary>
    ''' The open file dialog of the reuse screen; the test sets it before clicking, and subAnswer
    ''' reaches into its private controls.
    ''' </summary>
    Friend pri_dlg As OpenFileDialog

    ''' <summary>
    ''' 開いたメッセージには先頭のボタン（はい／OK）で、ファイル選択には pri_strFile を入れて答える
    ''' </summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' Both fields read below are private instance fields of FileDialog.
        Const flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The shared answerer is given pri_msgs to collect message text, and this handler for the
        ' file dialog.
        ScreenTests.subAnswerAll(pri_msgs,
            Sub(frm)
                ' The file dialog appears as a visible form whose type is named DialogForm.
                If frm.GetType().Name = "DialogForm" AndAlso frm.Visible Then
                    ' The path is typed into the dialog's file-name box, and its open button is
                    ' then pressed, as a user would do.
                    CType(GetType(FileDialog).GetField("fileNameComboBox", flg).GetValue(pri_dlg), ComboBox).Text = pri_strFile
                    CType(GetType(FileDialog).GetField("openSaveButton", flg).GetValue(pri_dlg), Button).PerformClick()
                End If
            End Sub)
    End Sub

    ''' <summary>ボタンを押す（その間に出るメッセージ・ダイアログには subAnswer で答える）</summary>
    Friend Sub subClick(ByVal prm_frm As Form, ByVal prm_strBtn As String)
        ' A Windows Forms Timer ticks on the UI thread, so it still fires while a message or
        ' dialog opened by the click runs its own message loop; Using disposes it, so no ticks
        ' remain after the click returns.
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            ScreenTests.fncFind(Of Button)(prm_frm, prm_strBtn).PerformClick()
            ' Lets messages still queued after the click run before the caller goes on.
            Application.DoEvents()
        End Using
    End Sub

    ''' <summary>
    ''' Counts vendor 951, which is expected 0 times after the delete and once after the reuse.
    ''' </summary>
    Private Function fncGyoCount(ByVal db As clsDbMain) As Integer
        Return db.fncGetQueryData("SELECT * FROM M_業者 WHERE 業者コード = 951").Rows.Count
    End Function

    ''' <summary>
    ''' Saves the master tables to a .calmst file, deletes two vendors, reuses the file and checks
    ''' that both come back, including a NULL in the numeric column 月.
    ''' </summary>
    <Fact>
    Public Sub SavedMasterFileBringsADeletedRowBack()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' The key carries the current database version read through the connection string, and the
        ' save and reuse screens receive the key.
        key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        Dim db As New clsDbMain
        '数値の欄が空（NULL）の業者 3460 も保存・再利用できる
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード IN (951, 3460)", "INSERT INTO M_業者 (業者略称, 業者名, 業者コード) VALUES ('保存', '保存試験業者', 951)",
                      "INSERT INTO M_業者 (業者略称, 業者名, 業者コード, 月) VALUES ('空欄', '空欄試験業者', 3460, NULL)"})
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dksave" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)

        '保存（保存先はフォルダ選択ダイアログが入れる欄に入れる）
        Dim frmSave = ScreenTests.fncOpen(Of frmBaseDkSaveMst)("frmDkSaveMst", key)
        Try
            ' The folder is written into the same text field that the folder dialog would fill, so
            ' no dialog is needed.
            ScreenTests.fncFind(Of uscComText)(frmSave, "uscSavePlace").Prp_Text = strDir
            subClick(frmSave, "btnExec")
        Finally
            frmSave.Close()
        End Try
        Dim strFiles() As String = IO.Directory.GetFiles(strDir, "*.calmst")
        Assert.True(strFiles.Length = 1, String.Join(" / ", pri_msgs))

        ' Both vendors are deleted, so only the reuse can bring them back.
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード IN (951, 3460)"})
        Assert.Equal(0, fncGyoCount(db))

        '再利用
        Dim frmRecl = ScreenTests.fncOpen(Of frmBaseDkReclMst)("frmDkReclMst", key)
        Try
            pri_dlg = CType(GetType(frmBaseDkReclOrg).GetProperty("OpenFileDialog1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmRecl), OpenFileDialog)
            pri_strFile = strFiles(0)
            subClick(frmRecl, "btnRecl")
            subClick(frmRecl, "btnExec")
        Finally
            frmRecl.Close()
        End Try
        ' The NULL check is counted before vendor 3460 is deleted, and asserted afterwards, so the
        ' row is removed even when the count is wrong.
        Dim intNullCnt As Integer = db.fncGetQueryData("SELECT * FROM M_業者 WHERE 業者コード = 3460 AND 月 IS NULL").Rows.Count
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード = 3460"})
        Assert.True(fncGyoCount(db) = 1, String.Join(" / ", pri_msgs))
        Assert.Equal(1, intNullCnt)
        'bit 列の True は 1 で戻る（アレルギー色設定は表示フラグ=1 の行を読む）
        Assert.Equal(1, db.fncGetQueryData("SELECT * FROM M_アレルギー項目 WHERE 表示フラグ = 1 AND アレルギー項目コード = " & clsShard.pub_AlrFukusuCd).Rows.Count)
    End Sub

    ''' <summary>献立保存の献立一覧：料理 10 品の献立（学校 3150、2032年6月1日）の一覧は、横のバーの右矢印で 料理10 まで送れる</summary>
    <Fact>
    Public Sub MenuListOfTheSaveScreenScrollsWithItsBarToTheTenthDish()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' Loads the shared data that holds the menu opened below.
        ReportTests.subLoadData()
        Dim strSeen As String = ""
        Dim frm = ScreenTests.fncOpen(Of frmBaseDkSaveKon)("frmDkSaveKon", key)
        Try
            ScreenTests.fncFind(Of uscComCmb)(frm, "uscSisetuCmb").Prp_SelectedValue = 3150
            ' The list form is handled from a timer tick, because PerformClick on btnList does not
            ' return while its click handler runs.
            Using tmr As New Timer With {.Interval = 200}
                AddHandler tmr.Tick, Sub()
                                         Dim frmList = Application.OpenForms.OfType(Of frmBaseListSelKon)().FirstOrDefault(Function(f) f.Visible)
                                         If frmList Is Nothing Then Exit Sub
                                         ' Stopped first so later ticks cannot act again on the
                                         ' same list.
                                         tmr.Stop()
                                         Dim lst = ScreenTests.fncFind(Of uscComList)(frmList, "spdList")
                                         Dim spd = ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(lst, "spdList")
                                         GridTests.subClickBarRight(spd, 10)
                                         ' 料理10 は 14 列目
                                         strSeen = lst.fncGetText(0, 14) & ":" & GridTests.fncColShown(spd, 14)
                                         ' Closing the list lets the btnList click return.
                                         frmList.Close()
                                     End Sub
                tmr.Start()
                ' btnList is the button inside the uscDateFrom control.
                ScreenTests.fncFind(Of Button)(ScreenTests.fncFind(Of Control)(frm, "uscDateFrom"), "btnList").PerformClick()
            End Using
        Finally
            frm.Close()
        End Try
        Assert.Equal("試験料理10:True", strSeen)
    End Sub

    ''' <summary>食品の再利用は作業テーブルを通る（全ての食品を保存し、消した食品が戻る）</summary>
    <Fact>
    Public Sub SavedFoodFileBringsADeletedFoodBack()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        Dim db As New clsDbMain
        ' Kept as its own array because the same deletes run again after saving.
        Dim strDel() As String = {"DELETE FROM M_食品 WHERE 食品群 = 18 AND 食品コード = 951", "DELETE FROM M_食品成分 WHERE 食品成分群 = 18 AND 食品成分コード = 951"}
        db.fncDbExec(strDel.Concat({"INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 食品成分枝番, 呼び名) VALUES (18, 951, '', 18, 951, '', '保存試験食品')",
                                    "INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 栄養価1) VALUES (18, 951, '', '保存試験食品', 12.5)"}).ToArray())
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dksave" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)

        Dim frmSave = ScreenTests.fncOpen(Of frmBaseDkSaveShn)("frmDkSaveShn", key)
        Try
            ScreenTests.fncFind(Of uscComText)(frmSave, "uscSavePlace").Prp_Text = strDir
            ' Selects the third option of the save-scope radio group.
            ScreenTests.fncFind(Of uscRadioGrpEx)(frmSave, "uscSaveSitei").Prp_BtnSelectedIdx = 2
            subClick(frmSave, "btnExec")
        Finally
            frmSave.Close()
        End Try
        Dim strFiles() As String = IO.Directory.GetFiles(strDir, "*.calshn")
        Assert.True(strFiles.Length = 1, String.Join(" / ", pri_msgs))
        ' The food is deleted from both tables, so only the reuse can restore it.
        db.fncDbExec(strDel)

        Dim frmRecl = ScreenTests.fncOpen(Of frmBaseDkReclShn)("frmDkReclShn", key)
        Try
            pri_dlg = CType(GetType(frmBaseDkReclOrg).GetProperty("OpenFileDialog1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmRecl), OpenFileDialog)
            pri_strFile = strFiles(0)
            subClick(frmRecl, "btnRecl")
            subClick(frmRecl, "btnExec")
        Finally
            frmRecl.Close()
        End Try
        ' The nutrient value 12.5 is checked too, so component values must survive the save and
        ' reuse.
        Assert.True(db.fncGetQueryData("SELECT * FROM M_食品成分 WHERE 食品成分群 = 18 AND 食品成分コード = 951 AND 栄養価1 = 12.5").Rows.Count = 1, String.Join(" / ", pri_msgs))
        Assert.Equal(1, db.fncGetQueryData("SELECT * FROM M_食品 WHERE 食品群 = 18 AND 食品コード = 951").Rows.Count)
    End Sub

    ''' <summary>食品コード範囲の保存は両端の食品を含む（開始側は枝番なし、終了側は枝番が空の欄）</summary>
    <Fact>
    Public Sub FoodRangeSaveHoldsBothEndFoods()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        Dim db As New clsDbMain
        ' Group 19 is cleared and given two foods: 191 with an empty branch, and 192 with branch
        ' 'a'.
        db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 = 19",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 呼び名) VALUES (19, 191, '', '範囲開始食品')",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 呼び名) VALUES (19, 192, 'a', '範囲終了食品')"})
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dksave" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)

        Dim frmSave = ScreenTests.fncOpen(Of frmBaseDkSaveShn)("frmDkSaveShn", key)
        Try
            ScreenTests.fncFind(Of uscComText)(frmSave, "uscSavePlace").Prp_Text = strDir
            Dim usc = ScreenTests.fncFind(Of uscShnCodeFromTo)(frmSave, "uscShnCode")
            usc.Prp_FromGunValue = 19 : usc.Prp_FromCodeValue = 191
            ' The end of the range has an empty branch, yet 192 with branch 'a' must still be
            ' saved.
            usc.Prp_ToGunValue = 19 : usc.Prp_ToCodeValue = 192 : usc.Prp_ToEdaValue = ""
            subClick(frmSave, "btnExec")
        Finally
            frmSave.Close()
        End Try
        Dim strFiles() As String = IO.Directory.GetFiles(strDir, "*.calshn")
        Assert.True(strFiles.Length = 1, String.Join(" / ", pri_msgs))
        ' The saved .calshn file is opened as a database of kind sqlcpt with the package password,
        ' so its rows can be queried directly.
        Dim strCn As String = db.fncGetConStr(clsEnum.e_db_kind.sqlcpt, strFiles(0), clsShard.pub_PkgInfo.pkg_db_password)
        Dim rows = db.fncGetQueryData("SELECT 食品コード FROM M_食品 WHERE 食品群 = 19 ORDER BY 食品コード", strCn, clsEnum.e_db_kind.sqlcpt).Rows
        ' "191 192" requires both end foods and no other group-19 row in the file.
        Assert.Equal("191 192", String.Join(" ", rows.Cast(Of DataRow).Select(Function(r) r(0).ToString)))
    End Sub

End Class
