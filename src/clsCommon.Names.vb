' Gathers shared helpers: name lookups that read one table through clsDbMain.fncGetTblData and
' return a name column from the first row, a folder-name character check, debug trace formatting,
' OS detection, launching an external program, a delivery-date calculation, a confirmation prompt
' before recorded data is cleared, and building a DELETE statement. None of these methods reads or
' writes a field, and each database-using method creates its own clsDbMain. Methods that query or
' check input share one error pattern. A clsShard.ThrowException gets the current class and method
' names added through subAddKeiro and is rethrown, while any other exception is wrapped in a new
' ThrowException carrying those names, so callers see one exception type with its call path.
' proOpenProcess calls fncGetOsKind on a new clsCommon to decide whether a failed launch is
' reported, and fncGetNouhinbi can filter caller-supplied tables instead of querying.
Partial Public Class clsCommon

    ''' <summary>
    ''' 施設名を返す
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設Ｎｏ</param>
    ''' <returns>施設名</returns>
    ''' <remarks></remarks>
    Public Function fncGetSstNm(ByVal prm_intSchoolNo As Integer) As String
        Try
            Dim ObjCommon As New clsDbMain
            Dim strSstNm As String = ""
            ' The number is formatted straight into the WHERE text, so 3 gives 施設番号 = 3.
            Dim strWhere As String = "施設番号 = {0} "
            strWhere = String.Format(strWhere, prm_intSchoolNo)
            '** データ取得 **
            Using dtSisetu As DataTable = ObjCommon.fncGetTblData(clsEnum.e_data_kind.n_sisetu, "施設番号", strWhere)
                ' When no row matches, the empty string set above is returned instead of an error;
                ' with several matches only the first row's 施設名 is used.
                If dtSisetu.Rows.Count > 0 Then
                    strSstNm = dtSisetu.Rows(0)("施設名").ToString
                End If
            End Using

            Return strSstNm
        Catch ex As clsShard.ThrowException
            ' A ThrowException raised deeper already carries a path; this step appends this class
            ' and method so the path grows at each level, and Throw keeps the original stack
            ' trace.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            ' Any other exception is wrapped once, keeping its message and the inner exception, so
            ' callers only need to catch clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#Region "献立名 取得"
    ''' <summary>
    ''' 献立名を返す
    ''' </summary>
    ''' <param name="prm_intEdaNo">献立枝番</param>
    ''' <returns>"ご飯"</returns>
    ''' <remarks></remarks>
    Public Function fncGetEdaNm(ByVal prm_intEdaNo As Integer) As String
        Try
            Dim ObjCommon As New clsDbMain
            Dim strEdaNm As String = ""
            Dim strWhere As String = "献立枝番 = {0} "
            strWhere = String.Format(strWhere, prm_intEdaNo)
            '** データ取得 **
            Using dtKeizaiEda As DataTable = ObjCommon.fncGetTblData(clsEnum.e_data_kind.n_eda, "", strWhere)
                ' Same lookup as fncGetSstNm against the 献立枝番 table kind; an unknown branch number
                ' yields an empty string rather than an error.
                If dtKeizaiEda.Rows.Count > 0 Then
                    strEdaNm = dtKeizaiEda.Rows(0)("枝番名").ToString
                End If
            End Using

            Return strEdaNm
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
#End Region

