''' <summary>
''' A user control that shows up to nine toggle buttons in a flow panel, any number of which can be
''' selected at the same time. The constructor collects the designer-created buttons into an array,
''' sets their titles from the constants, and gives them a shared size. Each title setter also shows
''' a button only when its title is not empty, so by default only the first three buttons are
''' visible. Callers read the selection as button indices with subGetSelectedIndex and set it with
''' subSetSelectedIndex, both using the array order.
''' </summary>
Public Class uscComMltSelTgl : Inherits uscBaseOrgPnl

    Private Const pri_conBtnHeight As Int32 = 23
    ''' <summary>
    ''' String form of the default button size, read by the DefaultValue attribute on Prp_BtnSize.
    ''' It must stay equal to the Size(120, pri_conBtnHeight) that the constructor sets, or the
    ''' designer will see the size as changed and write it into the form's code.
    ''' </summary>
    Private Const pri_conBtnSizeStr As String = "120, 23"

    Private Const pri_conBtnTitle1 As String = "Tbn1"
    Private Const pri_conBtnTitle2 As String = "Tbn2"
    Private Const pri_conBtnTitle3 As String = "Tbn3"
    ''' <summary>
    ''' Empty titles hide buttons 4 through 9, because subBtnVisible shows a button only when its
    ''' title is not empty.
    ''' </summary>
    Private Const pri_conBtnTitle4 As String = ""
    Private Const pri_conBtnTitle5 As String = ""
    Private Const pri_conBtnTitle6 As String = ""
    Private Const pri_conBtnTitle7 As String = ""
    Private Const pri_conBtnTitle8 As String = ""
    Private Const pri_conBtnTitle9 As String = ""

    ''' <summary>
    ''' The array order sets each button's index: tbnBtn1 is 0 and tbnBtn9 is 8. These are the
    ''' indices that subGetSelectedIndex returns and subSetSelectedIndex accepts.
    ''' </summary>
    Private tbnBtn() As Global.ComCalLib.tbnToggleBtn
    Public Event EvtCheckedChanged(ByVal prm_Index As System.Int32)

    Public Sub New()
        InitializeComponent()

        ' The array is built after InitializeComponent because the button fields are Nothing until
        ' then.
        tbnBtn = New tbnToggleBtn() {tbnBtn1, tbnBtn2, tbnBtn3, tbnBtn4, tbnBtn5, tbnBtn6, tbnBtn7, tbnBtn8, tbnBtn9}
        Prp_BtnTitle1 = pri_conBtnTitle1
        Prp_BtnTitle2 = pri_conBtnTitle2
        Prp_BtnTitle3 = pri_conBtnTitle3
        Prp_BtnTitle4 = pri_conBtnTitle4
        Prp_BtnTitle5 = pri_conBtnTitle5
        Prp_BtnTitle6 = pri_conBtnTitle6
        Prp_BtnTitle7 = pri_conBtnTitle7
        Prp_BtnTitle8 = pri_conBtnTitle8
        Prp_BtnTitle9 = pri_conBtnTitle9

        For i As Int32 = 0 To tbnBtn.Length - 1
            ' A size of 0,0 for the minimum and maximum means no limit, so Prp_BtnSize can later
            ' give the buttons any size.
            tbnBtn(i).MinimumSize = New Size(0, 0)
            tbnBtn(i).MaximumSize = New Size(0, 0)
            AddHandler tbnBtn(i).EvtToggleBtn_Click, AddressOf subToggleBtn_Click
        Next
        ' This runs after the loop so the size limits are already cleared. The setter resizes
        ' every control in flpFlpPnl, not only the buttons in the array.
        Prp_BtnSize = New Size(120, pri_conBtnHeight)
    End Sub
    Private Sub subToggleBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iTest As System.Int32 = 0

        For iIdx As Int32 = 0 To tbnBtn.Length - 1
            If tbnBtn(iIdx).Equals(sender) Then Exit For
        Next
    End Sub
    Private Sub subBtnVisible()

        ' A Nothing title also compares equal to "" in VB, so a Nothing title hides its button
        ' too.
        tbnBtn1.Visible = If(Prp_BtnTitle1 = "", False, True)
        tbnBtn2.Visible = If(Prp_BtnTitle2 = "", False, True)
        tbnBtn3.Visible = If(Prp_BtnTitle3 = "", False, True)
        tbnBtn4.Visible = If(Prp_BtnTitle4 = "", False, True)
        tbnBtn5.Visible = If(Prp_BtnTitle5 = "", False, True)
        tbnBtn6.Visible = If(Prp_BtnTitle6 = "", False, True)
        tbnBtn7.Visible = If(Prp_BtnTitle7 = "", False, True)
        tbnBtn8.Visible = If(Prp_BtnTitle8 = "", False, True)
        tbnBtn9.Visible = If(Prp_BtnTitle9 = "", False, True)

    End Sub

    ''' <summary>
    ''' Appends indices to the array the caller passes in; it does not clear it first. Visible
    ''' buttons that are selected are added in index order, and hidden buttons are skipped even if
    ''' they are selected. For example, with buttons 1 and 3 selected, passing Nothing gives {0, 2},
    ''' while passing {5} gives {5, 0, 2}. If nothing is selected, the array comes back as it was
    ''' passed, which can still be Nothing.
    ''' </summary>
    Public Sub subGetSelectedIndex(ByRef prm_intSelectedIdx() As Int32)
        Dim tlsOldIdx As System.Int32 = 0

        For iIdx As System.Int32 = 0 To tbnBtn.Length - 1
            If tbnBtn(iIdx).Visible = True AndAlso tbnBtn(iIdx).Prp_Selected = True Then
                ' The current length is the index of the new slot. ReDim Preserve then grows the
                ' array by one and keeps the existing entries.
                tlsOldIdx = If(IsNothing(prm_intSelectedIdx) = True, 0, prm_intSelectedIdx.Length)

                ReDim Preserve prm_intSelectedIdx(tlsOldIdx)
                prm_intSelectedIdx(tlsOldIdx) = iIdx
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only turns selection on. Buttons that are already selected stay selected, and visibility is
    ''' not checked. An index outside 0 to 8 throws IndexOutOfRangeException, and a call with no
    ''' arguments changes nothing.
    ''' </summary>
    Public Sub subSetSelectedIndex(ByVal ParamArray prm_intSelectedIdx() As Int32)
        Dim tlsOldIdx As System.Int32 = 0


        For iIdx As System.Int32 = 0 To prm_intSelectedIdx.Length - 1
            tbnBtn(prm_intSelectedIdx(iIdx)).Prp_Selected = True
        Next

    End Sub


#Region "Properties "

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Size), pri_conBtnSizeStr)> _
    Public Property Prp_BtnSize() As Drawing.Size
        Get
            Return _Prp_BtnSize
        End Get
        Set(ByVal value As Drawing.Size)
            ' Each control in the panel is resized directly, so a new size takes effect at once
            ' and not only on the next layout.
            For Each ctl As Control In flpFlpPnl.Controls
                ctl.Size = value
            Next
            _Prp_BtnSize = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnSize As System.Drawing.Size

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue(pri_conBtnTitle1)> _
    Public Property Prp_BtnTitle1() As System.String
        Get
            Return _Prp_BtnTitle1
        End Get
        Set(ByVal value As System.String)
            ' The field is stored before subBtnVisible runs, because subBtnVisible reads the
            ' titles back through the property getters.
            _Prp_BtnTitle1 = value
            tbnBtn1.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle1 As System.String

    <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(pri_conBtnTitle2)> _
    Public Property Prp_BtnTitle2() As System.String
        Get
            Return _Prp_BtnTitle2
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle2 = value
            tbnBtn2.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle2 As System.String

    <System.ComponentModel.Description("")> _
           <System.ComponentModel.DefaultValue(pri_conBtnTitle3)> _
    Public Property Prp_BtnTitle3() As System.String
        Get
            Return _Prp_BtnTitle3
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle3 = value
            tbnBtn3.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle3 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle4)> _
    Public Property Prp_BtnTitle4() As System.String
        Get
            Return _Prp_BtnTitle4
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle4 = value
            tbnBtn4.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle4 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle5)> _
    Public Property Prp_BtnTitle5() As System.String
        Get
            Return _Prp_BtnTitle5
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle5 = value
            tbnBtn5.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle5 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle6)> _
    Public Property Prp_BtnTitle6() As System.String
        Get
            Return _Prp_BtnTitle6
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle6 = value
            tbnBtn6.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle6 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle7)> _
    Public Property Prp_BtnTitle7() As System.String
        Get
            Return _Prp_BtnTitle7
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle7 = value
            tbnBtn7.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle7 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle8)> _
    Public Property Prp_BtnTitle8() As System.String
        Get
            Return _Prp_BtnTitle8
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle8 = value
            tbnBtn8.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle8 As System.String

    <System.ComponentModel.Description("")> _
       <System.ComponentModel.DefaultValue(pri_conBtnTitle9)> _
    Public Property Prp_BtnTitle9() As System.String
        Get
            Return _Prp_BtnTitle9
        End Get
        Set(ByVal value As System.String)
            _Prp_BtnTitle9 = value
            tbnBtn9.Text = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_BtnTitle9 As System.String

#End Region


End Class
