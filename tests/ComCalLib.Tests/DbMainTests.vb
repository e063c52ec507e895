''' <summary>
''' clsDbMain のテスト（業務種別の判定、例外の経路、読み書きとロールバック）
''' </summary>
Public Class DbMainTests

    <Fact>
    Public Sub GyoumuKindIsTheFirstTwoDigitsOfTheDataKind()
        Dim db As New clsDbMain
        For Each kind As clsEnum.e_data_kind In [Enum].GetValues(GetType(clsEnum.e_data_kind))
            If CInt(kind) >= 10 Then
                Assert.Equal(CInt(CInt(kind).ToString.Substring(0, 2)), CInt(db.fncGetGyoumuKind(kind)))
            End If
        Next
    End Sub

    <Fact>
    Public Sub ThrowExceptionCarriesItsRouteThroughTheCaller()
        Dim db As New clsDbMain
        ' 1桁のデータ種類は業務種別を取れずに失敗し、fncGetTblData を通って呼び出し元へ戻る
        Dim ex = Assert.Throws(Of clsShard.ThrowException)(Function() db.fncGetTblData(CType(5, clsEnum.e_data_kind)))
        ' strMethodName is the method that failed, while strKeiro lists the route from that method
        ' outward to fncGetTblData, one per line.
        Assert.Equal("fncGetGyoumuKind", ex.strMethodName)
        Assert.Equal("ComCalLib.clsDbMain.fncGetGyoumuKind" & Environment.NewLine & "ComCalLib.clsDbMain.fncGetTblData", ex.strKeiro)
    End Sub

End Class

''' <summary>
''' 起動例が作るデータベースに対する clsDbMain の書き込み・読み込み
''' </summary>
Public Class DbMainDataTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this start-up runs before every test in the
    ''' class.
    ''' </summary>
    Public Sub New()
        ComCalHost.modStart.fncInitKey()
    End Sub

    <Fact>
    Public Sub RowWrittenIsReadBackAndFailedStatementRollsBack()
        Dim db As New clsDbMain
        ' One WHERE clause serves the delete, the insert check and both reads.
        Const strWhere As String = " FROM M_休日 WHERE 休日年度 = '2026' AND 休日コード = 99"
        ' Clearing first makes a rerun start with no row.
        db.fncDbExec({"DELETE" & strWhere})
        db.fncDbExec({"INSERT INTO M_休日 (休日年度, 休日コード, 休日名) VALUES ('2026', 99, 'テスト')"})
        Assert.Equal("テスト", db.fncGetQueryData("SELECT 休日名" & strWhere).Rows(0)(0))
        ' 2文目が失敗すると1文目も取り消される
        Assert.Throws(Of clsShard.ThrowException)(Function() db.fncDbExec({"DELETE" & strWhere, "INSERT INTO M_無い表 VALUES (1)"}))
        ' Still one row: the failed batch undid its delete.
        Assert.Equal(1, db.fncGetQueryData("SELECT 休日名" & strWhere).Rows.Count)
    End Sub

    <Fact>
    Public Sub ServedDishListKeepsOnlyTheMenusOfItsSecondCondition()
        Dim db As New clsDbMain
        Const strKey As String = "施設番号 = 4400"
        ' Two menus are set up: 2044-04-01 with one dish, and 2044-04-02 with two dishes.
        db.fncDbExec({"DELETE FROM T_献立実績 WHERE " & strKey, "DELETE FROM T_献立実績料理 WHERE " & strKey,
                      "INSERT INTO T_献立実績 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (4400, 2, 4400, 4400, '20440401', 1), (4400, 2, 4400, 4400, '20440402', 2)",
                      "INSERT INTO T_献立実績料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (4400, 2, 4400, 4400, '20440401', 1, 1, '一品'), (4400, 2, 4400, 4400, '20440402', 1, 1, '二品A'), (4400, 2, 4400, 4400, '20440402', 2, 1, '二品B')"})
        ' 2つ目の条件（タブの後）で献立見出しを料理数 2 の日に絞ると、その日の料理だけが返る
        Dim dt = db.fncGetTblData(clsEnum.e_data_kind.Jissi_sisyoku, "", "T_献立実績料理." & strKey & vbTab & "T_献立実績.料理数 = 2")
        ' The dish names must come back in this order, one row per dish of the two-dish day.
        Assert.Equal({"二品A", "二品B"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("料理名").ToString))
    End Sub

End Class
