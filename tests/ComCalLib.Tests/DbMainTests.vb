''' <summary>
''' clsDbMain の業務種別判定のテスト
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

End Class
