''' <summary>
''' Extends the base edit form with a tool strip whose button clicks all go to evtMenuSelect.
''' subOvrInitMenu registers the standard buttons through subAddToolMenu, which looks up each id's
''' menu info and can register the id with the base form's menu, on the strip, or both. The other
''' helpers pass enable, visibility, text and submenu changes to tlsToolStrip by menu id. The undo
''' and redo overrides call the base implementation first, then use the flags it returns to set the
''' two matching buttons.
''' </summary>
Public Class frmBaseEditOrgTl
    Inherits ComCalLib.frmBaseEditOrg

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        AddHandler tlsToolStrip.evtSelectButtun, AddressOf evtMenuSelect

    End Sub

    ''' <summary>
    ''' メニューバーのセットアップ
    ''' </summary>
    Protected Overrides Sub subOvrInitMenu()
        ' Buttons appear in the order they are registered here; the True third argument puts a
        ' separator before undo and before end_proc.
        Try

            subAddToolMenu(pro_menu_id.e_clear)
            subAddToolMenu(pro_menu_id.e_delete)
            subAddToolMenu(pro_menu_id.e_undo, , True)
            subAddToolMenu(pro_menu_id.e_redo)
            subAddToolMenu(pro_menu_id.e_prj_open)
            subAddToolMenu(pro_menu_id.e_prj_save)
            subAddToolMenu(pro_menu_id.e_end_proc, , True)

        Catch ex As clsShard.ThrowException
            ' A ThrowException has this method appended to its path and is rethrown; any other
            ' exception is wrapped once, so callers only ever see ThrowException.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ツールバーに追加
    ''' </summary>
    Protected Sub subAddToolMenu(ByVal prm_intMenuId As Integer, _
                                 Optional ByVal prm_strToolKind As clsEnum.e_tool_kind = clsEnum.e_tool_kind.tool, _
                                 Optional ByVal prm_blnSepareter As Boolean = False, _
                                 Optional ByVal prm_TipText As String = "", _
                                 Optional ByVal prm_BtnText As String = "", _
                                Optional ByVal prm_sub_menu As Boolean = False, _
                  Optional ByVal prm_icon As Icon = Nothing, _
                  Optional ByVal prm_except_menu As Boolean = False)
        Try
            ' The separator is added before the button so that it sits ahead of it, and it is
            ' added whatever the tool kind is.
            If prm_blnSepareter = True Then
                tlsToolStrip.subAddSep(prm_intMenuId)
            End If
            Dim tools As srtMenu
            tools = fncGetMenuInfo(prm_intMenuId)

            ' With prm_except_menu set, the id skips the base menu registration but can still get
            ' a strip button; an empty tip text there falls back to the menu name from
            ' fncGetMenuInfo.
            If prm_except_menu = False Then
                '非表示でないとき
                subAddMenu(prm_intMenuId, If(prm_TipText.Length = 0, tools.menu_name, prm_TipText), tools.menu_kbn, tools.tool_menu_kind)
            End If
            If prm_strToolKind = clsEnum.e_tool_kind.tool Then
                ' The strip receives prm_TipText as given, without the menu-name fallback; only
                ' the tool kind, which is the default, creates a strip button.
                tlsToolStrip.subAddMenu(prm_intMenuId, tools.tool_menu_kind, prm_TipText, prm_BtnText, prm_sub_menu, prm_icon)
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                   System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ツールのサブメニューを作成
    ''' </summary>
    Protected Sub subAddToolSubMenu(ByVal prm_par_menu_id As pro_menu_id, _
                               ByVal prm_menu_id As pro_menu_id, _
                               ByVal prm_menu_text As String)
        ' Passes the parent and child ids straight to the strip; unlike subAddToolMenu, there is
        ' no menu info lookup and no base registration.
        tlsToolStrip.subAddMenuEx(prm_par_menu_id, prm_menu_id, prm_menu_text)
    End Sub
    ''' <summary>
    ''' メニューバーボタン変更用関数
    ''' </summary>
    Protected Sub subToolMenuEnableSet(ByVal prm_MenuId As pro_menu_id, ByVal prm_enable As Boolean)

        tlsToolStrip.subSetEnable(prm_MenuId, prm_enable)

    End Sub

    ''' <summary>
    ''' メニューバーボタン表示／非表示変更用関数
    ''' </summary>
    Protected Sub subToolMenuVisibleSet(ByVal prm_MenuId As pro_menu_id, ByVal prm_visible As Boolean)

        tlsToolStrip.subSetVisible(prm_MenuId, prm_visible)

    End Sub

    ''' <summary>
    ''' メニューバーのテキストを変更する
    ''' </summary>
    Protected Sub subToolMenuSetText(ByVal prm_par_menu_id As Integer, _
                         ByVal prm_menu_id As Integer, _
                         ByVal prm_menu_text As String, _
              Optional ByVal prm_ico_file As Icon = Nothing)
        tlsToolStrip.subSetMenuText(prm_par_menu_id, prm_menu_id, _
                              prm_menu_text, prm_ico_file)
    End Sub

    ''' <summary>
    ''' アンドゥ処理（設定クラスでオーバーライド可能）
    ''' </summary>
    Protected Overrides Function fncOvrUndo(Optional ByRef prm_pre As Boolean = False, Optional ByRef prm_next As Boolean = False) As Boolean


        ' The base call fills prm_pre and prm_next ByRef; the buttons are updated only when it
        ' returns True, and otherwise they keep their state.
        If MyBase.fncOvrUndo(prm_pre, prm_next) = True Then
            subToolMenuEnableSet(pro_menu_id.e_undo, prm_pre)
            subToolMenuEnableSet(pro_menu_id.e_redo, prm_next)
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' リドゥ処理（設定クラスでオーバーライド可能）
    ''' </summary>
    Protected Overrides Function fncOvrRedo(Optional ByRef prm_pre As Boolean = False, Optional ByRef prm_next As Boolean = False) As Boolean


        ' After a successful redo, undo follows prm_pre and redo follows prm_next, the same as
        ' after undo.
        If MyBase.fncOvrRedo(prm_pre, prm_next) = True Then
            subToolMenuEnableSet(pro_menu_id.e_undo, prm_pre)
            subToolMenuEnableSet(pro_menu_id.e_redo, prm_next)
            Return True
        End If
        Return False

    End Function

End Class
