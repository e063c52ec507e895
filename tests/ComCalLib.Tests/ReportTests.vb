' Runs one report end to end through the host's print screen and reads back the Excel book it
' writes. fncPrintBook sets the host's shared print class and conditions and opens frmPrintHost.
' It then calls the screen's private Excel path by reflection. Meanwhile a timer answers any
' message box, and message pumping continues until the output file appears. The returned list
' holds lines tagged "ERR:" or "MSG:", plus one "sheet!cell|cell" line per row, and the test
' checks this list for a row it inserted first.
Imports System.Reflection
Imports System.Windows.Forms
Imports NPOI.SS.UserModel

''' <summary>
''' ホストの印刷画面（frmPrintHost）から帳票を作るテスト
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' 試験データ（TestData.sql）を一度だけ入れる
    ''' </summary>
    Friend Shared Sub subLoadData()
        Dim db As New clsDbMain
        Dim strText As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData.sql"))
        ' The Multiline regex splits the script at lines holding only GO; blank batches are
        ' dropped before the rest go to fncDbExec as one array.
        db.fncDbExec(Text.RegularExpressions.Regex.Split(strText, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline).Where(Function(s) s.Trim <> "").ToArray)
    End Sub

    ''' <summary>
    ''' 帳票をホストの印刷画面から Excel に出力し、その本を読み返す（各行はセルを | で結んだ文字列、
    ''' 先頭に「シート名!」が付く）。出た確認メッセージは "MSG:" の行として返す。
    ''' </summary>
    Friend Shared Function fncPrintBook(ByVal prm_key As clsShard.srtPrmKey, ByVal prm_strClass As String, ByVal ParamArray prm_strCond() As String) As List(Of String)
        Dim lstRows As New List(Of String)
        ComCalHost.modStart.pub_strPrintClass = prm_strClass
        ' Cleared before AddRange so that conditions from an earlier call are not carried into
        ' this one.
        ComCalHost.modStart.pub_strConditions.Clear()
        ComCalHost.modStart.pub_strConditions.AddRange(prm_strCond)
        ' The process id keeps parallel test processes off the same file; the delete (a no-op when
        ' the file is absent) stops a stale file from counting as output.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), prm_strClass & "_" & Process.GetCurrentProcess().Id & ".xls")
        IO.File.Delete(strFile)
        Const flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        '開いたメッセージは読み取って先頭のボタンで答える
        Dim subAnswer As EventHandler =
            Sub(sender, e)
                For Each msg As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If msg.GetType().Name = "MessageBoxForm" AndAlso msg.Visible Then
                        lstRows.Add("MSG:" & CStr(msg.GetType().GetField("msgbox_text", flg).GetValue(msg)))
                        ' Reads the box's text and buttons from non-public fields by reflection
                        ' and clicks the first button.
                        CType(msg.GetType().GetField("buttons", flg).GetValue(msg), Button())(0).PerformClick()
                    End If
                Next
            End Sub
        ' A WinForms timer ticks only while messages are pumped, which is why the waiting loops
        ' below call DoEvents.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of frmBasePrintOrg)("frmPrintHost", prm_key)
            Try
                'Excel ボタンが保存先ダイアログの後に通る道（出力は印刷スレッドの完了時に画面のスレッドで書かれる）
                frm.pub_strOutputFile = strFile
                Try
                    GetType(frmBasePrintOrg).GetMethod("subPrintMain", flg).Invoke(frm, {clsEnum.e_print_kind.excel_out})
                Catch ex As TargetInvocationException
                    ' The invoked method's exception arrives wrapped, so GetBaseException gives
                    ' the innermost message; the list then holds only this line and any MSG lines.
                    lstRows.Add("ERR:" & ex.GetBaseException.Message)
                    Return lstRows
                End Try
                Dim dtmLimit As Date = Date.Now.AddSeconds(60)
                ' Stops on whichever comes first: the file appears, 60 seconds pass, or a message
                ' box has been answered.
                While Not IO.File.Exists(strFile) AndAlso Date.Now < dtmLimit AndAlso Not lstRows.Any(Function(s) s.StartsWith("MSG:"))
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                End While
                '印刷スレッドの後に続くメッセージも受ける
                dtmLimit = Date.Now.AddMilliseconds(500)
                While Date.Now < dtmLimit
                    Application.DoEvents()
                End While
            Finally
                frm.Close()
            End Try
        End Using
        If IO.File.Exists(strFile) Then
            Using fs As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)
                Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
                For i As Integer = 0 To wb.NumberOfSheets - 1
                    For Each row As IRow In wb.GetSheetAt(i)
                        ' Missing cells are skipped, so a row with 901 and 試験項目 in adjacent cells
                        ' on sheet "A" becomes "A!901|試験項目".
                        lstRows.Add(wb.GetSheetName(i) & "!" & String.Join("|", row.Cells.Select(Function(c) c.ToString())))
                    Next
                Next
            End Using
        End If
        Return lstRows
    End Function

    <Fact>
    Public Sub PrintScreenExportsTheRowsOfTheDatabaseToExcel()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Deleting first lets the test run again and leaves exactly one row with code 901.
        db.fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード = 901", "INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード) VALUES ('試験項目', 901)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_Allergy
        Dim lstRows = fncPrintBook(key, "clsPrintMasList")
        Assert.Contains(lstRows, Function(s) s.Contains("!901|試験項目"))
    End Sub

End Class
