' GroupBox subclass adding an empty constructor and an extended-style flag field.
Imports System.Windows.Forms
Public Class grpGroupBox
    Inherits System.Windows.Forms.GroupBox
    Private WS_EX_COMPOSITED As Integer = &H2000000


    Public Sub New()

    End Sub

End Class
