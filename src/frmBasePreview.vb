''' <summary>
''' 印刷プレビュー画面
''' 出来上がった帳票（テンプレートに書き込んだブック）をシートごとに表示し、印刷する
''' </summary>
Public Class frmBasePreview

    ''' <summary>
    ''' 画面帳票名（エラー表示と、タイトル未設定時の画面タイトルに使う）
    ''' </summary>
    Public pub_strGmnNm As String = ""

    ''' <summary>
    ''' Set only by ShowDialog and read by the print button, so it stays empty until ShowDialog has
    ''' been called.
    ''' </summary>
    Private pri_strPrinter As String = ""                           '印刷先プリンタ

    ''' <summary>
    ''' 帳票を表示する
    ''' </summary>
    ''' <param name="prm_owner">親フォーム</param>
    ''' <param name="prm_rpXls">作成済みのレポート（Report.End 済み）</param>
    ''' <param name="prm_strPrinter">印刷ボタンで使うプリンタ名</param>
    ''' <returns>ダイアログの結果</returns>
    Public Overloads Function ShowDialog(ByVal prm_owner As IWin32Window, ByVal prm_rpXls As AdvanceSoftware.VBReport7.Xls.XlsReport, ByVal prm_strPrinter As String) As DialogResult

        ' Stored before the modal dialog opens because btnPrint_Click reads it later, while the
        ' dialog is showing.
        pri_strPrinter = prm_strPrinter
        viewerControl.Document = prm_rpXls.Document

        ' A title set by the caller wins, and pub_strGmnNm only fills an empty title, so it must
        ' be set before ShowDialog is called.
        If Me.Text = "" Then
            Me.Text = pub_strGmnNm
        End If

        Return MyBase.ShowDialog(prm_owner)

    End Function

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            viewerControl.SetPrinter(False, pri_strPrinter)
            viewerControl.PrintOut()

        Catch ex As Exception
            ' A print failure is shown to the user with the screen name, not rethrown, so the
            ' preview stays open and printing can be retried.
            Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name)
            ex2.subErrMsgDisp(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodInfo.GetCurrentMethod().Name, pub_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs on success and on failure, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