#Region "食種名 取得"
    ''' <summary>
    ''' 食種名を返す
    ''' </summary>
    ''' <param name="prm_intShokushuNo">食種区分</param>
    ''' <returns>"通常食"</returns>
    ''' <remarks></remarks>
    Public Function fncGetShokushuNm(ByVal prm_intShokushuNo As Integer) As String
        Try
            Dim ObjCommon As New clsDbMain
            Dim strShokushuNm As String = ""
            Dim strWhere As String = "食種区分 = {0} "
            strWhere = String.Format(strWhere, prm_intShokushuNo)
            '** データ取得 **
            Using dtShokushu As DataTable = ObjCommon.fncGetTblData(clsEnum.e_data_kind.n_shokusyu_mst, "", strWhere)
                ' Reads 食種名 from the first row matching 食種区分, or keeps the empty string when the
                ' category has no master row.
                If dtShokushu.Rows.Count > 0 Then
                    strShokushuNm = dtShokushu.Rows(0)("食種名").ToString
                End If
            End Using

            Return strShokushuNm
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#End Region
    ''' <summary>
    ''' フォルダー名のチェック
    ''' </summary>
    ''' <param name="prm_strFolderNm">チェックしたい文字列</param>
    ''' <returns>True:正常 False:異常 </returns>
    ''' <remarks></remarks>
    Public Function fncFolderNmCheck(prm_strFolderNm As String) As Boolean
        ' Starts as valid; only a match on a forbidden character turns it False.
        Dim blnKekka As Boolean = True

        Try
            ' Rejects nine characters that Windows does not allow in file or folder names: / \ : *
            ' ? " < > |. An empty string passes, and a Nothing argument throws
            ' NullReferenceException, which the catch below wraps into ThrowException.
            If prm_strFolderNm.IndexOf("/") >= 0 OrElse prm_strFolderNm.IndexOf("\") >= 0 OrElse prm_strFolderNm.IndexOf(":") >= 0 OrElse prm_strFolderNm.IndexOf("*") >= 0 OrElse prm_strFolderNm.IndexOf("?") >= 0 OrElse prm_strFolderNm.IndexOf("""") >= 0 OrElse prm_strFolderNm.IndexOf("<") >= 0 OrElse prm_strFolderNm.IndexOf(">") >= 0 OrElse prm_strFolderNm.IndexOf("|") >= 0 Then
                blnKekka = False
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return blnKekka
    End Function

    ''' <summary>
    ''' デバッグ出力文字列を整形
    ''' </summary>
    ''' <param name="prm_msg">出力する文字列</param>
    ''' <param name="prm_head">前後に[■]の出力が必要（0:無し、1:有り）</param>
    ''' <remarks></remarks>
    Public Sub subDebugOutLine(ByVal prm_msg As String, Optional ByVal prm_head As Boolean = True)
        Dim strFormat As String = "■■{0}■■"
        ' The difference between fncGetLenB's count and the character count is taken off the
        ' padding width below; 16 against 10 characters gives 6.
        Dim intLenB As Integer = fncGetLenB(prm_msg)
        Dim intAddSpaceCnt As Integer = intLenB - prm_msg.Length
        Dim strMsg As String = prm_msg
        If Not prm_head Then
            strMsg = prm_msg
        Else
            ' Pads with dashes to 150 minus that difference, so a line measured by fncGetLenB
            ' comes to 150: 10 characters counted as 16 are padded to 144 characters. A message
            ' already longer than the target is left as is.
            strMsg = prm_msg.PadRight(150 - intAddSpaceCnt, CChar("-"))
        End If
        strFormat = If(prm_head = True, "■■{0}■■", "{0}")
        ' An empty message writes an empty trace line without the ■■ markers.
        Trace.WriteLine(If(prm_msg.Length > 0, String.Format(strFormat, strMsg), ""))
    End Sub

#Region "OS種別取得"
    ''' <summary>
    ''' OSの種類（アプリケーションの実行個所）を調べる
    ''' </summary>
    ''' <returns>clsEnum.e_os_kind</returns>
    ''' <remarks></remarks>
    Public Function fncGetOsKind() As clsEnum.e_os_kind
        Dim osinfo As OperatingSystem = Environment.OSVersion
        Dim osKind As clsEnum.e_os_kind
        Dim str As String = ""
        With osinfo
            str = "Platform:" & .Platform.ToString & Environment.NewLine
            str &= "Version.Major:" & .Version.Major.ToString & Environment.NewLine
            str &= "Version.Minor:" & .Version.Minor.ToString & Environment.NewLine
            str &= "Version.Revision:" & .Version.Revision.ToString & Environment.NewLine
            str &= "Version.MajorRevision:" & .Version.MajorRevision.ToString & Environment.NewLine
            str &= "Version.MinorRevision:" & .Version.MinorRevision.ToString
        End With

        'Windows（NTかCEか）を取得
        Select Case osinfo.Platform
            ' The 9x family only writes diagnostic lines to the console and maps to other.
            Case PlatformID.Win32Windows
                Console.WriteLine("OSは Windows 95 以降です。")
                If osinfo.Version.Major >= 4 Then
                    'Windows（95か98かMeか）を取得
                    Select Case osinfo.Version.Minor
                        Case 0
                            Console.WriteLine("OSは Windows 95 です。")
                        Case 10
                            Console.WriteLine("OSは Windows 98 です。")
                        Case 90
                            Console.WriteLine("OSは Windows Me です。")
                    End Select
                End If

                osKind = clsEnum.e_os_kind.other
            ' NT-family versions are told apart by Major.Minor: 5.1 maps to WinXp, 5.2 to
            ' WinSvr2003, 6.0 to WinVista, 6.1 to Win7 and 6.2 to Win8, while 3.x, 4.x and 5.0 map
            ' to other.
            Case PlatformID.Win32NT
                'Windowsの種類とバージョンを調べる
                Console.WriteLine("OSは Windows NT 以降です。")
                Select Case osinfo.Version.Major
                    Case 3
                        Select Case osinfo.Version.Minor
                            Case 0
                                Console.WriteLine("OSは Windows NT 3 です。")
                            Case 1
                                Console.WriteLine("OSは Windows NT 3.1 です。")
                            Case 5
                                Console.WriteLine("OSは Windows NT 3.5 です。")
                            Case 51
                                Console.WriteLine("OSは Windows NT 3.51 です。")
                        End Select
                        osKind = clsEnum.e_os_kind.other
                    Case 4
                        If osinfo.Version.Minor = 0 Then
                            Console.WriteLine("OSは Windows NT 4.0 です。")
                        End If
                        osKind = clsEnum.e_os_kind.other
                    Case 5
                        Select Case osinfo.Version.Minor
                            Case 0
                                Console.WriteLine("OSは Windows 2000 です。")
                                osKind = clsEnum.e_os_kind.other
                            Case 1
                                Console.WriteLine("OSは Windows XP です。")
                                osKind = clsEnum.e_os_kind.WinXp
                            Case 2
                                Console.WriteLine("OSは Windows Server 2003 です。")
                                osKind = clsEnum.e_os_kind.WinSvr2003
                        End Select
                    ' Versions 6.0 and 6.1 are shared by desktop and server editions, and each
                    ' maps to the desktop value. A Major or Minor not listed, such as 6.3, assigns
                    ' nothing and osKind keeps the enum's zero value.
                    Case 6
                        Select Case osinfo.Version.Minor
                            Case 0
                                Console.WriteLine("OSは Windows Vista")
                                Console.WriteLine(" または Windows Server 2008 です。")
                                osKind = clsEnum.e_os_kind.WinVista
                            Case 1
                                Console.WriteLine("OSは Windows 7")
                                Console.WriteLine(" または Windows Server 2008 R2 です。")
                                osKind = clsEnum.e_os_kind.Win7
                            Case 2
                                Console.WriteLine("OSは Windows 8")
                                osKind = clsEnum.e_os_kind.Win8
                        End Select
                End Select
            Case PlatformID.Win32S
                Console.WriteLine("OSは Win32s です。")
                osKind = clsEnum.e_os_kind.other
            Case PlatformID.WinCE
                Console.WriteLine("OSは Windows CE です。")
                osKind = clsEnum.e_os_kind.other
            Case PlatformID.Unix
                Console.WriteLine("OSは Unix です。")
                osKind = clsEnum.e_os_kind.other
            Case PlatformID.Xbox
                Console.WriteLine("開発プラットフォームは Xbox 360 です。")
                osKind = clsEnum.e_os_kind.other
            Case PlatformID.MacOSX
                Console.WriteLine("OSは Macintosh です。")
                osKind = clsEnum.e_os_kind.other
            ' An unknown platform also leaves osKind at the enum's zero value.
            Case Else
                Console.WriteLine("（不明）")
        End Select
        Return osKind
    End Function
#End Region

#Region "外部プログラム呼出処理"
    ''' <summary>
    ''' 外部プログラム呼出処理
    ''' </summary>
    ''' <param name="strFilePath">外部程プログラムパス</param>
    ''' <param name="prm_command_line">引数</param>
    ''' <remarks></remarks>
    Public Sub proOpenProcess(ByVal strFilePath As String, ByVal ParamArray prm_command_line() As String)

        Dim pStartup As New System.Diagnostics.ProcessStartInfo
        Dim pProcess As New System.Diagnostics.Process
        Dim Win8 As clsEnum.e_os_kind         'os判定用

        Dim strArray As New ArrayList

        ' OS種類によって、PDF起動非対応のメッセージを処理する
        Dim clsCommon As New clsCommon
        ' Only the Win8 value matters here: it suppresses the failure message for PDF paths.
        Win8 = clsCommon.fncGetOsKind   'os判定用

        ' Takes the last four characters, lower-cased, to detect a .pdf path; a path shorter than
        ' four characters throws ArgumentOutOfRangeException here, outside the Try block.
        Dim strExtStr As String = strFilePath.ToLower.Substring(strFilePath.Length - 4, 4)

        Dim strArg As String = ""
        ' Joins the arguments with single spaces, so {"a", "b"} becomes a b; no quoting is added
        ' around an argument that contains a space.
        For introvar As Integer = 0 To prm_command_line.Length - 1
            '引数の連結
            strArg = strArg & If(introvar = 0, "", " ") & prm_command_line(introvar)
        Next
        Try
            With pStartup
                .FileName = strFilePath
                '引数に渡したい値があればファイル名の後ろに記述し、スペースで区切る
                .Arguments = strArg
                .CreateNoWindow = False
                .WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            End With
            pProcess.StartInfo = pStartup
            'アプリケーションを実行する
            If pProcess.Start Then
                ' Blocks the calling thread until the started program exits.
                pProcess.WaitForExit()
            Else
                ' Start returns False when no new process was started; the error message is shown
                ' only for a .pdf path on an OS other than Win8, and otherwise the failure passes
                ' silently.
                If Win8 <> clsEnum.e_os_kind.Win8 AndAlso strExtStr = ".pdf" Then
                    MessageBox.Show("起動に失敗しました。", "エラー", MessageBoxButtons.OK)
                End If
            End If
        Catch ex As InvalidOperationException
            ' InvalidOperationException is shown to the user instead of being propagated; other
            ' exceptions, such as Win32Exception for a missing file, reach the caller after
            ' Finally runs.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK)
        Finally
            ' Releases the Process object on every path, including exceptions.
            pProcess.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 食品６基礎の名称を配列で返す
    ''' </summary>
    ''' <returns>食品６基礎の名称</returns>
    ''' <remarks></remarks>
    Public Function fncGetSixKisoShn() As String()
        ' A new array is built on each call, so callers may change it; index 0 is その他 and indexes
        ' 1 to 6 hold the six groups in the order shown.
        Dim arrSixKiso() As String = New String() {"その他",
                                                   "（赤）魚・肉・卵・大豆",
                                                   "（赤）乳製品・小魚",
                                                   "（黄）穀類・いも・砂糖",
                                                   "（黄）油脂・種実類",
                                                   "（緑）緑黄色野菜",
                                                   "（緑）淡色野菜・果実"}
        Return arrSixKiso
    End Function

    ''' <summary>
    ''' Builds a numeric format string with a fixed number of decimals: 2 gives 0.00, and 0 or any
    ''' negative value gives 0 with no decimal point.
    ''' </summary>
    Public Function fncGetFormatStr(ByVal prm_intKeta As Integer) As String
        Dim strRet As String = "0"
        If prm_intKeta > 0 Then
            strRet = "0."
            For intIdx As Integer = 1 To prm_intKeta
                strRet = strRet & "0"
            Next
        End If
        Return strRet
    End Function


    ''' <summary>
    ''' 納品日を返す
    ''' </summary>
    ''' <param name="prm_strKonDate">荷物到着日(YYYYMMDD)</param>
    ''' <param name="prm_intNouhinKbn">納品区分</param>
    ''' <returns>納品日</returns>
    ''' <remarks></remarks>
    Public Function fncGetNouhinbi(ByVal prm_strKonDate As String, ByVal prm_intNouhinKbn As Integer, ByVal prm_intGyoCode As Integer _
                                   , Optional ByVal prm_dt_gyo As DataTable = Nothing _
                                   , Optional ByVal prm_dt_holi As DataTable = Nothing) As String
        ' Works backwards from the arrival date: it subtracts prm_intNouhinKbn days, then keeps
        ' stepping back one day while the date falls in a holiday range (when enabled) or on a
        ' weekday the vendor cannot deliver. The result is yyyyMMdd, or empty when the category is
        ' -1.
        Dim strRetDate As String = ""
        Try
            Dim clsDbMain As New clsDbMain
            Dim strWhereCon As String = ""
            ' Eight flags: indexes 0 to 6 follow Date.DayOfWeek (0 is Sunday, 6 Saturday) and mark
            ' days with no delivery, and index 7 turns on the holiday-range check.
            Dim blnNG(7) As Boolean      '納品不能の曜日
            For intop As Integer = 0 To UBound(blnNG)
                blnNG(intop) = False
            Next

            '到着納品日区分をチェック
            If prm_intNouhinKbn = -1 Then
                ' Category -1 means there is no delivery date, so the empty string is returned.
                Return strRetDate
            ElseIf prm_intNouhinKbn = 0 AndAlso prm_intGyoCode = 0 Then
                ' Category 0 with vendor code 0 returns the input unchanged, without parsing or
                ' checking it.
                Return prm_strKonDate
            End If

            ' Adding a zero time lets ParseExact use yyyyMMddHHmm; the input must be exactly eight
            ' digits forming a valid date, otherwise the FormatException is wrapped into
            ' ThrowException.
            prm_strKonDate &= "0000"
            Dim dtmDate As Date = Date.ParseExact(prm_strKonDate, "yyyyMMddHHmm", Nothing)
            ' The category counts days before arrival: 2 moves a Wednesday arrival to Monday
            ' before any weekday or holiday checks.
            Dim intAdd As Integer = 0 - prm_intNouhinKbn
            dtmDate = dtmDate.AddDays(intAdd)

            'Where節設定
            strWhereCon = "業者コード={0} "
            strWhereCon = String.Format(strWhereCon, prm_intGyoCode)

            '業者名称情報取得
            Dim dtGyo As DataTable = Nothing
            If Not IsNothing(prm_dt_gyo) Then
                ' Clone copies only the columns, so the matching vendor rows are imported into a
                ' separate table and the Using below disposes that copy, not the caller's table.
                dtGyo = prm_dt_gyo.Clone
                Dim selectedRows() As DataRow = prm_dt_gyo.Select(strWhereCon)  '検索したWhere節を引数へ渡して、実行！
                For Each row As DataRow In selectedRows
                    dtGyo.ImportRow(row)
                Next
            End If
            ' Either the filtered copy or a fresh query supplies the vendor row; only the first
            ' row's flags are read.
            Using dtKyuuGyo As DataTable = If(IsNothing(prm_dt_gyo), clsDbMain.fncGetTblData(clsEnum.e_data_kind.m_gyousha, "", strWhereCon), dtGyo)
                If dtKyuuGyo.Rows.Count <> 0 Then
                    blnNG(0) = CType(dtKyuuGyo.Rows(0)("日"), Boolean)       '日
                    blnNG(1) = CType(dtKyuuGyo.Rows(0)("月"), Boolean)       '月
                    blnNG(2) = CType(dtKyuuGyo.Rows(0)("火"), Boolean)       '火
                    blnNG(3) = CType(dtKyuuGyo.Rows(0)("水"), Boolean)       '水
                    blnNG(4) = CType(dtKyuuGyo.Rows(0)("木"), Boolean)       '木
                    blnNG(5) = CType(dtKyuuGyo.Rows(0)("金"), Boolean)       '金
                    blnNG(6) = CType(dtKyuuGyo.Rows(0)("土"), Boolean)       '土
                    blnNG(7) = CType(dtKyuuGyo.Rows(0)("休"), Boolean)       '休
                Else
                    ' Without a vendor row, category 0 returns the arrival date, cutting off the
                    ' four zeros appended above.
                    If prm_intNouhinKbn = 0 Then
                        Return prm_strKonDate.Substring(0, 8)
                    End If
                    ' For any other category the default is no delivery on Sunday or Saturday,
                    ' with the holiday check on.
                    blnNG(0) = True
                    blnNG(1) = False
                    blnNG(2) = False
                    blnNG(3) = False
                    blnNG(4) = False
                    blnNG(5) = False
                    blnNG(6) = True
                    blnNG(7) = True
                End If
            End Using

            '納品OKの曜日が無い場合
            Dim blnHit As Boolean = False
            ' If all seven weekday flags are set, no day could ever be accepted. The
            ' arrival date is then returned unchanged instead of stepping back.
            For intwk As Integer = 0 To 6
                If blnNG(intwk) = False Then
                    blnHit = True
                    Exit For
                End If
            Next
            If blnHit = False Then
                Return prm_strKonDate.Substring(0, 8)
            End If

            ' intYoubi indexes blnNG and is refreshed after every change of dtmDate.
            Dim intYoubi As Integer = CInt(dtmDate.DayOfWeek) '0:日曜 1:月曜 2:火曜 3:水曜 4:木曜 5:金曜 6:土曜
            Dim dtHoliday As DataTable = Nothing
            If Not IsNothing(prm_dt_holi) Then
                ' Clone again takes only the schema; each holiday check below refills it with the
                ' rows for one date.
                dtHoliday = prm_dt_holi.Clone
            End If

            '納品不能日をチェック
            Dim blnHoliday As Boolean = False
            ' Each pass tests the current date. A holiday match steps back a day and re-runs the
            ' holiday test, a flagged weekday steps back a day, and an allowed weekday ends the
            ' loop. With a Monday arrival, a nonzero vendor code, Sunday and Saturday flagged and
            ' no holidays, category 0 gives Monday, while category 1 gives Sunday, then Saturday,
            ' then Friday.
            While True
                If blnNG(7) Then
                    ' Dates are compared as yyyyMMdd strings, which sort in date order, so a row
                    ' matches when the current date lies within its start and end dates inclusive.
                    strWhereCon = "休日開始年月日<='{0}' and 休日終了年月日>='{0}' "
                    strWhereCon = String.Format(strWhereCon, dtmDate.ToString("yyyyMMdd"))
                    'Where節設定 
                    If Not IsNothing(prm_dt_holi) Then
                        ' Clears the rows for the previous date so only ranges containing the
                        ' current date remain.
                        dtHoliday.Rows.Clear()
                        Dim selectedRows() As DataRow = prm_dt_holi.Select(strWhereCon)  '検索したWhere節を引数へ渡して、実行！
                        For Each row As DataRow In selectedRows
                            dtHoliday.ImportRow(row)
                        Next
                    End If
                    ' 「メインＤＢ再構成.xlsx」 ''納品不能日マスタのテーブル名 を 休日マスタ (m_holiday テーブルへ更新した
                    Using dt_holi As DataTable = If(IsNothing(prm_dt_holi), clsDbMain.fncGetTblData(clsEnum.e_data_kind.m_holiday, "", strWhereCon), dtHoliday)
                        ' A matching range moves back one day and sets blnHoliday, so the weekday
                        ' test is skipped until the new date has been checked for holidays again.
                        If dt_holi.Rows.Count <> 0 Then
                            dtmDate = dtmDate.AddDays(-1)
                            intYoubi = CInt(dtmDate.DayOfWeek)
                            blnHoliday = True
                        Else
                            blnHoliday = False
                        End If
                    End Using
                End If

                '土曜、日曜、納品不能日の場合、1日前へ
                If blnHoliday = False Then
                    ' Reached when holiday checking is off or the current date matched no range.
                    If blnNG(intYoubi) Then
                        dtmDate = dtmDate.AddDays(-1)
                        intYoubi = CInt(dtmDate.DayOfWeek)
                    Else
                        Exit While
                    End If
                End If
            End While

            ' Formats the final date back to yyyyMMdd.
            strRetDate = dtmDate.ToString("yyyyMMdd")
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
        End Try
        Return strRetDate
    End Function


#Region "実績データ初期化メッセージ作成"
    ''' <summary>
    ''' 実績初期化確認メッセージを表示
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番配列</param>
    ''' <param name="prm_date">献立日付配列</param>
    ''' <returns>メッセージダイアログ[DialogResult]</returns>
    ''' <remarks></remarks>
    Public Function fncShowMsgJskClear(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no() As Integer, _
                                       ByVal prm_date() As String) As DialogResult

        ' Defaults to Yes; it is replaced by the dialog answer when recorded rows exist, or by
        ' Ignore when none do.
        Dim reSlt As DialogResult = System.Windows.Forms.DialogResult.Yes
        Try
            Dim clsDbMain As New clsDbMain
            Dim blnRec As Boolean = False           'レコードの存在チェック用
            Dim blnKaku As Boolean = False          '確定チェック用
            Dim strWhereSqlKye As String = ""       'データ検索用キーSQL文
            Dim strWhereSql As String = ""          'データ検索用SQL文
            Dim strJsk As String = ""               '実績データ名2件格納用
            Dim stbClr As New System.Text.StringBuilder

            '検索キーSQL文取得
            strWhereSqlKye = "{0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} "
            ' Passing "{0}" as the first argument keeps a placeholder for the table prefix.
            ' "{0}施設番号=3" later becomes "KT.施設番号=3" or "JS.施設番号=3".
            strWhereSqlKye = String.Format(strWhereSqlKye, "{0}", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn)
            ' Adds one bracketed condition per date, pairing prm_date(i) with prm_eda_no(i), so
            ' prm_eda_no needs at least as many elements as prm_date, and apostrophes in dates are
            ' doubled. Two entries give AND (({0}献立枝番=1 AND {0}献立日='d1') OR ({0}献立枝番=2 AND
            ' {0}献立日='d2')), with {0} still open for the prefix.
            For intIdx = 0 To prm_date.Length - 1
                strWhereSqlKye &= If(intIdx = 0, "AND (", " OR ") & String.Format("({0}献立枝番={1} AND {0}献立日='{2}')", "{0}", prm_eda_no(intIdx), Replace(prm_date(intIdx), "'", "''"))
            Next
            strWhereSqlKye &= ")"

            '実績献立マスタ検索
            strWhereSql = String.Format(strWhereSqlKye, "KT.") & " AND 実績登録フラグ=1"
            ' Counts only rows with 実績登録フラグ=1 in the KT table; any match records 実績献立 for the
            ' message.
            Using dtKtkm As DataTable = clsDbMain.fncGetTblData(clsEnum.e_data_kind.k_jsk6, "", strWhereSql)
                If dtKtkm.Rows.Count > 0 Then
                    blnRec = True
                    strJsk = "実績献立"
                End If
            End Using
            '実績食数マスタ検索
            strWhereSql = String.Format(strWhereSqlKye, "JS.")
            ' The JS table is checked without a flag; a match appends 実績食数, joined with ・ when
            ' both were found.
            Using dtSsmt As DataTable = clsDbMain.fncGetTblData(clsEnum.e_data_kind.s_shs9, "", strWhereSql)
                If dtSsmt.Rows.Count > 0 Then
                    blnRec = True
                    strJsk &= If(strJsk.Length > 0, "・", "") & "実績食数"
                End If
            End Using

            If blnRec OrElse blnRec Then
                ' The Yes/No question names whichever data kinds were found through strJsk, and
                ' its answer is returned.
                reSlt = clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_clear, "実績初期化確認", "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, strJsk, False)
            Else
                ' Ignore tells the caller that no recorded data exists and no question was asked.
                reSlt = DialogResult.Ignore
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return reSlt
    End Function
#End Region

#Region "アレルギーマスタ削除用のSQL文を取得"
    ''' <summary>
    ''' アレルギーマスタ削除用のSQL文を取得（ｱﾚﾙｷﾞｰマスタより非表示項目以外のコードを取得しNOT IN句を作成）
    ''' </summary>
    ''' <param name="prm_strSql">Insert文格納用配列</param>
    ''' <param name="prm_intSqlIdx">Insert文格納用配列インデックス</param>
    ''' <remarks></remarks>
    Public Sub subGetArlDelSql(ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)
        Try
            Dim strNotIn As String = ""
            Dim clsDbMain As New clsDbMain
            '**ﾃﾞｰﾀ取得
            Using dtArlKmk As DataTable = clsDbMain.fncGetTblData(clsEnum.e_data_kind.m_arlkmk)
                ' Lists every code in the master inside NOT IN. Codes are inserted as they are,
                ' without quoting, so codes 1 and 3 give WHERE アレルギー項目コード NOT IN (1,3).
                If dtArlKmk.Rows.Count > 0 Then
                    For intIdx = 0 To dtArlKmk.Rows.Count - 1
                        strNotIn &= If(intIdx = 0, "WHERE アレルギー項目コード NOT IN (", ",") & dtArlKmk.Rows(intIdx)("アレルギー項目コード")
                    Next
                    strNotIn &= ")"
                End If
            End Using
            '**Sql文追加
            prm_intSqlIdx += 1
            ' prm_intSqlIdx points at the last filled slot, so it is incremented first and the
            ' array is grown to fit; a caller starting at -1 gets the statement at index 0.
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            ' With an empty master, strNotIn stays empty and the statement deletes every row of
            ' M_アレルギー食品.
            prm_strSql(prm_intSqlIdx) = "DELETE FROM M_アレルギー食品 " & strNotIn
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

End Class
