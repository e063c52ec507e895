' Hosts seven check boxes in a flow panel and exposes them as one group whose captions, box size,
' left padding, font size and selected index are set through designer properties. The constructor
' collects the boxes into chkChk and applies the default property values. Only after that does it
' attach rdoCheckedChanged to every box's CheckedChanged, so the initial check of box 0 raises no
' event. Each title setter copies its text to its box and reruns subBtnVisible, which shows only
' the boxes whose title is not empty. Any check or uncheck records that box's index as the
' selected index and raises evtCheckedChanged with it.
Imports System.ComponentModel

Public Class uscComChkGrp
    Inherits uscBaseOrgFlPnl

#Region "定数定義"
    Private Const pri_conBtnSizeWidth As String = "120"                     'Rdoボタンサイズ（幅）
    Private Const pri_conBtnSizeHeight As String = "23"                     'Rdoボタンサイズ（高さ）
    ''' <summary>
    ''' Joined as "120, 23" so that the DefaultValue attribute on Prp_BtnSize can give the designer
    ''' a Size in its string form; the constructor parses the two parts back into integers.
    ''' </summary>
    Private Const pri_conBtnSizeStr As String = pri_conBtnSizeWidth & ", " & pri_conBtnSizeHeight 'Rdoボタンサイズ
    Private Const pri_conBtnHeight As Integer = 23                          'Rdoボタンサイズ（高さ）
    Private Const pri_conPaddingLeft As Integer = 18                         'Rdoボタン左マージン
    Private Const pri_conBtnSelectedIdx As Integer = 0                      '初期選択インデックス

    Private Const pri_conBtnTitle1 As String = "Rdo1"                       'Rdoボタンタイトル1
    Private Const pri_conBtnTitle2 As String = "Rdo2"                       'Rdoボタンタイトル2
    Private Const pri_conBtnTitle3 As String = "Rdo3"                       'Rdoボタンタイトル3
    Private Const pri_conBtnTitle4 As String = ""                           'Rdoボタンタイトル4
    Private Const pri_conBtnTitle5 As String = ""                           'Rdoボタンタイトル5
    Private Const pri_conBtnTitle6 As String = ""                           'Rdoボタンタイトル6
    Private Const pri_conBtnTitle7 As String = ""                           'Rdoボタンタイトル7

    Private Const pri_conTbnMode As Boolean = False                         'ボタンモード
    Private Const pri_conBtnEvtRaise As Boolean = False                     'ボタンクリックイベント発生の有無
    Private Const pri_conLblFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12   'フォントサイズ
    ''' <summary>
    ''' Protected so that derived controls can use it; it is both the constructor's font size and
    ''' the designer default of Prp_FlpFontSize.
    ''' </summary>
    Protected Const pro_conFontSize As clsEnum.e_font_size _
                                    = clsEnum.e_font_size.fontsize_12
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Indexed 0 to 6 in the order chkChk1 to chkChk7; every index passed to this control or raised
    ''' by it refers to this order.
    ''' </summary>
    Private chkChk() As chkCheckBox                                         'rdoBtnボタン配列
    ''' <summary>
    ''' Raised on every CheckedChanged of any box, so unchecking a box raises it too, with that
    ''' box's zero-based index.
    ''' </summary>
    Public Event evtCheckedChanged(ByVal prm_Index As Integer)              'チェックイベント
