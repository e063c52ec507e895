' Provides a user control that shows a title label beside up to five radio buttons in one row, and
' reports selection changes as a 1-based index. Setting the button type spaces and sizes all five
' buttons, and setting the count hides the extra ones. Both setters then resize the control from
' the label width plus the combined width of the counted buttons. The selected index is read back
' from the buttons' live checked state. Every CheckedChanged from the five buttons goes through
' one handler that raises EvtCheckedChanged, and resizing the control re-centres the row
' vertically.
Imports System.ComponentModel
Imports ComCalLib.clsEnum

Public Class uscComRadioGrp

#Region "定数宣言"
    ''' <summary>
    ''' ラジオボタン構成定数
    ''' </summary>
    Private Enum c_ptn As Integer
        ''' <summary>
        '''通常
        ''' </summary>
        Normal = 1
        ''' <summary>
        ''' 小
        ''' </summary>
        Small = 2
    End Enum

    ''' <summary>
    ''' Defaults the constructor applies in this order: type, count, selected index, then the five
    ''' titles.
    ''' </summary>
    Private Const pri_conRdoPtn As e_com_size = e_com_size.small                       'ラジオボタンタイプデフォルト値
    Private Const pri_conRdoCheclAlign As ContentAlignment = ContentAlignment.MiddleLeft 'ラジオボタン(チェック)の中央位置デフォルト値 
    Private Const pri_conRdoCount As Integer = 4                                       'ラジオボタンの個数デフォルト値
    Private Const pri_conRdoSelectedIdx As Integer = 1								   'ラジオボタン選択位置デフォルト値
    Private Const pri_conRdoTitle1 As String = ""            'ラジオボタン名称(デフォルト)
    Private Const pri_conRdoTitle2 As String = ""            'ラジオボタン名称(デフォルト)
    Private Const pri_conRdoTitle3 As String = ""            'ラジオボタン名称(デフォルト)
    Private Const pri_conRdoTitle4 As String = ""            'ラジオボタン名称(デフォルト)
    Private Const pri_conRdoTitle5 As String = ""            'ラジオボタン名称(デフォルト)
    Private Const pri_conBorderLineVisible As Boolean = True 'ボーダーラインデフォルト値

#End Region

    ''' <summary>
    ''' Backing fields for the properties below; the selected-index field is only a fallback,
    ''' because its getter prefers the buttons' checked state.
    ''' </summary>
    Private _Prp_rdoPtn As e_com_size
    Private _Prp_rdoCount As Integer
    Private _Prp_rdoSelectedIdx As Integer
    Private _Prp_rdoTitle1 As String
    Private _Prp_rdoTitle2 As String
    Private _Prp_rdoTitle3 As String
    Private _Prp_rdoTitle4 As String
    Private _Prp_rdoTitle5 As String

    ''' <summary>
    ''' rdoCheckedChangedEvent(イベントデリゲート)
    ''' </summary>
    ''' <param name="prm_Index">押されたラジオボダンのインデックス番号(1～)</param>
    Public Delegate Sub EvtCheckedChangedEventHandler(ByVal prm_Index As Integer)

    ''' <summary>
    ''' Raised once for each CheckedChanged of any of the five buttons, so moving the selection from
    ''' one button to another raises it twice: once with the index of the button that lost its check
    ''' and once with the index of the button that gained it.
    ''' </summary>
    Public Event EvtCheckedChanged As EvtCheckedChangedEventHandler

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Call InitializeComponent()

        ' Type is set before count, so the subSetSize call inside the type setter runs while the
        ' count is still 0; the width is corrected when the count setter runs next.
        Prp_rdoPtn = pri_conRdoPtn
        Prp_rdoCount = pri_conRdoCount
        Prp_rdoSelectedIdx = pri_conRdoSelectedIdx

        Prp_rdoTitle1 = pri_conRdoTitle1
        Prp_rdoTitle2 = pri_conRdoTitle2
        Prp_rdoTitle3 = pri_conRdoTitle3
        Prp_rdoTitle4 = pri_conRdoTitle4
        Prp_rdoTitle5 = pri_conRdoTitle5

        ' Handlers are attached only after the default selection has been checked, so constructing
        ' the control never raises EvtCheckedChanged.
        AddHandler Me.rdoBtn1.CheckedChanged, AddressOf Me.rdoCheckedChanged
        AddHandler Me.rdoBtn2.CheckedChanged, AddressOf Me.rdoCheckedChanged
        AddHandler Me.rdoBtn3.CheckedChanged, AddressOf Me.rdoCheckedChanged
        AddHandler Me.rdoBtn4.CheckedChanged, AddressOf Me.rdoCheckedChanged
        AddHandler Me.rdoBtn5.CheckedChanged, AddressOf Me.rdoCheckedChanged

    End Sub
