Imports System.Windows.Forms
Imports NPOI.SS.UserModel

''' <summary>
''' ホストの印刷画面（frmPrintHost）から帳票を作るテスト
''' </summary>
Public Class ReportTests

    <Fact>
    Public Sub PrintScreenExportsTheRowsOfTheDatabaseToExcel()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード = 901", "INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード) VALUES ('試験項目', 901)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_Allergy
        ComCalHost.modStart.pub_strPrintClass = "clsPrintMasList"
        ComCalHost.modStart.pub_strConditions.Clear()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportTests.xls")
        IO.File.Delete(strFile)

        Dim frm = ScreenTests.fncOpen(Of frmBasePrintOrg)("frmPrintHost", key)
        Try
            'Excel ボタンが保存先ダイアログの後に通る道（出力は印刷スレッドの完了時に画面のスレッドで書かれる）
            frm.pub_strOutputFile = strFile
            GetType(frmBasePrintOrg).GetMethod("subPrintMain", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {clsEnum.e_print_kind.excel_out})
            Dim dtmLimit As Date = Date.Now.AddSeconds(60)
            While Not IO.File.Exists(strFile) AndAlso Date.Now < dtmLimit
                Application.DoEvents()
            End While

            Dim lstRows As New List(Of String)
            Using fs As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)
                Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
                For i As Integer = 0 To wb.NumberOfSheets - 1
                    For Each row As IRow In wb.GetSheetAt(i)
                        lstRows.Add(String.Join("|", row.Cells.Select(Function(c) c.ToString())))
                    Next
                Next
            End Using
            Assert.Contains(lstRows, Function(s) s.StartsWith("901|試験項目"))
        Finally
            frm.Close()
        End Try
    End Sub

End Class