#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Must be built before the properties below are set, because the Prp_BtnSelectedIdx setter
        ' reaches the boxes through this array.
        chkChk = New chkCheckBox() {chkChk1, chkChk2, chkChk3, chkChk4, chkChk5, chkChk6, chkChk7}
        'プロパティ設定用に初期化
        Me.Prp_BtnSize = New System.Drawing.Size(Integer.Parse(pri_conBtnSizeWidth), Integer.Parse(pri_conBtnSizeHeight))
        Me.Prp_PaddingLeft = pri_conPaddingLeft
        Me.Prp_BtnTitle1 = pri_conBtnTitle1
        Me.Prp_BtnTitle2 = pri_conBtnTitle2
        Me.Prp_BtnTitle3 = pri_conBtnTitle3
        Me.Prp_BtnTitle4 = ""
        Me.Prp_BtnTitle5 = ""
        Me.Prp_BtnTitle6 = ""
        Me.Prp_BtnTitle7 = ""

        ' Checks box 0 while no handler is attached yet, so evtCheckedChanged is not raised during
        ' construction.
        Me.Prp_BtnSelectedIdx = pri_conBtnSelectedIdx
        Me.Prp_FlpFontSize = pro_conFontSize

        'イベント設定
        For idx As Integer = 0 To chkChk.Length - 1
            ' A zero Size for both the minimum and the maximum means no limit, which leaves the
            ' boxes' size to Prp_BtnSize and the layout.
            chkChk(idx).MinimumSize = New Size(0, 0)
            chkChk(idx).MaximumSize = New Size(0, 0)

            AddHandler chkChk(idx).CheckedChanged, AddressOf rdoCheckedChanged
        Next
    End Sub
#End Region