#End Region

    Private Sub uscComOrgRadioGrp_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim hgt As Integer

        ' With Height 30 and lblTitle.Height 20, this gives 15 - 10 + 2 = 7; the division yields a
        ' Double that is rounded when it is stored in the Integer.
        hgt = Me.Height / 2 - lblTitle.Height / 2 + 2
        rdoBtn1.Location = New Point(rdoBtn1.Location.X, hgt)
        ' The other four buttons copy button 1's Y so the row stays level.
        rdoBtn2.Location = New Point(rdoBtn2.Location.X, rdoBtn1.Location.Y)
        rdoBtn3.Location = New Point(rdoBtn3.Location.X, rdoBtn1.Location.Y)
        rdoBtn4.Location = New Point(rdoBtn4.Location.X, rdoBtn1.Location.Y)
        rdoBtn5.Location = New Point(rdoBtn5.Location.X, rdoBtn1.Location.Y)
    End Sub

    ''' <summary>
    ''' ラジオボタンのチェック変更(共通)
    ''' </summary>
    Private Sub rdoCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim parIndex As Integer = 0


        ' The sender is matched to one of the five buttons, which are the only controls wired to
        ' this handler, and mapped to its 1-based position.
        If sender.Equals(rdoBtn1) Then
            parIndex = 1
        ElseIf sender.Equals(rdoBtn2) Then
            parIndex = 2
        ElseIf sender.Equals(rdoBtn3) Then
            parIndex = 3
        ElseIf sender.Equals(rdoBtn4) Then
            parIndex = 4
        ElseIf sender.Equals(rdoBtn5) Then
            parIndex = 5
        End If

        RaiseEvent EvtCheckedChanged(parIndex)
    End Sub

    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        subSetFontSizeEx(prm_value)
    End Sub

    ''' <summary>
    ''' 機能：_Prp_rdoPtn、_Prp_rdoCountに初期値が設定された時、親コントロールのサイズを設定する
    ''' </summary>
    Private Sub subSetSize()
        Dim width As Integer

        ' Only counted buttons add width: with type value 2 (width 75) and count 4, width is 300,
        ' and the control becomes the label width plus 300 plus 44 wide, keeping its height.
        width = fncGetRadioWidth(Prp_rdoPtn) * Prp_rdoCount

        Me.Size = New Size(fncGetLblWidth() + width + 44, Me.Height)
    End Sub

    ''' <summary>
    ''' 機能：指定されたタイプのラジオボタンサイズを取得する
    ''' </summary>
    ''' <param name="prm_rdoPtn">ラジオボタンのタイプ</param>
    ''' <returns>ラジオボタンサイズ</returns>
    Private Function fncGetRadioWidth(ByVal prm_rdoPtn As Integer) As Integer
        ' Width of one button per type value: 1 gives 50, 2 gives 75, 4 gives 125, 5 gives 150,
        ' and 3 or any other value keeps 100. The enum passed in is compared by its underlying
        ' number.
        Dim width As Integer = 100

        Select Case prm_rdoPtn
            Case 1
                width = width * 0.5
            Case 2
                width = width * 0.75
            Case 4
                width = width * 1.25
            Case 5
                width = width * 1.5
        End Select

        Return width
    End Function

    ''' <summary>
    ''' ラジオボタンのタイプ
    ''' </summary>
    <DefaultValue(1)> _
    <Description("")> _
    Public Property Prp_rdoPtn As e_com_size
        Get
            Return _Prp_rdoPtn
        End Get
        Set(ByVal value As e_com_size)
            'ラジオボタンのパターン
            Dim rtx As Integer = 100
            Dim Xp As Integer = 20

            rtx = fncGetRadioWidth(value)

            ' Every button, visible or not, is placed 20 pixels in and then one button width
            ' apart: for a width of 75 the X positions are 20, 95, 170, 245 and 320.
            rdoBtn1.Location = New Point(Xp, rdoBtn1.Location.Y)
            rdoBtn2.Location = New Point(Xp + rtx * 1, rdoBtn2.Location.Y)
            rdoBtn3.Location = New Point(Xp + rtx * 2, rdoBtn3.Location.Y)
            rdoBtn4.Location = New Point(Xp + rtx * 3, rdoBtn4.Location.Y)
            rdoBtn5.Location = New Point(Xp + rtx * 4, rdoBtn5.Location.Y)

            rdoBtn1.Size = New Size(rtx, rdoBtn1.Height)
            rdoBtn2.Size = New Size(rtx, rdoBtn2.Height)
            rdoBtn3.Size = New Size(rtx, rdoBtn3.Height)
            rdoBtn4.Size = New Size(rtx, rdoBtn4.Height)
            rdoBtn5.Size = New Size(rtx, rdoBtn5.Height)

            ' The field must be stored before subSetSize runs, because that method reads the type
            ' back through this property.
            _Prp_rdoPtn = value
            Call subSetSize()

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 表示するボタンの個数(1～5)
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoCount)> _
    Public Property Prp_rdoCount As Integer
        Get
            Return _Prp_rdoCount
        End Get
        Set(ByVal value As Integer)
            '最大5
            If value > 5 Then
                value = 5
            End If

            ' Button 1 stays visible for any count; button n shows when the count is at least n.
            rdoBtn1.Visible = True
            rdoBtn2.Visible = (value > 1)
            rdoBtn3.Visible = (value > 2)
            rdoBtn4.Visible = (value > 3)
            rdoBtn5.Visible = (value > 4)

            _Prp_rdoCount = value
            Call subSetSize()

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 選択されているボタンは何番目か(1～)
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoSelectedIdx)> _
    Public Property Prp_rdoSelectedIdx As Integer
        Get
            ' Reads the buttons' checked state and refreshes the cached field; if no button is
            ' checked, the last stored value is returned.
            If Me.rdoBtn1.Checked Then
                _Prp_rdoSelectedIdx = 1
            ElseIf Me.rdoBtn2.Checked Then
                _Prp_rdoSelectedIdx = 2
            ElseIf Me.rdoBtn3.Checked Then
                _Prp_rdoSelectedIdx = 3
            ElseIf Me.rdoBtn4.Checked Then
                _Prp_rdoSelectedIdx = 4
            ElseIf Me.rdoBtn5.Checked Then
                _Prp_rdoSelectedIdx = 5
            End If
            Return _Prp_rdoSelectedIdx
        End Get
        Set(ByVal value As Integer)

            ' Checking a button unchecks its siblings and, once the constructor has wired the
            ' handlers, raises EvtCheckedChanged. Values outside 1 to 5 change no button but are
            ' still stored, and the getter returns them only while no button is checked.
            If value = 1 Then
                Me.rdoBtn1.Checked = True
            ElseIf value = 2 Then
                Me.rdoBtn2.Checked = True
            ElseIf value = 3 Then
                Me.rdoBtn3.Checked = True
            ElseIf value = 4 Then
                Me.rdoBtn4.Checked = True
            ElseIf value = 5 Then
                Me.rdoBtn5.Checked = True
            Else

            End If


            _Prp_rdoSelectedIdx = value

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン名称1
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoTitle1)> _
    Public Property Prp_rdoTitle1 As String
        Get
            Return _Prp_rdoTitle1
        End Get
        Set(ByVal value As String)
            ' The getter returns the field, not the button's Text, so this setter and the other
            ' title setters write both.
            rdoBtn1.Text = value

            _Prp_rdoTitle1 = value

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン名称2
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoTitle2)> _
    Public Property Prp_rdoTitle2 As String
        Get
            Return _Prp_rdoTitle2
        End Get
        Set(ByVal value As String)
            rdoBtn2.Text = value
            _Prp_rdoTitle2 = value

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン名称3
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoTitle3)> _
    Public Property Prp_rdoTitle3 As String
        Get
            Return _Prp_rdoTitle3
        End Get
        Set(ByVal value As String)
            rdoBtn3.Text = value

            _Prp_rdoTitle3 = value

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン名称4
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoTitle4)> _
    Public Property Prp_rdoTitle4 As String
        Get
            Return _Prp_rdoTitle4
        End Get
        Set(ByVal value As String)
            rdoBtn4.Text = value

            _Prp_rdoTitle4 = value

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン名称5
    ''' </summary>
    <Description("")> _
    <DefaultValue(pri_conRdoTitle5)> _
    Public Property Prp_rdoTitle5 As String
        Get
            Return _Prp_rdoTitle5
        End Get
        Set(ByVal value As String)
            rdoBtn5.Text = value
            _Prp_rdoTitle5 = value

            Me.Invalidate()
        End Set
    End Property

End Class
