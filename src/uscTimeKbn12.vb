''' <summary>
''' Wraps the combo box cmbCom in a user control and passes its dropdown-closed and before/after
''' selection-change events on as this control's own events. While cmbCom has focus, pnlMain is
''' tinted to show it. subSetInit stores the key's sisetu number and hands every setup argument to
''' cmbCom unchanged. The selected value and index properties always read live from cmbCom and write
''' through cmbCom's own Prp_ properties. Their backing fields only echo the last value read or
''' written.
''' </summary>
Public Class uscTimeKbn12

    Public Event evtBeforeSelectedIndexChanged(ByRef prm_Cancel As Boolean)
    Public Event evtSelectedIndexChanged()
    Public Event evtDropDownClosed()

    ''' <summary>
    ''' Starts True and is set True again by every Prp_SelectedValue assignment.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True
    Private pri_beforeSelectedIdx As Integer = 0

    ''' <summary>
    ''' Used by the constructor and as the DefaultValue attribute, so the designer treats 0 as the
    ''' unchanged value.
    ''' </summary>
    Private Const pri_conSelectedValue As Integer = 0
    ''' <summary>
    ''' The value -1 follows the combo-box convention for no selected item. It is also declared as
    ''' the DefaultValue of Prp_SelectedIndex.
    ''' </summary>
    Private Const pri_conSelectedIndex As Integer = -1

    ''' <summary>
    ''' Holds the sisetu number from the last subSetInit call, and stays 0 until then.
    ''' </summary>
    Private pri_sisetu_no As Integer = 0

    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Prp_SelectedValue = pri_conSelectedValue
        ' The index is applied after the value, so the last request the constructor makes to
        ' cmbCom is index -1, meaning no selection.
        Me.Prp_SelectedIndex = pri_conSelectedIndex

    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function     : cmbCom_DropDownClosed
    'Parameter        : sender -   
    '                   e      -   
    'Return Chap      : 
    'Function	      : 
    'Create Date      : 
    'Update History	  : 
    '-----------------------------------------------------------------------------
    Private Sub cmbCom_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCom.DropDownClosed
        RaiseEvent evtDropDownClosed()
    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function	  : subBeforeSelectedIndexChanged
    'Parameter        : ref prm_Cancel -   
    'Return Chap	  : 
    'Function	      : 
    'Create Date      :
    'Update History	  : 
    '-----------------------------------------------------------------------------
    Private Sub subBeforeSelectedIndexChanged(ByRef prm_Cancel As Boolean) Handles cmbCom.evtBeforeSelectedIndexChanged
        ' prm_Cancel stays ByRef through the relay. A handler of this control that sets it True
        ' changes the same variable cmbCom passed in, so cmbCom sees the cancel after RaiseEvent
        ' returns.
        RaiseEvent evtBeforeSelectedIndexChanged(prm_Cancel)
    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function	  : subSelectedIndexChanged
    'Parameter        : 
    'Return Chap	  : 
    'Function	      : 
    'Create Date      : 
    'Update History	  : 
    '-----------------------------------------------------------------------------
    Private Sub subSelectedIndexChanged() Handles cmbCom.evtSelectedIndexChanged

        RaiseEvent evtSelectedIndexChanged()

    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function     : cmbCombobox_GotFocus
    'Parameter        : sender -   
    '                   e      -   
    'Return Chap      : 
    'Function	       : 
    'Create Date      : 
    'Update History	  : 
    '-----------------------------------------------------------------------------
    Private Sub cmbCombobox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCom.GotFocus
        ' Highlights the panel behind the combo box while it has focus. LostFocus undoes this.
        Me.pnlMain.BackColor = Color.PaleTurquoise
    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function     : cmbCombobox_LostFocus
    'Parameter        : sender -   
    '                   e      -   
    'Return Chap      : 
    'Function	       : 
    'Create Date      : 
    'Update History	 : 
    '-----------------------------------------------------------------------------
    Private Sub cmbCombobox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCom.LostFocus
        Me.pnlMain.BackColor = Color.Transparent
    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function	  : subSetInit
    'Parameter        : prm_Key           - 
    '                   prm_strSelectKey  - 
    '                   prm_strAllDisp    - 
    'Return Chap	  : 
    'Function	      : 
    'Create Date      : 
    'Update History   : 
    '-----------------------------------------------------------------------------
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey, _
                          Optional ByVal prm_strSelectKey As String = "", _
                          Optional ByVal prm_strAllDisp As String = "", _
                          Optional ByVal prm_strSelectKey2 As String = "", _
                          Optional ByVal prm_strAllDisp2 As String = "")

        ' CInt throws if the key's sisetu value cannot be converted to an Integer. In that case
        ' cmbCom is never initialized.
        pri_sisetu_no = CInt(prm_Key.sisetu)
        ' Empty strings are passed on for any optional argument the caller omits.
        Call cmbCom.subSetInit(prm_Key, prm_strSelectKey, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)

    End Sub

    '-----------------------------------------------------------------------------
    'Sub/Function	  : Prp_SelectedValue
    'Parameter        : 
    'Return Chap	  : 
    'Function	      : 
    'Create Date      : 
    'Update History	  : 
    '-----------------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(pri_conSelectedValue), _
    System.ComponentModel.Description("選択されている値を取得・設定します。")> _
    Public Overloads Property Prp_SelectedValue() As Integer
        Get
            ' When nothing is selected, SelectedValue is Nothing, and CInt(Nothing) returns 0. So
            ' "no selection" reads the same as the default value 0.
            _Prp_SelectedValue = CInt(cmbCom.SelectedValue)
            Return _Prp_SelectedValue
        End Get
        Set(ByVal Value As Integer)
            pri_blnLoadFlg = True
            ' The write goes through cmbCom's Prp_SelectedValue rather than the base
            ' SelectedValue. Any lookup or validation therefore stays inside cmbCom.
            cmbCom.Prp_SelectedValue = Value
            _Prp_SelectedValue = Value
            ' Invalidate asks for a repaint so the control shows the new selection.
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Only a cache: every Get overwrites it from cmbCom, so it is never the source of the returned
    ''' value.
    ''' </summary>
    Dim _Prp_SelectedValue As Integer
    '-----------------------------------------------------------------------------
    'Sub/Function	  : Prp_SelectedIndex
    'Parameter        : 
    'Return Chap	  : 
    'Function	      : 
    'Create Date      : 
    'Update History	  : 
    '-----------------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(pri_conSelectedIndex), _
    System.ComponentModel.Description("選択されているINDEX値を取得・設定します。")>
    Public Overloads Property Prp_SelectedIndex() As Integer
        Get
            ' Returns -1 when cmbCom has no selected item, matching the constructor default.
            _Prp_SelectedIndex = cmbCom.SelectedIndex
            Return _Prp_SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ' As with the value setter, the index is routed through cmbCom's Prp_SelectedIndex
            ' property.
            cmbCom.Prp_SelectedIndex = Value
            _Prp_SelectedIndex = Value
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_SelectedIndex As Integer

End Class
