''' <summary>
''' 施設版の一覧画面が最初の読込で使う SQL 組み立て（clsDbSqlMaster / clsDbSqlKon）のテスト
''' </summary>
Public Class SweepTests

    <Fact>
    Public Sub FacilityListsReadWithTheConditionsTheirScreensPass()
        ' Called only for its setup side effects; the returned key is not used.
        ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Group 98 is below the limit and 998 above it, so one read checks both inclusion and
        ' exclusion. Facility 901 gets one planned dish.
        db.fncDbExec({"DELETE FROM M_食品群 WHERE 食品群 IN (98, 998)", "INSERT INTO M_食品群 (食品群, 食品群名) VALUES (98, '試験群'), (998, '製造群')",
                      "DELETE FROM T_献立予定料理 WHERE 施設番号 = 901",
                      "INSERT INTO T_献立予定料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 料理名) VALUES (901, 1, 1, 1, '20240401', 1, '試験料理')"})

        ' 食品選択一覧(施設版)の食品群：条件は別名 A で書かれ、100 以上の群は出ない
        Dim dtGun = db.fncGetTblData(clsEnum.e_data_kind.m_shokuhingun2, "食品群", "A.食品群<100", "M_食品", "", "", Nothing)
        Assert.Contains(dtGun.Rows.Cast(Of DataRow), Function(r) CInt(r("食品群")) = 98)
        Assert.DoesNotContain(dtGun.Rows.Cast(Of DataRow), Function(r) CInt(r("食品群")) = 998)

        ' 献立一覧(施設版)の予定献立：料理テーブル名で書いた条件で読み、選択メニューが付く
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        ' The edition is switched to facility for this read and restored in Finally, so later
        ' tests see the original value.
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            Dim dtKon = db.fncGetTblData(clsEnum.e_data_kind.k_kon29, "", "T_献立予定料理.施設番号=901 AND T_献立予定料理.献立日 BETWEEN '20240301' AND '20240501'", "T_献立予定料理", "", "", Nothing)
            Assert.Equal("試験料理", dtKon.Rows(0)("料理名"))
            ' The selection-menu column holds a full-width "１".
            Assert.Equal("１", dtKon.Rows(0)("選択メニュー"))
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Sub

End Class
