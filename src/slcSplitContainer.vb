''' <summary>
''' A SplitContainer whose splitter is fixed in place and which Tab navigation skips.
''' </summary>
Public Class slcSplitContainer
    Inherits SplitContainer

    Public Sub New()
        Me.IsSplitterFixed = True
        Me.TabStop = False
    End Sub

End Class
