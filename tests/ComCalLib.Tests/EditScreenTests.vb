Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' ホストと同じく clsCommon.subShowNextForm で開く編集画面・食品選択画面のテスト
''' </summary>
Public Class EditScreenTests

    ''' <summary>
    ''' 確認メッセージなしで登録する（ツールメニューからの登録と同じ経路）
    ''' </summary>
    Friend Shared Sub subUpdate(ByVal prm_frm As Form)
        ' subOvrUpdateMain is non-public, so it is found and called by reflection with the
        ' arguments False and True.
        prm_frm.GetType().GetMethod("subOvrUpdateMain", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(prm_frm, {False, True})
    End Sub

    <Fact>
    Public Sub MasterEditSavesAChangedRowToTheDatabase()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Vendor 190 starts with 土, 日 and 休 set to 1, while 月 and 火 are not given.
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード = 190", "INSERT INTO M_業者 (業者コード, 業者名, 業者略称, 土, 日, 休, 電話番号) VALUES (190, '試験商店', '試験', 1, 1, 1, '03-0000-0000')"})
        ' Makes the master edit screen open the vendor master.
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.m_gyousha

        Dim frm = ScreenTests.fncOpen(Of frmBaseEditMas)("frmEditMas", key)
        Try
            Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
            ' Row 189 is where vendor 190 appears; its name is checked before it is edited.
            Assert.Equal("試験商店", lst.fncGetText(189, 2))
            lst.subSetValue(189, 2, "試験青果")
            ' After saving, 月 reads "1" while 火 reads "0", so column 4 is the one saved as 月.
            lst.subSetValue(189, 4, True)
            subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Dim row = db.fncGetQueryData("SELECT 業者名, 業者略称, 月, 火, 電話番号 FROM M_業者 WHERE 業者コード = 190").Rows(0)
        ' The name changes, while the short name and phone number are kept.
        Assert.Equal({"試験青果", "試験", "1", "0", "03-0000-0000"}, row.ItemArray.Select(Function(o) o.ToString).ToArray)
    End Sub

    <Fact>
    Public Sub FoodEditShowsTheValuesOfTheDatabase()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 = 18 AND 食品コード = 901", "DELETE FROM M_食品成分 WHERE 食品成分群 = 18 AND 食品成分コード = 901",
                      "INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 成分表フラグ, 栄養価1) VALUES (18, 901, '_', '試験食品', 0, 123)",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 食品成分枝番, 週報用食品名, 献立表用食品名, 呼び名, 規格, 単位1, 単位2, 換算1, 換算2, 発注単位, 戻し率) " &
                      "VALUES (18, 901, '_', 18, 901, '_', '試験週報名', '試験献立名', '試験呼び名', '1kg', 'g', '袋', 1, 500, 2, 1)"})
        key.shnGun = 18
        ' The key names food 18-901, the one inserted above.
        key.shnCode = 901

        Dim frm = ScreenTests.fncOpen(Of frmBaseEditShn)("frmEditShn", key)
        Try
            ' subOvrReadMain is non-public and is invoked with True, so the food's values fill the
            ' controls before they are read.
            frm.GetType().GetMethod("subOvrReadMain", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {True})
            Assert.Equal("試験週報名", ScreenTests.fncFind(Of uscComText)(frm, "uscShnNameSyuho").Prp_Text)
            ScreenTests.fncFind(Of uscComText)(frm, "uscKikaku").Prp_Text = "2kg"
            subUpdate(frm)
        Finally
            frm.Close()
        End Try
        Assert.Equal("2kg", db.fncGetQueryData("SELECT 規格 FROM M_食品 WHERE 食品群 = 18 AND 食品コード = 901").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub FoodListSelectionListsAFoodOfTheDatabase()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 = 18 AND 食品コード = 902",
                      "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 呼び名, 規格, 管理コード) VALUES (18, 902, '_', '一覧試験食品', '500g', 'K902')"})
        ' The key carries group 18, the group of the inserted food.
        key.shnGun = 18

        Dim frm = ScreenTests.fncOpen(Of frmBaseListSelShn)("frmListSelShn", key)
        Try
            Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
            ' Columns 1 to 4 of each row are joined with "|", for example
            ' "18-902|K902|一覧試験食品|500g", so Contains needs all four values on one row.
            Dim rows = Enumerable.Range(0, lst.Prp_RowCnt).Select(Function(r) String.Join("|", Enumerable.Range(1, 4).Select(Function(c) lst.fncGetText(r, c)))).ToList()
            Assert.Contains("18-902|K902|一覧試験食品|500g", rows)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
