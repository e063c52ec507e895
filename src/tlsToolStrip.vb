' A ToolStrip that builds its own buttons from integer menu ids and reports every click through
' one event. subAddMenu creates a plain button or a drop-down button tagged with the caller's id,
' taking a default label and icon from the menu kind. subAddMenuEx then adds child items under a
' drop-down found by that tag, and subAddSep adds separators tagged with the negated id. Every
' click goes to subSelectButton, which raises evtSelectButtun with the clicked item's Tag as the
' menu id. The Tag values are the shared key for the later calls that enable, show, rename or read
' items, so a parent must be added before its children or any lookup by its id.
Imports System.Drawing

Public Class tlsToolStrip
    Inherits ToolStrip 'ダブルバッファ処理をするため継承元をUserControl⇒ToolStripに

    ''' <summary>
    ''' These are the Win32 mouse-activation message and the reply codes a window may return for it;
    ''' only MA_ACTIVATE is used below.
    ''' </summary>
    Private Const WM_MOUSEACTIVATE As Integer = 33
    Private Const MA_ACTIVATE As Integer = 1
    Private Const MA_ACTIVATEANDEAT As Integer = 2
    Private Const MA_NOACTIVATE As Integer = 3
    Private Const MA_NOACTIVATEANDEAT As Integer = 4

    ''' <summary>
    ''' WM_MOUSEACTIVATE is answered here with MA_ACTIVATE, which under Win32 activates the window
    ''' without discarding the mouse message. A click on the strip while its form is inactive
    ''' therefore both activates the form and reaches the button. All other messages go to the base
    ''' ToolStrip handling.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_MOUSEACTIVATE Then
            m.Result = CType(MA_ACTIVATE, IntPtr)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' The string argument is the clicked item's Tag, and the kind is always e_tool_kind.tool, as
    ''' subSelectButton passes them.
    ''' </summary>
    Public Delegate Sub evtSelectButtunEventHandler(ByVal sender As Object, ByVal strMenuId As String, ByVal btnkind As ComCalLib.clsEnum.e_tool_kind)
    Public Event evtSelectButtun As evtSelectButtunEventHandler

    Private Const pri_conIconBtnSize As clsEnum.e_icon_btn_size = clsEnum.e_icon_btn_size.w24h24

    Public Sub New()
        MyBase.New()
        ' The starting size of 24x24 goes through the property setter, so ImageScalingSize is set
        ' along with the stored value.
        Prp_IconBtnSize = clsEnum.e_icon_btn_size.w24h24
    End Sub

    ''' <summary>
    ''' Every button, drop-down button and drop-down child created here uses this Click handler.
    ''' sender is used late-bound, and its Tag, set to the integer menu id at creation, becomes the
    ''' string argument; for example, an item tagged 12 raises the event with "12".
    ''' </summary>
    Public Sub subSelectButton(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent evtSelectButtun(sender, sender.Tag, clsEnum.e_tool_kind.tool)
    End Sub
    ''' <summary>
    ''' A child entry is added under the first top-level item whose Tag equals prm_par_menu_id, and
    ''' the method then stops; if nothing matches, nothing is added. The matched item is cast to
    ''' ToolStripDropDownButton, so the parent must have been created by subAddMenu with
    ''' prm_sub_menu True.
    ''' </summary>
    Public Sub subAddMenuEx(ByVal prm_par_menu_id As Integer, ByVal prm_menu_id As Integer, ByVal prm_menu_text As String)
        Dim wk_dpdwn As ToolStripDropDownButton

        For ii As Integer = 0 To Me.Items.Count - 1
            If Me.Items.Item(ii).Tag = prm_par_menu_id Then
                wk_dpdwn = New ToolStripDropDownButton
                wk_dpdwn = CType(Me.Items.Item(ii), ToolStripDropDownButton)
                wk_dpdwn.DropDownItems.Add(prm_menu_text)

                '新しく追加したボタンにイベントを関連付ける
                Dim i As Integer = wk_dpdwn.DropDownItems.Count() - 1
                ' The item just added is the last one in DropDownItems. Tagging it with
                ' prm_menu_id lets subSetMenuText and fncGetMenuText find it and lets
                ' subSelectButton report it.
                wk_dpdwn.DropDownItems(i).Tag = prm_menu_id
                AddHandler wk_dpdwn.DropDownItems(i).Click, AddressOf subSelectButton
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends one top-level item tagged intMenuId. The Select picks a brief label and a default
    ''' icon by menu kind. tool_any and any kind not listed leave both empty, so such an item has no
    ''' label or icon unless prm_BtnText or prm_icon is given.
    ''' </summary>
    Public Sub subAddMenu(ByVal intMenuId As Integer, _
                          Optional ByVal strToolId As ComCalLib.clsEnum.e_tool_menu_kind = clsEnum.e_tool_menu_kind.tool_any, _
                          Optional ByVal prm_TipText As String = "", _
                          Optional ByVal prm_BtnText As String = "", _
                          Optional ByVal prm_sub_menu As Boolean = False, _
                          Optional ByVal prm_icon As Icon = Nothing)

        Dim strText As String = ""
        Dim strTextBrief As String = ""
        Dim strTextShort As String = ""

        Dim icoImage As System.Drawing.Icon = Nothing

        ' Any exception while building the item is caught and dropped without a message, so the
        ' call just returns.
        Try
            Select Case strToolId
                Case clsEnum.e_tool_menu_kind.toolRegist
                    strTextBrief = "登録"
                    icoImage = My.Resources.save
                Case clsEnum.e_tool_menu_kind.toolLoadKikaku
                    strTextBrief = "読込"
                    icoImage = My.Resources.read1
                Case clsEnum.e_tool_menu_kind.toolLoadKondateA
                    strTextBrief = "読込"
                    icoImage = My.Resources.read2
                Case clsEnum.e_tool_menu_kind.toolLoadMePakageTemp
                    strTextBrief = "再利用"
                    icoImage = My.Resources.read1
                Case clsEnum.e_tool_menu_kind.toolEnd
                    strTextBrief = "終了"
                    icoImage = My.Resources._end
                Case clsEnum.e_tool_menu_kind.toolNew
                    strTextBrief = "新規作成"
                    icoImage = My.Resources._new

                ' Only the three row kinds set a separate short label, padded with spaces for the
                ' button caption. Every other kind reuses the brief label through the fallback
                ' after the Select.
                Case clsEnum.e_tool_menu_kind.toolClearRow
                    strTextBrief = "行クリア"
                    strTextShort = " 行ｸﾘｱ  "
                    icoImage = My.Resources.lineclr
                Case clsEnum.e_tool_menu_kind.toolDeleteRow
                    strTextBrief = "行削除"
                    strTextShort = " 行削除 "
                    icoImage = My.Resources.linedel
                Case clsEnum.e_tool_menu_kind.toolInsertRow
                    strTextBrief = "行挿入"
                    strTextShort = " 行挿入 "
                    icoImage = My.Resources.lineins
                Case clsEnum.e_tool_menu_kind.toolUndo
                    strTextBrief = "元に戻す"
                    icoImage = My.Resources.undo
                Case clsEnum.e_tool_menu_kind.toolRedo
                    strTextBrief = "やり直し"
                    icoImage = My.Resources.redo
                Case clsEnum.e_tool_menu_kind.toolCopy
                    strTextBrief = "他食品からの複写"
                    icoImage = My.Resources.conv
                Case clsEnum.e_tool_menu_kind.toolDeleteLine
                    strTextBrief = "削除"
                    icoImage = My.Resources.del
                Case clsEnum.e_tool_menu_kind.toolOnepersonConverter
                    strTextBrief = "一人分量変換"
                    icoImage = My.Resources.conv
                Case clsEnum.e_tool_menu_kind.toolPrinter
                    strTextBrief = "印刷ﾒﾆｭｰ"
                    icoImage = My.Resources.print
                Case clsEnum.e_tool_menu_kind.toolPFGraph
                    strTextBrief = "PFCグラフ"
                    icoImage = My.Resources.grf1
                Case clsEnum.e_tool_menu_kind.toolKousei1Grahp
                    strTextBrief = "食品構成グラフ"
                    icoImage = My.Resources.grf2
                Case clsEnum.e_tool_menu_kind.toolSaiyouKondateCopyA
                    strTextBrief = "献立複写"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolKondatetenkai
                    strTextBrief = "献立展開"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolRyourihenkan
                    strTextBrief = "料理変換"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolshokuhinhenkan
                    strTextBrief = "食品変換"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolSWITCH
                    strTextBrief = "入替"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolSwitchkaijo
                    strTextBrief = "入替解除"
                    icoImage = My.Resources.copy

                Case clsEnum.e_tool_menu_kind.toolOverlap
                    strTextBrief = "重複表示"
                    icoImage = My.Resources.find
                Case clsEnum.e_tool_menu_kind.toolOverlapKaijo
                    strTextBrief = "重複解除"
                    icoImage = My.Resources.find
                Case clsEnum.e_tool_menu_kind.toolToJikanNone
                    strTextBrief = "時間表示"
                    icoImage = My.Resources.conv
                Case clsEnum.e_tool_menu_kind.tooMePakageRepace
                    strTextBrief = "料理代替"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.tooMePakageNomalCopy
                    strTextBrief = "常食複写"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolTool
                    strTextBrief = "ツール"
                    icoImage = My.Resources.copy

                Case clsEnum.e_tool_menu_kind.toolMePackageTempDataCopy
                    strTextBrief = "反映"
                    icoImage = My.Resources.mst_sel
                Case clsEnum.e_tool_menu_kind.toolMePackageTempModoru
                    strTextBrief = "戻る"
                    icoImage = My.Resources.copy

                Case clsEnum.e_tool_menu_kind.toolKondateSave
                    strTextBrief = "登録"
                    icoImage = My.Resources.save
                Case clsEnum.e_tool_menu_kind.toolMst
                    strTextBrief = "ﾏｽﾀ参照"
                    icoImage = My.Resources.mst_sel
                Case clsEnum.e_tool_menu_kind.toolRMst
                    strTextBrief = "料理ﾏｽﾀ"
                    icoImage = My.Resources.mst_sel
                Case clsEnum.e_tool_menu_kind.toolSMst
                    strTextBrief = "食品ﾏｽﾀ"
                    icoImage = My.Resources.mst_sel
                Case clsEnum.e_tool_menu_kind.toolRyorihenkan
                    strTextBrief = "変換"
                    icoImage = My.Resources.copy
                Case clsEnum.e_tool_menu_kind.toolSyukei
                    strTextBrief = "集計"
                    icoImage = My.Resources.sum
                Case clsEnum.e_tool_menu_kind.toolSyukeiCancel
                    strTextBrief = "集計解除"
                    icoImage = My.Resources.sum
                Case clsEnum.e_tool_menu_kind.toolHacchuMarume
                    strTextBrief = "発注丸め"
                    icoImage = My.Resources.sum

                Case clsEnum.e_tool_menu_kind.toolDetailView
                    strTextBrief = "詳細表示"
                    icoImage = My.Resources.find
                Case clsEnum.e_tool_menu_kind.toolShokuhinDelete
                    strTextBrief = "食品削除"
                    icoImage = My.Resources.linedel
                Case clsEnum.e_tool_menu_kind.toolShokuhinInsert
                    strTextBrief = "食品追加"
                    icoImage = My.Resources.lineins
                Case clsEnum.e_tool_menu_kind.toolRyourihenkanDelete
                    strTextBrief = "料理削除"
                    icoImage = My.Resources.ryodel
            End Select
            ' The short label falls back to the brief one, and a caller-supplied icon replaces the
            ' kind's default.
            If strTextShort.Length = 0 Then strTextShort = strTextBrief
            If Not IsNothing(prm_icon) Then icoImage = prm_icon
            ' A drop-down button always takes prm_BtnText as its caption, even when it is empty,
            ' and it hosts children added later by subAddMenuEx.
            If prm_sub_menu Then
                Dim oPackageSubMenuDropDownBtn As New ToolStripDropDownButton
                oPackageSubMenuDropDownBtn.TextImageRelation = TextImageRelation.ImageAboveText
                If Not IsNothing(icoImage) Then
                    ' The button gets a new Bitmap drawn from the icon rather than the Icon object
                    ' itself.
                    oPackageSubMenuDropDownBtn.Image = New Bitmap(icoImage.ToBitmap())
                End If
                oPackageSubMenuDropDownBtn.Text = prm_BtnText
                oPackageSubMenuDropDownBtn.Tag = intMenuId
                oPackageSubMenuDropDownBtn.AutoToolTip = False
                ' Both branches share this tooltip rule: a non-empty prm_TipText wins; otherwise
                ' the brief label is used only when there is no button text, so a captioned button
                ' gets an empty tooltip. For example, toolUndo with both strings empty shows its
                ' brief label as the tooltip.
                If prm_TipText.Length > 0 Then
                    oPackageSubMenuDropDownBtn.ToolTipText = prm_TipText
                Else
                    oPackageSubMenuDropDownBtn.ToolTipText = If(prm_BtnText.Length = 0, strTextBrief, "")
                End If
                ' The click handler is attached to the drop-down button itself, so clicking it
                ' raises evtSelectButtun with the parent's own id.
                Me.Items.Add(oPackageSubMenuDropDownBtn)

                'イベントを追加
                AddHandler oPackageSubMenuDropDownBtn.Click, AddressOf subSelectButton
            Else
                Dim oToolBtn As New ToolStripButton
                oToolBtn.TextImageRelation = TextImageRelation.ImageAboveText
                If Not IsNothing(icoImage) Then
                    oToolBtn.Image = New Bitmap(icoImage.ToBitmap())
                End If
                oToolBtn.Tag = intMenuId
                oToolBtn.AutoToolTip = False
                If prm_TipText.Length > 0 Then
                    oToolBtn.ToolTipText = prm_TipText
                Else
                    oToolBtn.ToolTipText = If(prm_BtnText.Length = 0, strTextBrief, "")
                End If
                ' Plain buttons show no caption unless the shared package kind is sisetsu. In that
                ' case the caption is prm_BtnText or, when that is empty, the short label; for
                ' example, toolDeleteRow with no caption shows its padded short label under the
                ' icon.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    If prm_BtnText.Length > 0 Then
                        oToolBtn.Text = prm_BtnText
                    Else
                        oToolBtn.Text = strTextShort
                    End If
                End If
                Me.Items.Add(oToolBtn)

                AddHandler oToolBtn.Click, AddressOf subSelectButton
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The separator is tagged with the negated id, so id 5 gives -5. subSetEnable never matches
    ''' that tag, but subSetVisible matches both signs, so hiding button 5 also hides separator 5.
    ''' With id 0 the two tags coincide.
    ''' </summary>
    Public Sub subAddSep(ByVal intMenuId As Integer)
        Dim sepDevide As New ToolStripSeparator

        Me.Items.Add(sepDevide)
        sepDevide.Tag = intMenuId * -1
    End Sub

    ''' <summary>
    ''' Enabled is set on every top-level item whose Tag text equals the id. Comparing strings lets
    ''' Integer and String tags match alike and skips items with no Tag; drop-down children are not
    ''' searched.
    ''' </summary>
    Public Sub subSetEnable(ByVal intMenuId As Integer, ByVal blnEnable As Boolean)
        Dim strTag As String = ""

        For ii As Integer = 0 To Me.Items.Count - 1
            strTag = If(IsNothing(Me.Items.Item(ii).Tag), "", Me.Items.Item(ii).Tag.ToString)
            If strTag = intMenuId.ToString Then
                Me.Items.Item(ii).Enabled = blnEnable
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like subSetEnable but also matches the negated id, so a button and the separator added
    ''' by subAddSep with the same id are shown or hidden together.
    ''' </summary>
    Public Sub subSetVisible(ByVal intMenuId As Integer, ByVal blnVisible As Boolean)
        Dim strTag As String = ""

        For ii As Integer = 0 To Me.Items.Count - 1
            strTag = If(IsNothing(Me.Items.Item(ii).Tag), "", Me.Items.Item(ii).Tag.ToString)
            If (strTag = intMenuId.ToString) OrElse (strTag = (intMenuId * -1).ToString) Then
                Me.Items.Item(ii).Visible = blnVisible
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renames, and optionally re-images, either a top-level item (when both ids are equal) or a
    ''' child inside the drop-down tagged prm_par_menu_id. The item is held as Object, so Text,
    ''' Image and DropDownItems are resolved late-bound. The child branch needs the parent to expose
    ''' DropDownItems.
    ''' </summary>
    Public Sub subSetMenuText(ByVal prm_par_menu_id As Integer, _
                              ByVal prm_menu_id As Integer, _
                              ByVal prm_menu_text As String, _
                              Optional ByVal prm_ico_file As Icon = Nothing)

        For ii As Integer = 0 To Me.Items.Count - 1
            If Me.Items.Item(ii).Tag = prm_par_menu_id Then
                Dim wk_dpdwn = New Object
                wk_dpdwn = Me.Items.Item(ii)
                If prm_par_menu_id = prm_menu_id Then
                    wk_dpdwn.Text = (prm_menu_text)
                    If Not IsNothing(prm_ico_file) Then
                        wk_dpdwn.Image = New Bitmap(prm_ico_file.ToBitmap)
                    End If
                    Exit Sub
                Else
                    ' Exit For leaves only this inner loop, so the scan of top-level items goes on
                    ' and a matching child is updated under every parent carrying that tag.
                    For jj As Integer = 0 To wk_dpdwn.DropDownItems.Count - 1
                        If wk_dpdwn.DropDownItems(jj).Tag = prm_menu_id Then
                            wk_dpdwn.DropDownItems(jj).Text = (prm_menu_text)
                            If Not IsNothing(prm_ico_file) Then
                                wk_dpdwn.DropDownItems(jj).Image = New Bitmap(prm_ico_file.ToBitmap)
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads text by the same id rules as subSetMenuText and returns an empty string when nothing
    ''' matches.
    ''' </summary>
    Public Function fncGetMenuText(ByVal prm_par_menu_id As Integer, _
                                   ByVal prm_menu_id As Integer) As String
        Dim rtn_text As String = ""

        For ii As Integer = 0 To Me.Items.Count - 1
            If Me.Items.Item(ii).Tag = prm_par_menu_id Then
                Dim wk_dpdwn = New Object
                wk_dpdwn = Me.Items.Item(ii)
                If prm_par_menu_id = prm_menu_id Then
                    rtn_text = wk_dpdwn.Text
                    Exit For
                Else
                    ' Finding a child ends only the inner loop, and the outer scan continues. If
                    ' several parents share the tag, the last match's text is returned.
                    For jj As Integer = 0 To wk_dpdwn.DropDownItems.Count - 1
                        If wk_dpdwn.DropDownItems(jj).Tag = prm_menu_id Then
                            rtn_text = wk_dpdwn.DropDownItems(jj).Text
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        Return rtn_text

    End Function
    ''' <summary>
    ''' Sets the icon size for all items through ImageScalingSize. The 24 and 32 pixel squares are
    ''' the handled values; any other value is stored without changing the scaling.
    ''' </summary>
    <System.ComponentModel.DefaultValue(1)> _
    <System.ComponentModel.Description("アイコンボタンのサイズを指定します。")> _
    Public Property Prp_IconBtnSize As clsEnum.e_icon_btn_size
        Get
            Return _Prp_IconBtnSize
        End Get
        Set(value As clsEnum.e_icon_btn_size)
            Select Case value
                Case clsEnum.e_icon_btn_size.w24h24
                    Me.ImageScalingSize = New Size(24, 24)
                Case clsEnum.e_icon_btn_size.w32h32
                    Me.ImageScalingSize = New Size(32, 32)
            End Select
            _Prp_IconBtnSize = value
        End Set
    End Property
    ''' <summary>
    ''' This backing field is written only through the property setter, which the constructor also
    ''' uses.
    ''' </summary>
    Private _Prp_IconBtnSize As clsEnum.e_icon_btn_size
End Class
