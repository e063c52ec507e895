' Sets up an editing form built on frmBaseEditOrgTl, with a search box, a list grid and a unit
' grid. The constructor seeds counters, sort columns and an empty key table, builds the controls,
' then puts the screen in search mode. subOvrInitMenu registers the commands the parent form
' exposes and places them in the menus and toolbar. The grid click handler acts only in edit mode:
' header clicks sort, and a click in column 28 opens the unit list. ThrowException errors get the
' current method added to their path, and other exceptions are wrapped or shown.
Imports System.IO
Imports System.Data.SqlServerCe

Partial Public Class frmBaseEditRyoMstCnv

    Inherits ComCalLib.frmBaseEditOrgTl

    Protected WithEvents grpSerch As System.Windows.Forms.GroupBox
    Protected WithEvents uscRyoName As ComCalLib.uscComText
    Protected WithEvents uscRyoKana As ComCalLib.uscComText
    Protected WithEvents UscComText1 As ComCalLib.uscComText
    Protected WithEvents UscComText2 As ComCalLib.uscComText
    Protected WithEvents uscRyoNmKana As ComCalLib.uscComText

#Region "定数"

    '表示数
    Private Const pro_conDisp_Max As Decimal = 999999999999.99D
#End Region

#Region "変数"

#End Region

#Region "クラスを定義する"
#End Region

#Region "イベントを定義する"

#End Region

#Region "Windows フォーム デザイナで必要です。"

    'この呼び出しは、Windows フォーム デザイナで必要です。
    Public Sub New()
        ' These fields get their start values before InitializeComponent, so they are already set
        ' before any designer code runs.
        Me.pri_strGmnNm = "料理マスタ食品変換"
        pri_intSortBaseColAry = {0, 1, 4, 5, 6}
        pri_TagItemNum_Ryori = 3
        pri_TagItemNum_Shn = 3
        pri_ryo_reno = Nothing
        pri_ryo_now_cnt = 0
        pri_ryo_ttl_cnt = 0
        ' Each new form starts with its own empty key table, so no entries carry over from another
        ' instance.
        pri_key_to_meicnt = New Hashtable
        pri_del_chk = True
        pri_hiden_row_count = 0
        pri_sort_asc = False
        ' InitializeComponent() 呼び出しは必須です。
        InitializeComponent()
        ''ヘッダー内容
        Me.pro_GmnPtn = clsEnum.e_gmn_ptn.serch
        Me.lblSerch.Text = ""
        Me.uscSerchText.Prp_Text = ""
    End Sub

#End Region
#Region "コマンドボタンのメニュー"

    ''' <summary>
    ''' Commands are first registered with subAddMenuDic along with their caption, menu group and
    ''' kind, and are then placed with subAddToolMenu or subAddMenu.
    ''' </summary>
    Protected Overrides Sub subOvrInitMenu()
        Try
            '--------------------------------------------------
            '画面の機能を追加する（親フォームで使用可能とするもの）
            '--------------------------------------------------
            Call Me.subAddMenuDic(pro_menu_id.e_stat_exec, "変換(&S)   Ctrl+S", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_henkan, False)
            Call Me.subAddMenuDic(pro_menu_id.e_copy, "コピー(&C)  Ctrl+C", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any, False)
            Call Me.subAddMenuDic(pro_menu_id.e_paste, "貼付(&V)     Ctrl+V", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any, False)
            Call Me.subAddMenuDic(pro_menu_id.e_clr, "クリア", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any, False)
            Call Me.subAddMenuDic(pro_menu_id.e_read_shnRenkei, "食品読込", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any, False)

            'ツールバーを出したいもの
            Call Me.subAddToolMenu(pro_menu_id.e_stat_exec, clsEnum.e_tool_kind.tool, True, "", "", False, My.Resources.shnconv, False)

            'セパレーター
            Call Me.subAddToolMenu(pro_menu_id.e_next_sep, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)

            Call Me.subAddMenu(pro_menu_id.e_change_mei, "料理名かな 表示切替", clsEnum.e_menu_kbn.tool, clsEnum.e_tool_menu_kind.tool_any)
            ' These empty-caption entries reuse ids already registered by subAddMenuDic above.
            Call Me.subAddMenu(pro_menu_id.e_copy, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)
            Call Me.subAddMenu(pro_menu_id.e_paste, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)
            Call Me.subAddMenu(pro_menu_id.e_clr, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)
            Call Me.subAddMenu(pro_menu_id.e_non, "-", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any)
            Call Me.subAddMenu(pro_menu_id.e_read_shnRenkei, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)
        Catch ex As clsShard.ThrowException
            ' Adds this method's type and name to the exception's path and rethrows the same
            ' exception, so the chain of callers builds up as it propagates.
            Call ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            ' Any other exception is wrapped in ThrowException with this method as its origin and
            ' an empty remark, so callers handle a single exception type.
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region
#Region "イベント"
    Private Sub spdList_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        Dim aryPoint2 As Point
        Try
            ' The Finally block still runs on this early exit and clears the exec flag.
            If Me.pro_GmnPtn <> clsEnum.e_gmn_ptn.edit Then
                Exit Sub
            End If
            ' The exec flag stays raised for the rest of the handler and is cleared in Finally,
            ' including after an error.
            spdList.subSetExecFlg(True)
            If Me.spdTani.Visible = True Then
                Me.spdTani.Visible = False
            End If
            ' Row -1 is the header row; header clicks sort only while the grid has at least one
            ' row.
            If Me.spdList.Prp_RowCnt > 0 And prm_intRow = -1 Then
                Select Case prm_intCol
                    Case 23
                        ' Column 23 passes 24 as the second argument, while every other sortable
                        ' header passes -1.
                        Call subSort(prm_intCol, 24)
                    Case 19, 20, 21, 22, 25, 26
                        Dim leftcolnm As Integer
                        leftcolnm = prm_intCol
                        Select Case prm_intCol
                            ' Headers 20 and 21 sort by columns 15 and 16 instead; for example, a
                            ' click on header 21 calls subSort(16, -1), while header 25 sorts by
                            ' itself.
                            Case 20
                                leftcolnm = 15
                            Case 21
                                leftcolnm = 16
                        End Select
                        Call subSort(leftcolnm, -1)
                End Select
            Else
                Dim intCol As Integer = prm_intCol
                Select Case intCol
                    Case 28
                        ' The unit list opens only when column 14 of the clicked row reads 0, and
                        ' it is anchored at the list grid's own position.
                        If spdList.fncGetValue(prm_intRow, 14, True) = 0 Then
                            aryPoint2 = New Point(spdList.Location.X, spdList.Location.Y)
                            Call subCellClickTani(prm_intRow, prm_intCol, aryPoint2, True, 0)
                        End If
                End Select
            End If
        Catch ex As clsShard.ThrowException
            ' Errors are shown to the user here instead of being rethrown, so handling of the
            ' click ends at this point.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch exx As Exception
            Dim newSystemEx As New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            newSystemEx.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.pro_strGmnNm, exx.Message, MessageBoxIcon.Error, "なし")
        Finally
            spdList.subSetExecFlg(False)
            ' Resets the cursor to the default on every exit, including the early exit and error
            ' paths.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
