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
        Assert.Equal("fncGetGyoumuKind", ex.strMethodName)
        Assert.Equal("ComCalLib.clsDbMain.fncGetGyoumuKind" & Environment.NewLine & "ComCalLib.clsDbMain.fncGetTblData", ex.strKeiro)
    End Sub

End Class

''' <summary>
''' 起動例が作るデータベースに対する clsDbMain の書き込み・読み込み
''' </summary>
Public Class DbMainDataTests

    Public Sub New()
        ComCalHost.modStart.fncInitKey()
    End Sub

    <Fact>
    Public Sub RowWrittenIsReadBackAndFailedStatementRollsBack()
        Dim db As New clsDbMain
        Const strWhere As String = " FROM M_休日 WHERE 休日年度 = '2026' AND 休日コード = 99"
        db.fncDbExec({"DELETE" & strWhere})
        db.fncDbExec({"INSERT INTO M_休日 (休日年度, 休日コード, 休日名) VALUES ('2026', 99, 'テスト')"})
        Assert.Equal("テスト", db.fncGetQueryData("SELECT 休日名" & strWhere).Rows(0)(0))
        ' 2文目が失敗すると1文目も取り消される
        Assert.Throws(Of clsShard.ThrowException)(Function() db.fncDbExec({"DELETE" & strWhere, "INSERT INTO M_無い表 VALUES (1)"}))
        Assert.Equal(1, db.fncGetQueryData("SELECT 休日名" & strWhere).Rows.Count)
    End Sub

End Class
