' Reads the phonetic reading of text just confirmed through the Windows IME in a rich text box.
' fncGetImePhonetic takes the box's input context, asks imm32 for the result reading string into a
' byte buffer, releases the context and decodes the bytes as Shift_JIS.
Imports System.Text
Imports System.Runtime.InteropServices ' DllImport属性用    

Public Class clsFurigana

    Public Const GCL_CONVERSION As Integer = 1
    Public Const GCL_REVERSECONVERSION As Integer = 2
    Public Const GCS_RESULTREADSTR As Integer = &H200
    Public Const BEGIN_OFFSET As Integer = 6

    <DllImport("imm32.dll", EntryPoint:="ImmGetContext", ExactSpelling:=True, _
     CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function ImmGetContext(ByVal Handle As IntPtr) As IntPtr
    End Function

    <DllImport("imm32.dll", EntryPoint:="ImmGetCompositionStringA", ExactSpelling:=True, _
     CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function ImmGetCompositionString(ByVal hIMC As IntPtr, _
                                                   ByVal dwIndex As Integer, _
                                                    <MarshalAs(UnmanagedType.LPArray)> ByVal strBuffer As Byte(), _
                                                   ByVal dwBufLen As Integer) As Integer
    End Function

    <DllImport("imm32.dll", EntryPoint:="ImmReleaseContext", ExactSpelling:=True, _
     CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function ImmReleaseContext(ByVal Handle As IntPtr, ByVal hIMC As IntPtr) As Integer
    End Function

    Public Function fncGetImePhonetic(ByVal txtBox As rxtRichTextBox) As String

        Dim alen As Integer
        Dim hndIme As IntPtr
        Dim data As Byte() = Nothing

        '// 入力メソッドへのハンドルを取得

        hndIme = ImmGetContext(txtBox.Handle)

        Try

            '// 情報取得

            If txtBox.MaxLength = 0 Then
                ' New Byte(n) allocates n+1 bytes, so a box with no limit (MaxLength 0) gets 65
                ' bytes and a box with MaxLength 100 gets 101.
                data = New Byte(64) {}
            Else
                data = New Byte(txtBox.MaxLength) {}
            End If

            ' The ANSI entry point fills data with multibyte text and returns a byte count, not a
            ' character count. A result of zero or a negative error code gives an empty string
            ' below.
            alen = ImmGetCompositionString(hndIme, GCS_RESULTREADSTR, data, data.Length)


        Catch ex As Exception

            ' Errors are shown to the user instead of being passed on. alen then stays 0, so the
            ' method returns an empty string.
            MsgBox(ex.ToString)

        End Try

        '// 入力メソッドへのハンドルを開放

        ImmReleaseContext(txtBox.Handle, hndIme)

        If alen > 0 Then
            '// 情報整形(byte型をstring型へ; シフトJIS)

            Return Encoding.GetEncoding("Shift_JIS").GetString(data, 0, alen)

        Else
            Return ""
        End If

    End Function

End Class
