' Shows and hides the pages of another TabControl, passed to the second constructor, by recording
' every page it held together with a visibility flag. ChangeTabPageVisible updates one flag and
' rebuilds that control's page list from the records, so visible pages keep their original order.
' The parameterless constructor records nothing, so ChangeTabPageVisible needs the other
' constructor.
Option Explicit On
Option Strict On


Public Class tabTabControl
    Inherits System.Windows.Forms.TabControl

    Private Class TabPageInfo
        Public TabPage As System.Windows.Forms.TabPage
        Public Visible As Boolean

        Public Sub New(ByVal page As System.Windows.Forms.TabPage, ByVal v As Boolean)
            Me.TabPage = page
            Me.Visible = v
        End Sub
    End Class

    Private _tabPageInfos As TabPageInfo() = Nothing
    Private _tabControl As TabControl = Nothing

    Public Sub New()
        MyBase.New()
        SizeMode = Windows.Forms.TabSizeMode.Fixed
    End Sub

    Public Sub New(ByVal crl As TabControl)
        MyBase.New()
        Me._tabControl = crl

        ReDim _tabPageInfos(Me._tabControl.TabPages.Count - 1)
        For i = 0 To Me._tabControl.TabPages.Count - 1
            Me._tabPageInfos(i) = New TabPageInfo(Me._tabControl.TabPages(i), True)
        Next

    End Sub

    Public Sub ChangeTabPageVisible(ByVal index As Integer, _
            ByVal v As Boolean)
        ' index is the position recorded at construction, not the current position among shown
        ' tabs; an unchanged flag skips the rebuild.
        If Me._tabPageInfos(index).Visible = v Then Exit Sub

        Me._tabPageInfos(index).Visible = v

        Me._tabControl.SuspendLayout()
        ' Clearing and re-adding every visible record restores the original order between
        ' SuspendLayout and ResumeLayout.
        Me._tabControl.TabPages.Clear()

        For index = 0 To Me._tabPageInfos.Length - 1
            If Me._tabPageInfos(index).Visible Then
                Me._tabControl.TabPages.Add(_tabPageInfos(index).TabPage)
            End If
        Next

        Me._tabControl.ResumeLayout()
    End Sub
End Class
