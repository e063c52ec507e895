''' <summary>
''' Maps a serial's first two characters to a registry path under HKEY_LOCAL_MACHINE, then reads,
''' writes or deletes a named string value at that path. GetRegString supplies the path that GetReg,
''' SetReg and DeleteReg take as their last argument, so callers resolve it first. The three
''' registry methods each open their own key from LocalMachine, so the class keeps no state between
''' calls.
''' </summary>
Public Class clsRegist
    Public Function GetRegString(ByVal strSerial As String) As String
        Dim strResult As String = ""

        Try
            ' A serial shorter than two characters, or Nothing, throws here and the Catch returns
            ' ""; an unlisted prefix also returns "" because no Case matches. For example, "7512"
            ' selects the first path.
            Select Case strSerial.Substring(0, 2)
                Case "75"
                    strResult = "Software\RenreRel\CalMake8St\id"
                Case "76"
                    strResult = "Software\RenreRel\CalMake8Lt\id"
                Case "77"
                    strResult = "Software\RenreRel\CalMake8Jr\id"
                Case "67"
                    strResult = "Software\RenreRel\CalMake7hs\id"
                Case "68"
                    strResult = "Software\RenreRel\CalMake7hsop\id"
                Case "26"
                    strResult = "Software\RenreRel\CalMake8ss\id"
                Case "27"
                    strResult = "Software\RenreRel\CalMake8sop\id"
            End Select

        Catch ex As Exception
            strResult = ""
        End Try

        Return strResult

    End Function


    Public Function GetReg(ByVal strId As String, ByVal strRegstString As String) As String
        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine
        Dim strData As String = ""

        'レジストリから読み込み
        Try
            key = key.OpenSubKey(strRegstString)
            ' OpenSubKey returns Nothing for a missing path and opens the key read-only otherwise.
            If IsNothing(key) Then
                strData = ""
            Else
                strData = CStr(key.GetValue(strId))
                key.Close()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
        End Try
        Return strData
    End Function

    Public Function SetReg(ByVal strId As String, ByVal strData As String, ByVal strRegstString As String) As Boolean
        Dim blnResult As Boolean = False
        'レジストリーに書き込み
        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = Microsoft.Win32.Registry.LocalMachine
            If Not IsNothing(key) Then
                ' CreateSubKey opens the path for writing and creates any missing segments.
                key = key.CreateSubKey(strRegstString)
                key.SetValue(strId, strData)
                key.Close()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
        End Try
        Return blnResult

    End Function

    Public Function DeleteReg(ByVal strId As String, ByVal strRegstString As String) As Boolean

        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = Microsoft.Win32.Registry.LocalMachine
            DeleteReg = False
            key = key.CreateSubKey(strRegstString)
            ' DeleteValue throws when the value name is absent, so that case returns False just
            ' like an access failure; True is reached only after every step succeeds.
            key.DeleteValue(strId)
            key.Close()
            DeleteReg = True
        Catch ex As Exception
            DeleteReg = False

        End Try

    End Function

End Class
