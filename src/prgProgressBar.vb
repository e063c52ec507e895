Option Explicit On
Option Strict On


Public Class prgProgressBar
    Inherits System.Windows.Forms.ProgressBar

    Private Declare Unicode Function SetWindowTheme Lib "uxtheme.dll" (hwnd As System.IntPtr, subAppName As String, subIdList As String) As Integer

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        ' Empty theme names drop the visual style. This is redone on every new handle because
        ' the style belongs to the window. Without uxtheme.dll (Mono) the bar keeps its style.
        Try
            SetWindowTheme(MyBase.Handle, "", "")
        Catch ex As DllNotFoundException
        End Try
        MyBase.OnHandleCreated(e)
    End Sub

End Class
