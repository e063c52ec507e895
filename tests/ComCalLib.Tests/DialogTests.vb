Imports System.Windows.Forms

''' <summary>
''' 呼び元に値を返す小画面一つに一つ：ホストと同じくモーダルで開き、入力して実行し、返ったキーを確かめる
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' 画面を名前でモーダルに開き、開いたら prm_subInput で入力して実行ボタンを押す。返ったキーを返す
    ''' </summary>
    Private Shared Function fncShowModal(Of T As frmBaseOrgSub)(ByVal prm_strName As String, ByVal prm_key As clsShard.srtPrmKey, ByVal prm_subInput As Action(Of T)) As clsShard.srtPrmKey
        ' A timer drives the screen, because a modal subShowNextForm does not return until the
        ' form closes.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    Dim frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    If frm Is Nothing Then Exit Sub
                    ' Stopped before acting, so the input runs only once.
                    tmr.Stop()
                    prm_subInput(frm)
                    ' Pressing execute is expected to end the modal display, after which
                    ' subShowNextForm returns.
                    ScreenTests.fncFind(Of Button)(frm, "btnExecute").PerformClick()
                End Sub
            tmr.Start()
            ' A throwaway Form is the calling screen.
            Call New clsCommon().subShowNextForm(New Form, prm_strName, prm_key, False, True)
        End Using
        Return prm_key
    End Function

    <Fact>
    Public Sub PerDishConversionReturnsARateForEachDish()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' Two dishes give two list rows; row 1, column 2 shows the second dish's name.
        key.kon = {New clsShard.srtRyori With {.name = "ごはん"}, New clsShard.srtRyori With {.name = "みそ汁"}}
        key = fncShowModal(Of frmBaseHitoriCnv)("frmHitoriCnv", key,
            Sub(frm)
                Dim lst = ScreenTests.fncFind(Of uscComList)(frm, "spdList")
                Assert.Equal("みそ汁", lst.fncGetText(1, 2))
                ScreenTests.fncFind(Of uscRadioGrpEx)(frm, "uscRdoCnv").Prp_BtnSelectedIdx = 1
                ' The first dish gets rate 1.5, and the second keeps 1.
                lst.subSetValue(0, 3, 1.5D)
            End Sub)
        Assert.True(key.selected)
        ' The rates come back as one tab-separated string, in dish order: "1.5<tab>1" splits to
        ' {1.5, 1}.
        Assert.Equal({1.5D, 1D}, CStr(key.prm_ary_key(0)).Split(CChar(vbTab)).Select(Function(s) CDec(s)).ToArray)
    End Sub

    <Fact>
    Public Sub CookingInstructionReturnsTheEditedText()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' The current instruction goes in through the key and must appear in the text box.
        key.subSetPrmKey("煮る")
        key = fncShowModal(Of frmBaseThoriSijiSet)("frmThoriSijiSet", key,
            Sub(frm)
                Dim txt = ScreenTests.fncFind(Of TextBox)(frm, "txtThourisiji")
                Assert.Equal("煮る", txt.Text)
                txt.Text = "焼く"
            End Sub)
        Assert.True(key.selected)
        Assert.Equal("焼く", key.prm_ary_key(0))
    End Sub

End Class
