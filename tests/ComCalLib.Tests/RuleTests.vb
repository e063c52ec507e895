''' <summary>
''' 金額・数量と接続の規則のテスト
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub HasuShoriRoundsAwayFromZeroCutsTowardZeroAndRoundsHalfUp()
        Dim clsCom As New clsCommon
        Assert.Equal(1.24D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, 1.231D, 2))
        Assert.Equal(-1.24D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, -1.231D, 2))
        Assert.Equal(-1.23D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, -1.239D, 2))
        Assert.Equal(120D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, 125D, -1))
        Assert.Equal(1.24D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, 1.235D, 2))
        Assert.Equal(13D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, 12.5D))
        Assert.Equal(1.239D, clsCom.fncHasuShori(clsEnum.e_hasu_mode.syorinasi, 1.239D, 2))
    End Sub

    <Fact>
    Public Sub CompactConnectionFallsBackToNoPasswordWhenTheFileCannotBeOpened()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        Dim strPath As String = key.data_dir & ComCalHost.modStart.pub_conDbName
        Assert.Equal("Data Source=" & strPath & ";Password =pw;Max Database Size=4000;", db.fncGetConStr(clsEnum.e_db_kind.sqlcpt, strPath, "pw"))
        Assert.Equal("Data Source=" & key.data_dir & "none.sdf;", db.fncGetConStr(clsEnum.e_db_kind.sqlcpt, key.data_dir & "none.sdf", "pw"))
    End Sub

End Class
