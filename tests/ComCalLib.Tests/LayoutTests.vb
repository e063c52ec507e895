Imports System.Windows.Forms

''' <summary>
''' 画面の配置のテスト：ホストと同じく画面を名前で開き、ボタンや入力欄が画面の中に見えることを確かめる
''' </summary>
Public Class LayoutTests

    ''' <summary>継承の深い印刷画面でも下のボタンが画面の中にあり、年の欄の数字が上下ボタンに隠れない</summary>
    <Fact>
    Public Sub PrintKonBottomButtonsLieInsideTheWindow()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' The form is opened by its name, as the host opens it, and typed as its deep base class.
        Dim frm = ScreenTests.fncOpen(Of frmBasePrintKon)("frmPrintKon", key)
        Try
            Dim btn = ScreenTests.fncFind(Of Button)(frm, "btnEnd")
            Assert.True(frm.ClientRectangle.Contains(btn.Bounds), btn.Bounds.ToString & " / " & frm.ClientSize.ToString)
            Dim nud = ScreenTests.fncFind(Of NumericUpDown)(frm, "nudYText")
            ' Controls(1) is the edit box and Controls(0) the up/down buttons. The edit box must
            ' end at or left of them.
            Assert.True(nud.Controls(1).Right <= nud.Controls(0).Left, nud.Controls(1).Bounds.ToString & " / " & nud.Controls(0).Bounds.ToString)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