#Region "ボタン表示設定"
    ''' <summary>
    ''' A null title counts as empty, and a box is hidden only when its title is exactly empty, so a
    ''' title of spaces still shows a box with blank text. All seven boxes are recomputed on each
    ''' call, because any one of the title setters calls it.
    ''' </summary>
    Private Sub subBtnVisible()

        Dim strBtnTitle() As String = New String(6) {If(IsNothing(Prp_BtnTitle1) = True, "", Prp_BtnTitle1), _
                                                     If(IsNothing(Prp_BtnTitle2) = True, "", Prp_BtnTitle2), _
                                                     If(IsNothing(Prp_BtnTitle3) = True, "", Prp_BtnTitle3), _
                                                     If(IsNothing(Prp_BtnTitle4) = True, "", Prp_BtnTitle4), _
                                                     If(IsNothing(Prp_BtnTitle5) = True, "", Prp_BtnTitle5), _
                                                     If(IsNothing(Prp_BtnTitle6) = True, "", Prp_BtnTitle6), _
                                                     If(IsNothing(Prp_BtnTitle7) = True, "", Prp_BtnTitle7)}
        chkChk1.Visible = If(strBtnTitle(0) = "", False, True)
        chkChk2.Visible = If(strBtnTitle(1) = "", False, True)
        chkChk3.Visible = If(strBtnTitle(2) = "", False, True)
        chkChk4.Visible = If(strBtnTitle(3) = "", False, True)
        chkChk5.Visible = If(strBtnTitle(4) = "", False, True)
        chkChk6.Visible = If(strBtnTitle(5) = "", False, True)
        chkChk7.Visible = If(strBtnTitle(6) = "", False, True)

    End Sub
#End Region

#Region "チェックボックス設定時処理"
    ''' <summary>
    ''' Exit For leaves intIdx at the sender's position in chkChk; for example, a change on chkChk3
    ''' stops the loop at 2.
    ''' </summary>
    Private Sub rdoCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim intIdx As Integer = 0
        For intIdx = 0 To chkChk.Length - 1
            If chkChk(intIdx).Equals(sender) Then
                Exit For
            End If
        Next

        ' Writes the backing field rather than Prp_BtnSelectedIdx, so the box is not checked
        ' again. The index is stored even when the box was just unchecked, so it names the last
        ' box that changed, not always a checked one.
        _Prp_BtnSelectedIdx = intIdx

        'チェックボックス処理
        RaiseEvent evtCheckedChanged(intIdx)
    End Sub
#End Region

#Region "チェックボックス処理"
    Private Sub subSetBtnText(ByVal value As String, ByRef rdoBtn As chkCheckBox)
        rdoBtn.Text = value
    End Sub
#End Region

#Region "関数"
#Region "取得処理"
    ''' <summary>
    ''' Maps the selected index to its title, trimmed. A null title gives "", and an index outside 0
    ''' to 6, such as -1, matches no case and returns "".
    ''' </summary>
    Public Function fncGetBtnSelectedTitle() As String
        Dim strTitle As String = ""
        Select Case Prp_BtnSelectedIdx
            Case 0
                strTitle = If(Prp_BtnTitle1, "").Trim
            Case 1
                strTitle = If(Prp_BtnTitle2, "").Trim
            Case 2
                strTitle = If(Prp_BtnTitle3, "").Trim
            Case 3
                strTitle = If(Prp_BtnTitle4, "").Trim
            Case 4
                strTitle = If(Prp_BtnTitle5, "").Trim
            Case 5
                strTitle = If(Prp_BtnTitle6, "").Trim
            Case 6
                strTitle = If(Prp_BtnTitle7, "").Trim
        End Select

        Return strTitle
    End Function

    ''' <summary>
    ''' Counts only the boxes whose text has a non-space character. For example, the titles "Rdo1",
    ''' "Rdo2", "Rdo3" and " " give 3, even though subBtnVisible shows four boxes.
    ''' </summary>
    Public Function fncGetBntCnt() As Integer
        Dim intCnt As Integer = 0
        For intIdx As Integer = 0 To chkChk.Length - 1
            If chkChk(intIdx).Text.Trim.Length > 0 Then
                intCnt += 1
            End If
        Next
        Return intCnt
    End Function
#End Region

#Region "設定処理"
    ''' <summary>
    ''' Sets the box directly; if its state changes, rdoCheckedChanged runs and raises
    ''' evtCheckedChanged. An index outside 0 to 6 throws from the array access.
    ''' </summary>
    Public Sub subSetCheck(ByVal prm_index As Integer, ByVal prm_check As Boolean)
        chkChk(prm_index).Checked = prm_check

    End Sub
#End Region
#End Region

#Region "サブ"
#Region "ボタン設定"
    ''' <summary>
    ''' Takes the button as Object, so visible and Enabled are resolved late, at run time. Empty or
    ''' null text hides the button; text of only spaces leaves it visible but disabled; any other
    ''' text shows and enables it.
    ''' </summary>
    Private Sub subSetBtn(ByVal prm_btn As Object, ByVal prm_btn_text As String)
        Dim strBtnText As String = If(IsNothing(prm_btn_text) = True, "", prm_btn_text)

        If strBtnText.Length = 0 Then
            prm_btn.visible = False
        Else
            prm_btn.visible = True
            If strBtnText.Trim.Length = 0 Then
                prm_btn.Enabled = False
            Else
                prm_btn.Enabled = True
            End If
        End If
    End Sub
#End Region
#End Region

#Region "プロパティ"
#Region "チェックグループボタンサイズ"
    Private _Prp_BtnSize As Size
    <DefaultValue(GetType(Size), pri_conBtnSizeStr), Description("")> _
    Public Property Prp_BtnSize() As Size
        Get
            Return _Prp_BtnSize
        End Get
        Set(ByVal value As Size)
            ' Resizes every control in the flow panel, not only the check boxes, and only the
            ' controls that are present when the setter runs.
            For Each chk As Control In flpFlowLayoutPanel.Controls
                chk.Size = value
            Next
            _Prp_BtnSize = value
            Invalidate()
        End Set
    End Property

#End Region

