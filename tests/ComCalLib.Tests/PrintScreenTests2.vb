Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 印刷画面（栄養計・原案栄養計・支出・発注書）のテスト：名前で開き、条件欄が試験データ（TestData.sql の学校 4・枝番 8・業者 3001 の行）から
''' 埋まること、印刷実行の入力チェックが範囲の逆転と空の一覧を断り、正しい条件を通すことを確かめる
''' </summary>
Public Class PrintScreenTests2

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>メッセージには先頭のボタンで答える</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' No food-list action here: every message gets the first button.
        ScreenTests.subAnswerAll(pri_msgs)
    End Sub

    Private Shared Function fncAll(ByVal prm_ctl As Control) As IEnumerable(Of Control)
        ' Recursively flattens all descendants, each parent before its children.
        Return prm_ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(fncAll(c)))
    End Function

    ''' <summary>
    ''' 施設・枝番のチェック欄は 施設 1～5・枝番 0～9 の升しか持たないので、その外の番号の行（他の試験の行）を
    ''' 作業表に退けて画面を開き、試験の後で戻す。prm_strHide の表は丸ごと退ける（空の一覧の試験）。
    ''' </summary>
    Private Sub subOpenAndClick(ByVal prm_strName As String, ByVal prm_strHide As String, ByVal prm_subWork As Action(Of frmBasePrintOrg))
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        ' Each entry is "table|condition", with an empty prm_strHide dropped. For example, "M_業者|1
        ' = 1" moves every supplier row.
        Dim strWhere = {"M_施設|施設番号 > 5", "M_献立枝番|献立枝番 > 9", prm_strHide}.Where(Function(s) s <> "").Select(Function(s) s.Split("|"c)).ToList()
        Dim db As New clsDbMain
        ' For each table, the WK_ copy is emptied, the matching rows are copied into it, and only
        ' then deleted from the real table. Deleting first would lose them.
        db.fncDbExec(strWhere.SelectMany(Function(s) {"DELETE FROM WK_" & s(0), "INSERT INTO WK_" & s(0) & " SELECT * FROM " & s(0) & " WHERE " & s(1), "DELETE FROM " & s(0) & " WHERE " & s(1)}).ToArray)
        Try
            Using tmr As New Timer With {.Interval = 200}
                AddHandler tmr.Tick, AddressOf subAnswer
                tmr.Start()
                Dim frm = ScreenTests.fncOpen(Of frmBasePrintOrg)(prm_strName, key)
                Try
                    ' Opening with the trimmed data must raise no message.
                    Assert.Empty(pri_msgs)
                    prm_subWork(frm)
                Finally
                    ' A passed check leaves the wait cursor, which fncClickPrint reads, so it is
                    ' reset before the next run.
                    frm.Cursor = Cursors.Default
                    frm.Close()
                End Try
            End Using
        Finally
            ' Runs in Finally, so the moved rows return and the work tables are emptied even when
            ' the test fails.
            db.fncDbExec(strWhere.SelectMany(Function(s) {"INSERT INTO " & s(0) & " SELECT * FROM WK_" & s(0), "DELETE FROM WK_" & s(0)}).ToArray)
        End Try
    End Sub

    ''' <summary>印刷実行を押し、出たメッセージを返す（入力チェックを通ると待ちカーソルになる）</summary>
    Private Function fncClickPrint(ByVal prm_frm As frmBasePrintOrg) As String
        pri_msgs.Clear()
        ScreenTests.fncFind(Of Button)(prm_frm, "btnPrint").PerformClick()
        ' Returns "OK" when no message appeared and the wait cursor is on, "" when neither
        ' happened, and otherwise the messages joined by "/".
        Return If(pri_msgs.Count = 0, If(prm_frm.Cursor Is Cursors.WaitCursor, "OK", ""), String.Join("/", pri_msgs))
    End Function

    ''' <summary>
    ''' 条件欄は試験データの学校と範囲の一覧（食品構成・業者）を並べ、正しい範囲は入力チェックを通り、
    ''' 開始が終了より後の範囲は断られる
    ''' </summary>
    <Theory>
    <InlineData("frmPrintEiyo", "uscShnKsiCmb", "4:試験八校|8:試験八枝|試験穀類,試験乳類")>
    <InlineData("frmPrintEiyoGen", "uscShnKsiCmb", "4:試験八校|8:試験八枝|試験穀類,試験乳類|試験区分,試験甲,試験乙")>
    <InlineData("frmPrintSihi", "uscFromToCmb", "4:試験八校|試験八枝|試験穀類,試験乳類")>
    <InlineData("frmPrintHacchu", "uscGyoshaCmbFromTo", "試験八校|試験八枝|八商")>
    Public Sub PrintScreenListsTheDataAndChecksTheRange(ByVal prm_strName As String, ByVal prm_strFromTo As String, ByVal prm_strExpect As String)
        subOpenAndClick(prm_strName, "",
            Sub(frm)
                ' Combo boxes contribute all their item texts joined by commas, so an expectation
                ' such as "試験穀類,試験乳類" matches one list in its order. Other controls give their
                ' Text.
                Dim lstTexts = fncAll(frm).Select(Function(c) If(TypeOf c Is ComboBox, String.Join(",", CType(c, ComboBox).Items.Cast(Of Object).Select(Function(o) CType(c, ComboBox).GetItemText(o))), c.Text)).ToList()
                ' Each "|"-separated expectation must be a substring of some control's text.
                For Each strExpect In prm_strExpect.Split("|"c)
                    Assert.Contains(lstTexts, Function(s) s.Contains(strExpect))
                Next
                Assert.Equal("OK", fncClickPrint(frm))
                Dim uscFromTo = ScreenTests.fncFind(Of uscComCmbFromTo)(frm, prm_strFromTo)
                ' Start at index 1 and end at index 0 form a reversed range.
                uscFromTo.Prp_SelectedIndexF = 1
                uscFromTo.Prp_SelectedIndexT = 0
                Assert.Contains("範囲が正しくありません", fncClickPrint(frm))
            End Sub)
    End Sub

    ''' <summary>業者が一件もなければ発注書の印刷実行は業者の未登録を告げて止まる</summary>
    <Fact>
    Public Sub OrderSlipScreenRefusesAnEmptySupplierList()
        ' The condition 1 = 1 moves every supplier out, so the list is empty while the screen
        ' opens.
        subOpenAndClick("frmPrintHacchu", "M_業者|1 = 1", Sub(frm) Assert.Equal("業者が登録されていません。", fncClickPrint(frm)))
    End Sub

End Class
