' Implements a food selection list form: two tree views show the food groups, and a grid lists the
' foods that match the chosen group, code, management code, name text and the favorites check box.
' Group, tree, key and text events all end in subRead, which builds a filter string, fetches rows
' through clsDbMain and refills spdList and the count label. pri_SelectNodes maps each group
' number to its tree node so that setTreeFieldSelect can highlight the group currently in
' uscShnCd. Clicking a grid row writes the chosen key and name into pro_srtPrmkey and closes the
' form. priSearchKbn decides whether each handler calls subRead or subShnSeiSearch.
Option Explicit On
Public Class frmBaseListSelShn
    Inherits ComCalLib.frmBaseListSelOrg

    ''' <summary>
    ''' Screen title, copied into pro_strGmnNm by the constructor.
    ''' </summary>
    Private pri_strGmnNmShn As String = "食品選択一覧"
    ''====定数定義====
    Private Const pri_conSearchKbn As Boolean = False '検索区分 False:食品,True:食品成分 2015/2/23
    ''' <summary>
    ''' Working copy of the search mode; every event handler branches on it, and only the
    ''' Prp_SearchKbn setter changes it.
    ''' </summary>
    Private priSearchKbn As Boolean  '2013/5/17 追加

    '初期画面保留
    Private Const priIniShnGun As Integer = 1
    ''' <summary>
    ''' Group and code used at startup when the caller passes group 0 in pro_srtPrmkey; code 0 means
    ''' no code filter in subRead.
    ''' </summary>
    Private Const priIniShnCode As Integer = 0

    ''データグリッドvviewに設定する行項目
    Protected Enum e_col_no As Integer
        key = 0
        shn_cd = 1
        kanri_cd = 2
        yobina = 3
        kikaku = 4
    End Enum


    ''' <summary>
    ''' Switches trvTkt_AfterSelect between loading the clicked node's group (False) and moving
    ''' focus to the tree that holds the current group (True); subInit and that handler both set it
    ''' to True.
    ''' </summary>
    Protected pro_blnFirst As Boolean
    ''' <summary>
    ''' Lookup from group number to its tree node, filled by subSetShnGn; group codes must lie in 0
    ''' to 1000 or the store throws and is rethrown as ThrowException.
    ''' </summary>
    Private pri_SelectNodes(1000) As TreeNode

    ''' <summary>
    ''' The search mode is set after InitializeComponent and the title assignment, so priSearchKbn
    ''' already holds False before any handler can run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        '画面
        Me.pro_strGmnNm = pri_strGmnNmShn

        '抽出区分（False:食品、True:食品成分）
        Me.Prp_SearchKbn = pri_conSearchKbn

        Me.pro_evtMouseMoveFocus = False
    End Sub

    ''' <summary>
    ''' Name and management-code boxes share subRead_event, which uses the focused control to pick
    ''' the filter; a group value change goes through subShnGunChange, so the code is reset before
    ''' reading.
    ''' </summary>
    Protected Overrides Sub subOvrAddHandler()
        AddHandler uscName.evtGotFocus, AddressOf subRead_event
        AddHandler uscName.evtTextChanged, AddressOf subRead_event
        AddHandler uscKanriCd.evtGotFocus, AddressOf subRead_event
        AddHandler uscKanriCd.evtTextChanged, AddressOf subRead_event
        AddHandler uscShnCd.uscGun.evtGotFocus, AddressOf subRead_event
        AddHandler uscShnCd.uscGun.evtLostFocus, AddressOf subRead_event
        AddHandler uscShnCd.uscGun.evtValueChanged, AddressOf subShnGunChange
        AddHandler uscShnCd.uscCode.evtKeyDown, AddressOf subShnCode_event
        AddHandler btbButtonNew.Click, AddressOf subButtonNew_Click
    End Sub


    ''' <summary>
    ''' Shared AfterSelect handler for both trees; each error is shown in a message box instead of
    ''' being rethrown, because this is a UI event.
    ''' </summary>
    Private Sub trvTkt_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvShnGnB.AfterSelect, trvShnGnA.AfterSelect

        Try
            ' When pro_blnFirst is False, the node's own group is loaded; otherwise the group in
            ' uscShnCd decides which tree takes focus and which node is highlighted.
            If pro_blnFirst = False Then
                '初期表示時は、フォーカスセットしない
                subNodeSelect(e.Node)
            Else
                '群番号と一致するツリーの方にフォーカスをセット(18群以前はA、19群以降はB)
                If uscShnCd.Prp_uscGunValue < 19 Then
                    ' Focus must move before setTreeFieldSelect runs, because that method picks
                    ' the tree from Me.ActiveControl and otherwise clears both selections.
                    trvShnGnA.Focus()
                Else
                    trvShnGnB.Focus()
                End If

                '食品群検索前にTreeViewのノードを選択
                setTreeFieldSelect(uscShnCd.Prp_uscGunValue)
            End If

            ' Set on every pass, so after the first selection later AfterSelect events all take
            ' the focus branch.
            pro_blnFirst = True
        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As System.Exception
            Dim objTransfer As New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            objTransfer.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Handles tree navigation itself: Enter jumps to the management-code box, and Up/Down load the
    ''' neighbouring group at once instead of waiting for a click.
    ''' </summary>
    Private Sub trvTkt_KeyboardPush(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvShnGnA.KeyDown, trvShnGnB.KeyDown
        Try
            ' Enter leaves the tree and does not reload the list.
            If e.KeyCode = Keys.Enter Then
                uscKanriCd.Focus()
            Else
                Select Case e.KeyCode
                    Case Keys.Up, Keys.Down
                        '上下キーの処理だけ通す
                    Case Else
                        ' Any other key leaves the Try, so the TreeView treats it normally and
                        ' nothing is reloaded.
                        Exit Try
                End Select

                Dim shGunSelect As Integer          'セレクト番号
                Dim shnGunCnt As Integer            '群数
                Dim shnGunTag As Integer            '群番号

                ' The two branches are identical apart from the tree; the active control's name
                ' picks which tree's nodes are stepped through.
                If Me.ActiveControl.Name = "trvShnGnA" Then
                    ' With no selection, Down starts from -1 and Up from 1, so both land on index
                    ' 0: Down gives -1 + 1 and Up gives 1 - 1.
                    If IsNothing(trvShnGnA.SelectedNode) Then
                        'セレクトなし
                        shGunSelect = If(e.KeyCode = Keys.Down, -1, 1)
                    Else
                        shGunSelect = Integer.Parse(trvShnGnA.SelectedNode.Index)
                    End If

                    ' The step stays 0 at either end, so Up on index 0 or Down on the last node
                    ' reloads the same group instead of stepping outside the list.
                    If e.KeyCode = Keys.Up Then
                        If shGunSelect > 0 Then
                            shnGunCnt = -1
                        End If
                    ElseIf e.KeyCode = Keys.Down Then
                        If shGunSelect < trvShnGnA.Nodes.Count - 1 Then
                            shnGunCnt = 1
                        End If
                    End If

                    ' The node Tag holds the group code string set in subSetShnGn, so the next
                    ' node's group number comes from the Tag, not from the node text.
                    shnGunTag = trvShnGnA.Nodes(shGunSelect + shnGunCnt).Tag

                ElseIf Me.ActiveControl.Name = "trvShnGnB" Then
                    If IsNothing(trvShnGnB.SelectedNode) Then
                        'セレクトなし
                        shGunSelect = If(e.KeyCode = Keys.Down, -1, 1)
                    Else
                        shGunSelect = Integer.Parse(trvShnGnB.SelectedNode.Index)
                    End If

                    If e.KeyCode = Keys.Up Then
                        If shGunSelect > 0 Then
                            shnGunCnt = -1
                        End If
                    ElseIf e.KeyCode = Keys.Down Then
                        If shGunSelect < trvShnGnB.Nodes.Count - 1 Then
                            shnGunCnt = 1
                        End If
                    End If

                    shnGunTag = trvShnGnB.Nodes(shGunSelect + shnGunCnt).Tag
                End If

                ' The code is reset to 0 so the new group is listed in full and is not narrowed by
                ' an earlier code.
                uscShnCd.Prp_uscGunValue = shnGunTag
                uscShnCd.Prp_uscCodeValue = 0

                If priSearchKbn = True Then
                    subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "")
                Else
                    subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", "", chkUseFlg.Prp_Checked)
                End If

                ' Selection is set after the read, so the highlighted node matches the group now
                ' shown; Handled reports the key as done because the handler has already moved the
                ' selection.
                setTreeFieldSelect(shnGunTag)
                e.Handled = True

            End If

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As System.Exception
            Dim objTransfer As New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            objTransfer.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Reads the group number from the clicked node's text and loads that group. HitTest is needed
    ''' because the click event reports only coordinates.
    ''' </summary>
    Private Sub trvShn_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvShnGnA.NodeMouseClick, trvShnGnB.NodeMouseClick
        Try

            Dim strGun As String
            Dim strTreeName As String    'ツリー名

            Dim tv As TreeView = CType(sender, TreeView)

            'ツリー名を取得
            strTreeName = CType(sender, TreeView).Name()

            'マウスで指定された位置(x,y)にあるノード(食品名)を得る
            Dim ht As TreeViewHitTestInfo = tv.HitTest(New Point(e.X, e.Y))

            '食品群取得
            strGun = ht.Node.Text.Substring(0, If((strTreeName = "trvShnGnA"), 2, 3))

            ' The prefix widths match the padding in subSetShnGn: group 5 is stored as " 5:name"
            ' and gives " 5", and group 19 in tree B is " 19:name" and gives " 19"; Trim then
            ' Parse yields 5 or 19.
            uscShnCd.Prp_uscGunValue = Integer.Parse(strGun.Trim)  '食品群指定
            uscShnCd.Prp_uscCodeValue = 0

            If priSearchKbn = True Then
                subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "")
            Else
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", "", chkUseFlg.Prp_Checked)
            End If

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As System.Exception
            Dim objTransfer As New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            objTransfer.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    '2013/5/25 追加
    Private Sub chkUseFlg_evtCheckedChanged() Handles chkUseFlg.evtCheckedChanged
        ' The favorites filter is reapplied together with the current name text; the management
        ' code is not passed, so the name filter takes effect.
        If priSearchKbn = True Then
            subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, uscName.Prp_Text)
        Else
            subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", uscName.Prp_Text, chkUseFlg.Prp_Checked)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the group value changes; the code resets to 0 before the read so the old code does
    ''' not filter the new group, and the grid then scrolls back to the first row.
    ''' </summary>
    Private Sub subShnGunChange(ByVal sender As Object, ByVal e As System.EventArgs)
        '食品コードをユーザー指定からリセット
        uscShnCd.Prp_uscCodeValue = 0
        '食品(-枝番)を再セット
        subRead_event(sender, e)

        ' Scrolls to the top because the new row set may be shorter than the old scroll position.
        spdList.subSetTopRow(0)
    End Sub

    ''' <summary>
    ''' Picks the filter from whichever control has focus, because the name box, the management-code
    ''' box and the group box all raise this same handler.
    ''' </summary>
    Private Sub subRead_event(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strActiveControlName As String
        If priSearchKbn = True Then
            ' In component mode only the name box gives a text search; any other control triggers
            ' a group/code search after the tree highlight has been synced.
            strActiveControlName = Me.ActiveControl.Name
            If strActiveControlName = "uscName" Then
                '呼び名のサーチ
                subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, uscName.Prp_Text)
            Else
                setTreeFieldSelect(uscShnCd.Prp_uscGunValue)
                '食品成分セットをサーチ
                subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "")
            End If
        Else
            ' Only one text filter is sent at a time: the management code when its box is focused,
            ' otherwise the name; subRead also gives the management code priority when both are
            ' set.
            strActiveControlName = Me.ActiveControl.Name
            If strActiveControlName = "uscKanriCd" Then
                '管理コードのサーチ
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, uscKanriCd.Prp_Text, "", chkUseFlg.Prp_Checked)
            ElseIf strActiveControlName = "uscName" Then
                '呼び名のサーチ
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", uscName.Prp_Text, chkUseFlg.Prp_Checked)
            Else
                ' With neither text box focused (for example the group box), the tree highlight is
                ' synced to the group and the list is read by group and code alone.
                setTreeFieldSelect(uscShnCd.Prp_uscGunValue)
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", "", chkUseFlg.Prp_Checked)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in the code box reruns the search with the typed group and code, then makes row 0
    ''' active so the keyboard can move on to the results.
    ''' </summary>
    Private Sub subShnCode_event(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        '食品コードKeyDown
        If e.KeyCode = Keys.Enter Then
            If priSearchKbn = True Then
                '食品成分セットをサーチ
                subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "")
            Else
                'データグリッドに表示
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", "", chkUseFlg.Prp_Checked)
            End If
            spdList.subSetActiveRow(0)
        End If
    End Sub


    ''' <summary>
    ''' A cell click is a selection: the hidden key column is split back into group, code and
    ''' branch, and these go with the name into pro_srtPrmkey before subOvrFormClose is called.
    ''' </summary>
    Private Sub spdList_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        Try
            Dim aryRowData() As String
            Dim strYobina As String

            pro_srtPrmkey.selected = True

            ' Column 0 holds "group<Tab>code<Tab>branch" as written by subRead, so the split
            ' yields exactly three parts for index 0 to 2.
            aryRowData = Me.spdList.fncGetText(prm_intRow, 0, True).Split(vbTab)   '隠し項目
            ' strYobina takes the text of the yobina column.
            strYobina = Me.spdList.fncGetText(prm_intRow, e_col_no.yobina, True)
            ' Order of select_inf: group, code, branch, name.
            pro_srtPrmkey.select_inf = New String() {aryRowData(0), aryRowData(1), aryRowData(2), strYobina}

            ' pro_srtPrmkey.selected is set to True before this call, so the selection is already
            ' recorded when the form closes.
            subOvrFormClose()
        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As System.Exception
            Dim objTransfer As New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            objTransfer.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Leaving either tree clears both selections, so clicking the same group again is a change and
    ''' raises AfterSelect again.
    ''' </summary>
    Private Sub trvShn_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvShnGnB.LostFocus, trvShnGnA.LostFocus
        Try
            trvShnGnA.SelectedNode = Nothing
            trvShnGnB.SelectedNode = Nothing
        Catch ex As System.Exception
        End Try
    End Sub

    ''' --- Overrideイベント区間 -----------------------------------------

    Protected Overrides Sub subOvrInitBefore()
        Try
            ' subInit builds the trees and grid and loads startup values; ThrowException from it
            ' gets this method added to its route and is rethrown.
            Call subInit()
            '表示列 2013/2/26
            uscKanriCd.Visible = True

        Catch ex As ComCalLib.clsShard.ThrowException
            ' Same pattern as the other override hooks: a ThrowException gets this method added to
            ' its route and is rethrown, and any other exception is wrapped in a new
            ' ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '=========================================================================================
    '
    ' 機能     : 初期表示処理
    '
    ' 返り値   : なし
    ' 機能     : 初期表示処理
    ' 備考     : 
    '
    '  改訂履歴  2010.06.07
    '
    '=========================================================================================
    '
    Private Sub subInit()
        '変数宣言
        Dim cmCom As New ComCalLib.clsCommon
        Dim dbL As New ComCalLib.clsDbMain
        Dim strCmd As String
        Dim intColmCnt As Integer
        Dim backColor As New Color
        Try

            strCmd = ""
            ' The grid is first prepared with 20 rows; subRead later resizes it to the fetched row
            ' count.
            intColmCnt = 20
            ''画面コントロール初期化
            Call subInitCtrl()
            ' The trees are filled here, before the grid columns are set, so pri_SelectNodes is
            ' ready for any later group sync.
            Call subSetShnGn()

            ''データグリッドビュー初期設定
            Call spdList.subSetInit(clsEnum.e_spd_op_mode.row_single_row, _
                                    True, 0, True, False, -1, -1, -1, -1, 20, True, True, True, backColor, _
                                    False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)

            '表列設定
            '隠し項目 食品群＋食品コード
            Call spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 85, True, False, backColor, _
                                        clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, Nothing, "", _
                                        False, 0, False, backColor, 100, False, False, ImeMode.On)

            ' These five column adds define indexes 0 to 4 in order; inserting or moving one
            ' changes what e_col_no points to.
            Call spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品ｺｰﾄﾞ", 85, True, True, backColor, _
                                        clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, Nothing, "", _
                                        False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            Call spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "管理ｺｰﾄﾞ", 75, True, True, backColor, _
                                       clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, Nothing, "", _
                                        False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            '呼び名(11)
            Call spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "呼び名", 230, True, True, backColor, _
                                       clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, Nothing, "", _
                                        False, 11, False, Color.Black, 100, False, False, ImeMode.On)
            '規格(11) 
            Call spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "規格", 153, True, True, backColor, _
                                        clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, Nothing, "", _
                                        True, 11, False, Color.Black, 100, False, False, ImeMode.On)

            ' Only the name and spec columns are made resizable, by their enum indexes.
            spdList.subSetColResizeble(e_col_no.yobina, True) '呼び名列幅
            spdList.subSetColResizeble(e_col_no.kikaku, True) '規格幅   

            ' Sizes the list to intColmCnt rows over columns 0 to Prp_ColCnt - 1.
            Call spdList.subSetListDataInit(intColmCnt, -1, 0, 0, spdList.Prp_ColCnt - 1)

            '食品群コード初期表示
            uscShnCd.Prp_uscGunValue = If(pro_srtPrmkey.shnGun = 0, priIniShnGun, pro_srtPrmkey.shnGun)             '食品群
            ' Both values hinge on the caller's group: group 0 means no preset, so group 1 and
            ' code 0 are used; any other group brings the caller's code with it.
            uscShnCd.Prp_uscCodeValue = If(pro_srtPrmkey.shnGun = 0, priIniShnCode, pro_srtPrmkey.shnCode)          '食品コード

            ' The incoming preset is reset to group 1, code 0 and no branch once consumed;
            ' subButtonNew_Click refills these fields before opening the edit form.
            pro_srtPrmkey.shnGun = 1
            pro_srtPrmkey.shnCode = 0
            pro_srtPrmkey.shnEda = ""

            '新規作成ボタン用処理
            If (Not pro_srtPrmkey.prm_ary_key Is Nothing) Then
                ' The new button is hidden only when the first key element equals show_off;
                ' without prm_ary_key it keeps its designer visibility.
                btbButtonNew.Visible() = If(pro_srtPrmkey.prm_ary_key(0) = clsEnum.e_shn_newButton_kind.show_off, False, True)
            End If

            spdList.subSetExecFlg(False)

            ' Initialization counts as the first selection, so later AfterSelect events go to the
            ' focus branch.
            pro_blnFirst = True

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Base-class read hook; it reads by group, code, name text and the favorites flag, with no
    ''' management-code filter.
    ''' </summary>
    Protected Overrides Sub subOvrRead()
        Try
            'データグリッドに表示
            subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", uscName.Prp_Text, chkUseFlg.Prp_Checked)
        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the two search boxes and the count label before any data is loaded.
    ''' </summary>
    Protected Sub subInitCtrl()
        uscName.Prp_Text = ""    '名前部品クリア
        uscKanriCd.Prp_Text = "" '管理コード部品クリア
        '個数クリア
        lblCnt.Text = ""
    End Sub

    ' ''' <summary>
    ' ''' 食品群設定サブルーチン
    ' ''' </summary>
    ' ''' <remarks></remarks>
    Protected Sub subSetShnGn()
        ' Rebuilds both group trees from fncOvrGetGunDt: groups below 19 go into trvShnGnA, padded
        ' to width 2, and the rest into trvShnGnB, padded to width 3, each node tagged with its
        ' group code.
        Dim dt As DataTable
        Dim rowCnt1 As Integer
        Dim rowCnt2 As Integer
        Dim gunCd As String
        Dim shn_gunMei As String
        Dim gunNo As String
        Dim i As Integer

        Try
            ' Both trees are cleared first, so a rebuild after the edit form does not duplicate
            ' nodes.
            trvShnGnA.Nodes.Clear()
            trvShnGnB.Nodes.Clear()

            ''食品群名のリストを取得
            dt = fncOvrGetGunDt()

            Try

                rowCnt1 = -1
                rowCnt2 = -1
                gunNo = ""
                gunCd = ""
                shn_gunMei = ""

                ' rowCnt1 and rowCnt2 start at -1 and track the index of the node just added to
                ' each tree.
                For i = 0 To dt.Rows.Count - 1
                    gunCd = dt.Rows(i)("食品群").ToString
                    shn_gunMei = dt.Rows(i)("食品群名").ToString

                    ' The split at 19 is the same one trvTkt_AfterSelect uses to choose which tree
                    ' to focus.
                    If CInt(gunCd) < 19 Then
                        rowCnt1 = rowCnt1 + 1

                        ' Padding sets the prefix width that trvShn_NodeMouseClick cuts back out
                        ' of the node text.
                        trvShnGnA.Nodes.Add(gunCd.PadLeft(2, " ") + ":" + shn_gunMei)
                        trvShnGnA.Nodes(rowCnt1).Tag = gunCd
                        ' Overwrites any earlier node stored for the same group number, so the
                        ' last row for a group wins.
                        pri_SelectNodes(CInt(gunCd)) = trvShnGnA.Nodes(rowCnt1)
                    Else
                        rowCnt2 = rowCnt2 + 1

                        trvShnGnB.Nodes.Add(gunCd.PadLeft(3, " ") + ":" + shn_gunMei)
                        trvShnGnB.Nodes(rowCnt2).Tag = gunCd
                        pri_SelectNodes(CInt(gunCd)) = trvShnGnB.Nodes(rowCnt2)
                    End If

                Next
            Finally
                ' The table is disposed even when a row fails to convert.
                If Not dt Is Nothing Then
                    dt.Dispose()
                End If
            End Try

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a filter string from the arguments, fetches the m_shnMst3 data through clsDbMain, and
    ''' fills one grid row per result; the group/code filter is used only when both text filters are
    ''' blank.
    ''' </summary>
    Protected Overridable Sub subRead(ByVal intShnGun As Integer, _
                                      ByVal intShnCode As Integer, _
                                      ByVal strKanriCode As String, _
                                      ByVal strYobina As String, _
                                      ByVal bolOkiniiri As Boolean)

        Dim cmCom As New ComCalLib.clsCommon
        Dim dbL As New ComCalLib.clsDbMain
        Dim dt1 As DataTable
        Dim strCmd As String
        Dim shn_Cd As String
        Dim i As Integer

        Try
            '初期化
            strCmd = ""
            shn_Cd = ""

            ''画面の調理方法リストから選択された食品群情報を取り出し、キーを設定する
            ' 食品群指定時
            strCmd = ""

            ' The management code is a prefix match: "A1" gives "M_食品.管理コード LIKE 'A1%'".
            ' Half-width % and _ in the input become full-width ％ and ＿, so they are not read as
            ' LIKE wildcards.
            If strKanriCode.Trim <> "" Then
                strCmd &= (If(strCmd.Length > 0, " AND ", "")) + "M_食品.管理コード LIKE '" + _
                    dbL.fncStzSql(strKanriCode.Trim).Replace("%", "％").Replace("_", "＿") + "%'"  '2012/09/30 バグID54対応
            ElseIf strYobina.Trim <> "" Then
                ' The name is a contains match against the name plus a trailing space, for example
                ' '%abc%'.
                strCmd &= (If(strCmd.Length > 0, " AND ", "")) + "M_食品.呼び名 + ' ' LIKE '%" + _
                    dbL.fncStzSql(strYobina.Trim).Replace("%", "％").Replace("_", "＿") + "%' "    '2012/09/30 バグID54対応
            Else
                ' Values of 0 or less add no clause: group 3 with code 0 gives "M_食品.食品群= 3 ", and
                ' with code 12 " AND M_食品.食品コード= 12" is appended.
                If intShnGun > 0 Then
                    strCmd &= (If(strCmd.Length > 0, " AND ", "")) + "M_食品.食品群= " + intShnGun.ToString + " "
                End If

                '食品コード
                If intShnCode > 0 Then
                    strCmd &= (If(strCmd.Length > 0, " AND ", "")) + "M_食品.食品コード= " + intShnCode.ToString + ""
                End If

            End If

            'お気に入りのみ
            If bolOkiniiri = True Then
                ' Added on top of whichever filter was chosen, joined with " AND " when the string
                ' is not empty.
                strCmd &= (If(strCmd.Length > 0, " AND ", "")) + _
                    "M_食品.お気に入りフラグ= " + If(bolOkiniiri = True, "1", "0") + ""
            End If

            ' An empty strCmd is passed when every filter is blank or 0 and favorites is off.
            dt1 = dbL.fncGetTblData(clsEnum.e_data_kind.m_shnMst3, "", strCmd, "", "", "", clsEnum.e_db_kind.none)

            Try
                ' The grid is resized to the exact result count before filling, so rows from an
                ' earlier, larger result do not remain.
                Call spdList.subSetListDataInit(dt1.Rows.Count, -1, 0, 0, spdList.Prp_ColCnt - 1)

                '件数
                Me.lblCnt.Text = "登録件数： " + dt1.Rows.Count.ToString + "件"

                Dim BefKey As String = ""

                For i = 0 To dt1.Rows.Count - 1
                    Dim row As DataRow = dt1.Rows(i)
                    ' The hidden key joins group, code and branch with tabs; spdList_evtCellClick
                    ' depends on this exact layout.
                    Call spdList.subSetText(i, e_col_no.key, row("食品群") & vbTab & _
                                                             row("食品コード") & vbTab & _
                                                             row("食品枝番"))

                    ' Group and code are right-aligned to width 3: group 1, code 23 gives "  1-
                    ' 23".
                    shn_Cd = String.Format("{0,3}", row("食品群")) + "-"
                    shn_Cd = shn_Cd + String.Format("{0, 3}", row("食品コード"))
                    ' Branch "_" adds two spaces, the same length as "-A" for a one-character
                    ' branch; otherwise "-branch" is appended, giving "  1- 23-A".
                    If row("食品枝番") = "_" Then
                        shn_Cd = shn_Cd + "  "
                    Else
                        shn_Cd = shn_Cd & ("-" & row("食品枝番"))
                    End If

                    Call spdList.subSetText(i, e_col_no.shn_cd, shn_Cd)                        '食品コード
                    Call spdList.subSetText(i, e_col_no.kanri_cd, row("管理コード"))       '管理コード
                    Call spdList.subSetText(i, e_col_no.yobina, CStr(row("呼び名")))  '呼び名　
                    Call spdList.subSetText(i, e_col_no.kikaku, CStr(row("規格")))        '規格

                Next
            Finally
                If Not dt1 Is Nothing Then
                    dt1.Dispose()
                End If
            End Try

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' Runs after every read, success or failure, so the grid's exec flag is always reset.
            spdList.subSetExecFlg(False)
        End Try

    End Sub

    '================================================================================
    '機能     : 呼び名で検索
    '
    '引数     : IN  intShnGun 食品群調理方法ID
    '           IN  intShnCode 食品コード
    '           IN  strShnName 呼び名
    '返り値   : なし
    '機能     : 呼び名で検索
    '
    '備考     :
    '================================================================================
    Protected Sub subShnSeiSearch(ByVal intShnGun As Integer, ByVal intShnCode As Integer, ByVal strShnName As String)

    End Sub

    ''' <summary>
    ''' Loads the group stored in a node's Tag; since subSetShnGn stores only the group code,
    ''' element 0 of the split is the whole tag.
    ''' </summary>
    Private Sub subNodeSelect(ByVal prm_node As TreeNode)
        Dim shokuhinArray() As String

        ' Nodes without a Tag are ignored; the code resets to 0 so the whole group is listed.
        If Not IsNothing(prm_node.Tag) Then
            shokuhinArray = prm_node.Tag.ToString.Split(vbTab)

            uscShnCd.Prp_uscGunValue = shokuhinArray(0)
            uscShnCd.Prp_uscCodeValue = 0

            If priSearchKbn = True Then
                subShnSeiSearch(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "")
            Else
                subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", "", chkUseFlg.Prp_Checked)
            End If
        End If
    End Sub
    '================================================================================
    '機能     : データテーブル（食品群）を変数に格納処理
    '           （Ovverideをするためにメソッドを作った）
    '引数     : なし
    '機能     : 食品群名の読込
    '備考     :
    '
    'MO134　食品群検索で選択すると個別食品のフォーカスがはずれる
    '       対応漏れ
    '========================================2016.06.09============================
    Protected Overridable Function fncOvrGetGunDt() As DataTable

        ' Returns the group list for subSetShnGn, which reads its 食品群 and 食品群名 columns; subclasses
        ' can override this to supply a different group set.
        Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokuhingun2, "食品群", "", "M_食品", "", "", clsEnum.e_db_kind.none)

    End Function
    '================================================================================
    '機能     : 食品群がクリックされた時のフォーカス処理
    '
    '引数     : 食品群
    '機能     : 食品群がクリックされた時のフォーカス処理
    '備考     :
    '================================================================================
    Private Sub setTreeFieldSelect(ByVal intGunValue As Integer)
        ' Highlights the node for the given group in whichever tree has focus; with neither tree
        ' focused, both selections are cleared.
        Try
            'Aにフォーカスセット
            If Me.ActiveControl.Name = "trvShnGnA" Then
                trvShnGnA.SelectedNode = pri_SelectNodes(intGunValue)
                trvShnGnA.Focus()
                'Bにフォーカスセット
            ElseIf Me.ActiveControl.Name = "trvShnGnB" Then
                trvShnGnB.SelectedNode = pri_SelectNodes(intGunValue)
                trvShnGnB.Focus()
                'どちらでもない時に選択を外す
            Else
                ' Clearing keeps a stale highlight from staying after focus moves to the text or
                ' code boxes.
                trvShnGnA.SelectedNode = Nothing
                trvShnGnB.SelectedNode = Nothing
            End If

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


    '================================================================================
    '機能     : 新規作成イベント
    '
    '引数     : なし
    '機能     : 新規作成
    '備考     :============================================================================
    Protected Overridable Sub subButtonNew_Click()
        ' Opens frmEditShn preset to the current group and code, then rebuilds the trees and
        ' rereads the grid so changes made there are listed.
        Try
            Dim justDisp As Boolean = False

            ' These fields carry the preset into the edit form; subInit resets them to group 1,
            ' code 0 after reading them.
            pro_srtPrmkey.shnGun = uscShnCd.Prp_uscGunValue        '食品群
            pro_srtPrmkey.shnCode = uscShnCd.Prp_uscCodeValue      '食品コード

            ' The trees and list are refreshed after this call.
            Call pro_clsCom.subShowNextForm(Me, "frmEditShn", pro_srtPrmkey, justDisp, True, True, True)

            ' The trees are rebuilt as well as the grid, so pri_SelectNodes and the node list
            ' match the data after editing.
            Call subSetShnGn()
            subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", uscName.Prp_Text, chkUseFlg.Prp_Checked)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw 'サーバーでThrowExceptionを受信するために、外部へスロー
        Catch ex As System.Exception
            Throw New ComCalLib.clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 食品成分(true)or食品(false)の動作を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("食品成分(true)or食品(false)の動作を設定します。"), _
    ComponentModel.DefaultValue(False)> _
    Public Property Prp_SearchKbn() As Boolean

        Get
            ' The getter returns the backing field; the setter also writes priSearchKbn, which the
            ' handlers actually read.
            Return _Prp_SearchKbn
        End Get
        Set(ByVal value As Boolean)
            priSearchKbn = value
            _Prp_SearchKbn = value
        End Set
    End Property
    ''' <summary>
    ''' Backing store for Prp_SearchKbn; it always holds the same value as priSearchKbn because the
    ''' setter writes both.
    ''' </summary>
    Dim _Prp_SearchKbn As Boolean
End Class