#Region "チェックグループ左マージン"
    Private _Prp_PaddingLeft As Integer
    <DefaultValue(pri_conPaddingLeft), Description("")> _
    Public Property Prp_PaddingLeft() As Integer
        Get
            Return _Prp_PaddingLeft
        End Get
        Set(ByVal value As Integer)
            _Prp_PaddingLeft = value
            ' Only the left side is padded; the top, right and bottom are set to zero.
            flpFlowLayoutPanel.Padding = New System.Windows.Forms.Padding(value, 0, 0, 0)
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル1"
    Private _Prp_BtnTitle1 As String
    <DefaultValue(pri_conBtnTitle1), Description("")> _
    Public Property Prp_BtnTitle1() As String
        Get
            Return _Prp_BtnTitle1
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle1 = value
            ' The text goes to the box unchanged, null included; subBtnVisible then decides
            ' whether the box is shown, based on the stored title.
            subSetBtnText(value, chkChk1)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル2"
    Private _Prp_BtnTitle2 As String
    <DefaultValue(pri_conBtnTitle2), Description("")> _
    Public Property Prp_BtnTitle2() As String
        Get
            Return _Prp_BtnTitle2
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle2 = value
            subSetBtnText(value, chkChk2)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル3"
    Private _Prp_BtnTitle3 As String
    <DefaultValue(pri_conBtnTitle3), Description("")> _
    Public Property Prp_BtnTitle3() As String
        Get
            Return _Prp_BtnTitle3
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle3 = value
            subSetBtnText(value, chkChk3)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル4"
    Private _Prp_BtnTitle4 As String
    <DefaultValue(pri_conBtnTitle4), Description("")> _
    Public Property Prp_BtnTitle4() As String
        Get
            Return _Prp_BtnTitle4
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle4 = value
            subSetBtnText(value, chkChk4)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル5"
    Private _Prp_BtnTitle5 As String
    <DefaultValue(pri_conBtnTitle5), Description("")> _
    Public Property Prp_BtnTitle5() As String
        Get
            Return _Prp_BtnTitle5
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle5 = value
            subSetBtnText(value, chkChk5)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル6"
    Private _Prp_BtnTitle6 As String
    <DefaultValue(pri_conBtnTitle6), Description("")> _
    Public Property Prp_BtnTitle6() As String
        Get
            Return _Prp_BtnTitle6
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle6 = value
            subSetBtnText(value, chkChk6)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "チェックグループボタンタイトル7"
    Private _Prp_BtnTitle7 As String
    <DefaultValue(pri_conBtnTitle7), Description("")> _
    Public Property Prp_BtnTitle7() As String
        Get
            Return _Prp_BtnTitle7
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle7 = value
            subSetBtnText(value, chkChk7)
            subBtnVisible()
            Invalidate()
        End Set
    End Property
#End Region

#Region "初期選択インデックス"
    Private _Prp_BtnSelectedIdx As Integer
    <[DefaultValue](pri_conBtnSelectedIdx), Description("")> _
    Public Property Prp_BtnSelectedIdx() As Integer
        Get
            Return _Prp_BtnSelectedIdx
        End Get
        Set(value As Integer)
            ' Any value from 0 upward checks that box without unchecking the others, while -1 or
            ' below only stores the index. A value above 6 throws from the array access before the
            ' field is stored. Checking a box that was unchecked runs rdoCheckedChanged, which
            ' sets the same field first.
            If value > -1 Then
                chkChk(value).Checked = True

            End If
            _Prp_BtnSelectedIdx = value
            Invalidate()
        End Set
    End Property
#End Region

#Region "FLPパネルのフォントサイズ"
    Private _Prp_FlpFontSize As clsEnum.e_font_size
    <DefaultValue(pro_conFontSize), Description("FLPパネルの、フォントサイズを取得・設定します。")> _
    Public Property Prp_FlpFontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FlpFontSize
        End Get
        Set(prm_FontSize As clsEnum.e_font_size)
            _Prp_FlpFontSize = prm_FontSize
            ' The enum's numeric value becomes the font size in points, in a fixed font family.
            ' The panel's child controls take on this font unless they set their own.
            flpFlowLayoutPanel.Font = New Font("ＭＳ ゴシック", CSng(prm_FontSize))
            Invalidate()
        End Set
    End Property

#End Region
#End Region

End Class
