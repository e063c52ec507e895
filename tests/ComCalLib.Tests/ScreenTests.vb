Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' ホストと同じく clsCommon.subShowNextForm で画面を開くテスト
''' </summary>
Public Class ScreenTests

    ''' <summary>
    ''' 画面を名前で（モードレスで）開き、開いたフォームを返す
    ''' </summary>
    Friend Shared Function fncOpen(Of T As Form)(ByVal prm_strName As String, ByVal prm_key As clsShard.srtPrmKey) As T
        Dim clsCom As New clsCommon
        clsCom.subShowNextForm(New Form, prm_strName, prm_key, False, False)
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' 画面上のコントロールを名前で探す
    ''' </summary>
    Friend Shared Function fncFind(Of T As Control)(ByVal prm_frm As Control, ByVal prm_strName As String) As T
        Return CType(prm_frm.Controls.Find(prm_strName, True)(0), T)
    End Function

    ''' <summary>
    ''' 見えているメッセージなら本文を prm_msgs に残し、prm_intBtn 番目のボタン（0 = はい／OK）で答える。答えたら True
    ''' </summary>
    Friend Shared Function fncAnswerMsg(ByVal prm_frm As Form, ByVal prm_msgs As List(Of String), Optional ByVal prm_intBtn As Integer = 0) As Boolean
        If prm_frm.GetType().Name <> "MessageBoxForm" OrElse Not prm_frm.Visible Then Return False
        Const flg As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        prm_msgs.Add(CStr(prm_frm.GetType().GetField("msgbox_text", flg).GetValue(prm_frm)))
        CType(prm_frm.GetType().GetField("buttons", flg).GetValue(prm_frm), Button())(prm_intBtn).PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' 開いている画面のうち、見えているメッセージには先頭のボタンで答えて本文を prm_msgs に残し、ほかの画面には prm_other を行う
    ''' </summary>
    Friend Shared Sub subAnswerAll(ByVal prm_msgs As List(Of String), Optional ByVal prm_other As Action(Of Form) = Nothing)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not fncAnswerMsg(frm, prm_msgs) Then prm_other?.Invoke(frm)
        Next
    End Sub

    <Fact>
    Public Sub MasterListShowsTheRowsOfTheDatabase()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_業者 WHERE 業者コード = 901", "INSERT INTO M_業者 (業者略称, 業者名, 業者コード) VALUES ('試験', '試験業者', 901)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.m_gyousha

        Dim frm = fncOpen(Of frmBaseListSelMas)("frmListSelMas", key)
        Try
            Dim lst = fncFind(Of uscComList)(frm, "spdList")
            Dim rows = Enumerable.Range(0, 50).Select(Function(r) String.Join("|", Enumerable.Range(0, 4).Select(Function(c) lst.fncGetText(r, c)))).ToList()
            Assert.Contains(rows, Function(s) s.Contains("901") AndAlso s.Contains("試験業者"))
        Finally
            frm.Close()
        End Try
    End Sub

End Class
