' Base edit form that derived screens extend by overriding empty hook methods for reading,
' selecting, saving, creating, deleting, row editing and menu handling. Menu picks, the Read,
' Update and Select buttons, and Ctrl+S each enter through a handler here, which calls a *Main
' method. That method runs checks and confirmations, calls the overridable hook, then clears the
' dirty flags and reapplies the screen pattern. Shared state is the dirty flags, the exec flag
' that marks work in progress, the menu definition table filled at first init, and the
' status-table lock state. On SQL Server the lock is taken after a read and released on select or
' close.
Imports System.Reflection
Imports System.ComponentModel


Public Class frmBaseEditOrg
    Inherits frmBaseOrg

#Region " 列挙体 "
    ''' <summary>
    ''' メニューID
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum pro_menu_id As Integer
        '-- ファイル関連
        ttl_file = 100      'ファイル
        f_new = 110         '新規作成
        f_read = 120        '読み込み
        f_sel = 130         '選択
        f_save = 140        '保存
        f_save_menu = 141   '登録
        f_save_over = 142   '上書き登録
        f_save_sitei = 143  '登録場所指定
        f_change = 151      '変更
        f_del = 160         '削除
        f_read2 = 170       '献立読込
        f_recycle = 180     '献立再利用
        f_recycle2 = 181    '献立再利用
        ''' <summary>
        ''' Alias with value 140, so a save-result pick arrives with the same ID as f_save.
        ''' </summary>
        f_result = f_save   '登録（結果の保存）
        e_stat_exec = 150   '変換
        e_prj_open = f_read '読込
        e_prj_save = f_save '登録
        ''' <summary>
        ''' Alias of f_exit (189); declared before f_exit but takes its value.
        ''' </summary>
        e_end_proc = f_exit '終了
        f_exit = 189        '終了
        f_sep = 199         'セパレータId
        '-- 編集関連
        ttl_edit = 200      '編集
        e_line_ins = 210    '行挿入
        e_line_del = 211    '行削除
        e_line_clr = 212    '行クリア
        e_shn_add = 220     '食品追加
        e_shn_del = 221     '食品削除
        e_ryo_del = 222     '料理削除
        e_ins = 240         '挿入
        e_del = 241         '削除
        e_clr = 242         'クリア
        e_copy = 243        'コピー
        e_cut = 244         '切り取り
        e_paste = 245       '貼り付け
        e_undo = 260        '元に戻す
        e_redo = 261        'やり直し
        ''' <summary>
        ''' Alias of e_undo (260); e_clear and e_delete below likewise share the values of the
        ''' row-clear and row-delete items.
        ''' </summary>
        exec_torikeshi = e_undo '元に戻す
        e_clear = e_line_clr    '行クリア
        e_delete = e_line_del   '行削除
        e_change_mei = 262  '料理名かな表示切替
        e_non = 297         'セパレータ（なし）
        e_next_sep = 298    'セパレータId
        e_sep = 299         'セパレータId
        '-- 読込関連
        ttl_read = 300      '読込
        e_read_shnRenkei = 310 '食品読込
        '-- ツール関連
        ttl_tool = 400      'ツール
        t_mst_menu = 401    'マスタ参照
        t_to_ryomst = 410   '料理マスタ
        t_to_shnmst = 420   '食品マスタ
        t_hitori_cnv = 430  '一人分量変換
        t_hannei = 440      '反映
        t_sum = 450         '集計
        t_kaijo = 451       '集計解除
        t_marume = 452      '発注丸め
        t_time_disp = 460   '時間表示
        t_time_disp_all = 461    '時間表示
        t_time_disp_sisetu = 462 '時間表示（施設）
        t_time_disp_sel = 463 '時間表示
        t_kon_copy = 470    '献立複写
        t_kon_tenkai = 471  '献立展開
        t_ryo_conv = 472    '料理変換
        t_shn_conv = 473    '食品変換
        t_irekae = 474      '入替
        t_irekae_kaijo = 475 '入替解除
        t_tyo_disp = 476    '著作権表示
        t_tyo_disp_ryo = 477    '著作権表示（料理）
        t_tyo_disp_tkt = 478    '著作権表示（テキスト）
        t_tyo_kaijo = 479    '著作権表示解除
        t_back = 480        'もとに戻す
        t_eiyoka = 481      '栄養価表示
        t_kon_detail = 482  '献立栄養価詳細
        t_ryo_ssu = 483  '料理出数
        t_ver_info = 489    'バージョン情報
        t_sep = 499         'セパレータId
        '-- 印刷関連
        ttl_print = 500     '印刷
        p_print_menu = 501  '印刷
        p_print_pfc = 510   'PFCグラフ
        p_print_shoks = 520   '食品構成
        p_print_oth = 530   'その他
        p_sep = 599         'セパレータId
    End Enum
#End Region

#Region " 構造体 "
    ''' <summary>
    ''' メニュー定義構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtMenu
        ''' <summary>メニューID</summary>
        Dim menu_id As pro_menu_id
        ''' <summary>メニュー名称</summary>
        Dim menu_name As String
        ''' <summary>メニュー区分</summary>
        Dim menu_kbn As e_menu_kbn
        ''' <summary>操作区分</summary>
        Dim tool_menu_kind As e_tool_menu_kind
        ''' <summary>
        ''' 構造体設定
        ''' </summary>
        ''' <param name="prm_menu_name">メニュー名称</param>
        ''' <param name="prm_menu_kbn">メニュー区分</param>
        ''' <param name="prm_tool_menu_kind">操作区分</param>
        ''' <remarks></remarks>
        Public Sub subSetData(ByVal prm_menu_name As String, ByVal prm_menu_kbn As e_menu_kbn, ByVal prm_tool_menu_kind As e_tool_menu_kind)
            menu_name = prm_menu_name
            menu_kbn = prm_menu_kbn
            tool_menu_kind = prm_tool_menu_kind
        End Sub
    End Structure
#End Region

#Region " 変数定義 "
    ''' <summary>
    ''' Dirty flag set through subEditChanged. It is checked together with pro_blnEditFlg_2 before
    ''' closing or selecting, and both are cleared after a read, select or save.
    ''' </summary>
    Protected pro_blnEditFlg As Boolean = False                 '編集フラグ
    ''' <summary>
    ''' Second dirty flag. Every check ORs it with pro_blnEditFlg, and every reset clears both.
    ''' </summary>
    Protected pro_blnEditFlg_2 As Boolean = False                 '編集フラグ
    Protected pro_blnSerchListFlg As Boolean = False                 '編集フラグ
    Protected pro_GmnPtn As e_gmn_ptn = e_gmn_ptn.edit
    Protected pro_blnUpdReload As Boolean = False               '保存後読込実行フラグ
    ''' <summary>
    ''' Undo history. While it is Nothing, fncOvrUndo and fncOvrRedo return False and leave the
    ''' menus unchanged.
    ''' </summary>
    Protected pro_list_undo As uscComList = Nothing             '変更状態リスト
    ''' <summary>
    ''' Status-table rows that the subSetStatuTYP hook is expected to fill. If it stays Nothing,
    ''' fncSetStatusTBL takes no lock.
    ''' </summary>
    Protected pro_status_kanri() As strStatusKanri              'ステータス管理テーブルデータ
    ''' <summary>
    ''' Result of the last lock attempt. Only owner_lock makes fncOutStatusTBL release the table.
    ''' </summary>
    Protected pro_sts_lock As e_sts_lock = e_sts_lock.no_lock    'ステータスロック状況
    ''' <summary>
    ''' Message shown in the status label after a read; set to the in-use text when another user
    ''' holds the lock.
    ''' </summary>
    Protected pro_lock_msg As String = ""                       'ロック時メッセージ
    Protected pro_clsDb As New clsDbMain
    Protected pro_clsCom As New clsCommon
    Protected pro_clsDate As New clsDate
    ''' <summary>
    ''' Menu definitions filled by subAddMenuDic during subOvrInitFirstMain and searched linearly by
    ''' fncGetMenuInfo.
    ''' </summary>
    Protected pro_menu() As srtMenu 'メニュー定義
    ''' <summary>
    ''' Defaults are constants because they also feed the DefaultValue attributes on the properties
    ''' below.
    ''' </summary>
    Private Const pri_VisibleBtnRead As Boolean = False 'デフォルト 読込ボタン表示／非表示
    Private Const pri_VisibleBtnSelect As Boolean = False 'デフォルト 選択ボタン表示／非表示
    Private Const pri_UpdReload As Boolean = False 'デフォルト 保存時再読込実行有無
    Private _Prp_VisibleBtnRead As Boolean      '読込ボタン表示／非表示
    Private _Prp_VisibleBtnSelect As Boolean    '選択ボタン表示／非表示
    Private _Prp_UpdReload As Boolean           '保存時再読込実行有無
    ''' <summary>
    ''' X position the Read button had before it was hidden off-screen, used to put it back when it
    ''' is shown again.
    ''' </summary>
    Private _btnReadHomeX As Integer            '読込ボタン退避前X座標
#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' Setting the properties to False here runs their setters. The Read button's designer X is
        ' saved, and both buttons are moved to (-300,-300) and hidden until a derived form turns
        ' them on.
        Prp_VisibleBtnRead = pri_VisibleBtnRead
        Prp_VisibleBtnSelect = pri_VisibleBtnSelect
        Prp_UpdReload = pri_UpdReload
        ' Keeps the status label drawn above other controls so lock messages are not covered.
        lblStsMsg.BringToFront()
    End Sub
#End Region

#Region " プロパティ "
    ''' <summary>
    ''' 読込ボタン表示／非表示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("読込ボタンの表示／非表示を取得・設定します。"), DefaultValue(pri_VisibleBtnRead)> _
    Public Property Prp_VisibleBtnRead() As Boolean
        Get
            Return _Prp_VisibleBtnRead
        End Get
        Set(ByVal value As Boolean)
            ' Y is fixed at 37, and only the X is restored. For example, a button hidden from
            ' X=120 reappears at (120,37).
            Dim adjustmentLocation As New Point(_btnReadHomeX, 37)
            If value Then
                ' A negative X means the button was parked off-screen by an earlier hide, so it is
                ' moved back. Otherwise its current position is kept.
                If btnRead.Location.X < 0 Then
                    btnRead.Location = adjustmentLocation
                Else
                    btnRead.Location = btnRead.Location
                End If
            Else
                ' The X is saved only while the button is on-screen, so a second hide does not
                ' overwrite the stored position with -300.
                If btnRead.Location.X >= 0 Then _btnReadHomeX = btnRead.Location.X
                ' The button is also moved off-screen, not just hidden, so a position check alone
                ' can tell a hidden button from a visible one.
                btnRead.Location = New Point(-300, -300)
            End If
            btnRead.Visible = value
            _Prp_VisibleBtnRead = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' 選択ボタン表示／非表示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("選択ボタンの表示／非表示を取得・設定します。"), DefaultValue(pri_VisibleBtnSelect)> _
    Public Property Prp_VisibleBtnSelect() As Boolean
        Get
            Return _Prp_VisibleBtnSelect
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the Read button, Select is always restored to the fixed point (730,650),
            ' whatever its earlier position.
            Dim adjustmentLocation As New Point(730, 650)
            If value Then
                If btnSelect.Location.X < 0 Then
                    btnSelect.Location = adjustmentLocation
                Else
                    btnSelect.Location = btnSelect.Location
                End If
            Else
                btnSelect.Location = New Point(-300, -300)
            End If
            btnSelect.Visible = value
            _Prp_VisibleBtnSelect = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' 保存時再読込実行有無
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("保存後再読込実施設定を取得・設定します。"), DefaultValue(pri_UpdReload)> _
    Public Property Prp_UpdReload() As Boolean
        Get
            Return _Prp_UpdReload
        End Get
        Set(ByVal value As Boolean)
            ' Read by subOvrUpdateMain: when True, a successful update is followed by
            ' subOvrReadMain to reload the saved data.
            _Prp_UpdReload = value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region " フォーム処理 "

    ''' <summary>
    ''' フォームクロージング時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmBaseEditOrg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Order is the Before hook, the unsaved-data prompt, the After hook, then the lock
        ' release. A cancel from any of these stops the close, and later steps are skipped.
        Call subOvrFormClosingBefore(e.Cancel)
        If e.Cancel = True Then Exit Sub
        ' Either dirty flag triggers the prompt, and No is the default button, so pressing Enter
        ' keeps the form open.
        If pro_blnEditFlg = True OrElse pro_blnEditFlg_2 = True Then
            If MessageBox.Show("未登録のデータがあります。終了しますか？", pro_strGmnNm, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        Call subOvrFormClosingAfter(e.Cancel)
        If e.Cancel = True Then Exit Sub

        ' Cleared before releasing the lock so that subOvrFormClose, which checks the flags after
        ' Close, goes on to Dispose.
        pro_blnEditFlg = False
        ' Releases the status-table lock only if this form holds it. Its result is ignored, so a
        ' failed release does not stop the close.
        Call fncOutStatusTBL()
    End Sub
#End Region

#Region " 編集処理 "
    ''' <summary>
    ''' マウスからのメニュー選択時発生イベント
    ''' </summary>
    ''' <param name="sender">メニューオブジェクト</param>
    ''' <param name="strMenuId">マウスメニューのID</param>
    ''' <remarks>一括処理の呼び出し処理</remarks>
    Protected Sub evtMenuSelect(ByVal sender As Object, ByVal strMenuId As String, btnkind As e_tool_kind) Handles ucpMenuStrip.evtMenuSelect
        Try
            ' Running validation first commits or rejects the pending edit in the focused control
            ' before any operation acts on the data.
            If Me.ValidateChildren = False Then Exit Sub
            ' The confirm-message flag is True for every source except a toolbar button.
            Dim msgDsp As Boolean = (btnkind <> e_tool_kind.tool)
            ' The ID arrives as a string. Integer.Parse throws on non-numeric text, which lands in
            ' the general catch and is shown as an error. An ID with no definition gives an empty
            ' srtMenu whose kind field is left at its default.
            Dim seniteiMenuInfo As srtMenu = fncGetMenuInfo(Integer.Parse(strMenuId))
            Dim toolkind As e_tool_menu_kind = e_tool_menu_kind.tool_any
            If IsNothing(seniteiMenuInfo) = False Then
                toolkind = seniteiMenuInfo.tool_menu_kind
            End If
            ' The press flag is held only for the duration of the dispatch, and the Finally clears
            ' it even when an error is shown.
            pro_blnPressFlg = True
            Call subOvrMenuSelect(toolkind, msgDsp, strMenuId)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, ex.strBiko)
        Catch ex As Exception
            ' A non-custom exception is wrapped with this class and method name so the message
            ' shows where it was caught.
            Dim e As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
            e.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            ' Resets the cursor here because the called methods may set the wait cursor and exit
            ' through an exception.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            pro_blnPressFlg = False
        End Try
    End Sub
    ''' <summary>
    ''' 「読込ボタン」クリック時発生イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>読込ボタンが押された時の処理</remarks>
    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRead.Click
        Try
            ' Same flow as the Read menu item. Errors are shown here, and the cursor is reset in
            ' Finally.
            Call subOvrReadMain()
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, ex.strBiko)
        Catch ex As Exception
            Dim e2 As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
            e2.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' 「登録ボタン」クリック時発生イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>登録ボタンが押された時の処理</remarks>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        Try
            ' Runs the full save path with the confirmation message, the same as the Save menu
            ' item.
            Call subOvrUpdateMain(True)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, ex.strBiko)
        Catch ex As Exception
            Dim e2 As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
            e2.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' 選択ボタンクリック時処理
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">引数</param>
    ''' <remarks></remarks>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
        Try
            ' Runs the select flow, which may prompt about unsaved data and then switches the
            ' screen to the search pattern.
            Call subOvrSelectMain()
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, ex.strBiko)
        Catch ex As Exception
            Dim e2 As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
            e2.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
#End Region

#Region " キー編集処理 "
    ''' <summary>
    ''' キー押下時処理（eisb02%（上書き保存））
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">KeyEventArgs</param>
    ''' <remarks></remarks>
    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Cleared first so that keys other than Ctrl+S leave the press flag False.
            pro_blnPressFlg = False
            ' Ctrl+S saves only while the screen is in the edit pattern. In read-only or search
            ' patterns the key is ignored.
            If pro_GmnPtn = e_gmn_ptn.edit AndAlso e.Control = True AndAlso e.KeyCode = System.Windows.Forms.Keys.S Then
                '-- Ctrl+S
                pro_blnPressFlg = True
                ' Takes list editing out of edit mode before saving, so an in-progress cell edit
                ' is part of what is checked and saved. The save runs with its confirmation
                ' message because blnMsg takes its default of True.
                Call subOvrListEditModeOff()
                Call subOvrUpdateMain()
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, ex.strBiko)
        Catch ex As Exception
            Dim e2 As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
            e2.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            pro_blnPressFlg = False
        End Try
    End Sub
#End Region

#Region " 初期処理 "
    ''' <summary>
    ''' 初期処理（最初一回実施、フォームロード時）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitFirstMain()
        ' One-time setup at load. The menu definition table is filled first, the five top-level
        ' menus are built next, then derived forms add their items and do their own init. Last,
        ' the current screen pattern is applied. Lookups through fncGetMenuInfo work only once
        ' this table is filled.
        Try
            '-- ボタン画像設定
            Call pro_clsCom.subSetIconBtn(btnUpdate, My.Resources.save, 3)
            ' Captions carry &-accelerators. Index order matches the ttl_* IDs registered just
            ' below.
            Dim strMenu() As String = {"ファイル(&F)", "編集(&E)", "読込(&R)", "ツール(&T)", "印刷(&P)"}
            '--- メニュー 定義
            'メニューID,メニュー名称,メニュー区分,操作区分,最初フラグ
            Call subAddMenuDic(pro_menu_id.ttl_file, strMenu(0), e_menu_kbn.par, e_tool_menu_kind.tool_any, True)
            Call subAddMenuDic(pro_menu_id.ttl_edit, strMenu(1), e_menu_kbn.par, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.ttl_read, strMenu(2), e_menu_kbn.par, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.ttl_tool, strMenu(3), e_menu_kbn.par, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.ttl_print, strMenu(4), e_menu_kbn.par, e_tool_menu_kind.tool_any)
            '-- ファイル関連
            Call subAddMenuDic(pro_menu_id.f_save_menu, "登録", e_menu_kbn.tool, e_tool_menu_kind.tool_save_title)
            Call subAddMenuDic(pro_menu_id.f_save_over, "上書登録", e_menu_kbn.file, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.f_save_sitei, "登録場所指定", e_menu_kbn.file, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.f_save, "登録(&S)　Ctrl+S", e_menu_kbn.file, e_tool_menu_kind.tool_save)
            Call subAddMenuDic(pro_menu_id.f_exit, "終了(&Q)　Ctrl+Q", e_menu_kbn.file, e_tool_menu_kind.tool_exit)
            Call subAddMenuDic(pro_menu_id.f_read, "読込", e_menu_kbn.file, e_tool_menu_kind.tool_read)
            Call subAddMenuDic(pro_menu_id.f_sel, "選択", e_menu_kbn.file, e_tool_menu_kind.tool_sel)
            Call subAddMenuDic(pro_menu_id.f_new, "新規作成", e_menu_kbn.file, e_tool_menu_kind.tool_new)
            Call subAddMenuDic(pro_menu_id.f_del, "削除(&D)　Ctrl+D", e_menu_kbn.file, e_tool_menu_kind.tool_delete)
            Call subAddMenuDic(pro_menu_id.f_read2, "献立読込", e_menu_kbn.file, e_tool_menu_kind.tool_read2)
            Call subAddMenuDic(pro_menu_id.f_recycle, "献立再利用", e_menu_kbn.file, e_tool_menu_kind.tool_recycle)
            '-- 編集関連
            Call subAddMenuDic(pro_menu_id.e_line_clr, "行クリア", e_menu_kbn.edit, e_tool_menu_kind.tool_line_clr)
            Call subAddMenuDic(pro_menu_id.e_line_del, "行削除", e_menu_kbn.edit, e_tool_menu_kind.tool_line_del)
            Call subAddMenuDic(pro_menu_id.e_line_ins, "行挿入", e_menu_kbn.edit, e_tool_menu_kind.tool_line_ins)
            Call subAddMenuDic(pro_menu_id.e_shn_add, "食品追加", e_menu_kbn.edit, e_tool_menu_kind.tool_shn_add)
            Call subAddMenuDic(pro_menu_id.e_shn_del, "食品削除", e_menu_kbn.edit, e_tool_menu_kind.tool_shn_del)
            Call subAddMenuDic(pro_menu_id.e_ryo_del, "料理削除", e_menu_kbn.edit, e_tool_menu_kind.tool_ryo_del)
            Call subAddMenuDic(pro_menu_id.e_undo, "元に戻す", e_menu_kbn.edit, e_tool_menu_kind.tool_undo)
            Call subAddMenuDic(pro_menu_id.e_redo, "やり直し", e_menu_kbn.edit, e_tool_menu_kind.tool_redo)
            '-- ツール関連
            Call subAddMenuDic(pro_menu_id.t_hitori_cnv, "一人分量変換", e_menu_kbn.tool, e_tool_menu_kind.tool_hitori_cnv)
            Call subAddMenuDic(pro_menu_id.t_ver_info, "バージョン情報", e_menu_kbn.tool, e_tool_menu_kind.tool_any)
            ' Placed in the file group although its ID is in the tool range. The group comes from
            ' this argument, not the ID.
            Call subAddMenuDic(pro_menu_id.t_mst_menu, "ﾏｽﾀ参照", e_menu_kbn.file, e_tool_menu_kind.tool_mst_title)
            Call subAddMenuDic(pro_menu_id.t_eiyoka, "出力栄養価設定", e_menu_kbn.tool, e_tool_menu_kind.tool_any)
            Call subAddMenuDic(pro_menu_id.t_to_ryomst, "料理マスタ", e_menu_kbn.tool, e_tool_menu_kind.tool_mst_ryo)
            Call subAddMenuDic(pro_menu_id.t_to_shnmst, "食品マスタ", e_menu_kbn.tool, e_tool_menu_kind.tool_mst_shn)
            Call subAddMenuDic(pro_menu_id.t_hannei, "反映", e_menu_kbn.tool, e_tool_menu_kind.tool_hannei)
            Call subAddMenuDic(pro_menu_id.t_sum, "集計", e_menu_kbn.tool, e_tool_menu_kind.tool_sum)
            Call subAddMenuDic(pro_menu_id.t_kaijo, "集計解除", e_menu_kbn.tool, e_tool_menu_kind.tool_kaijo)
            Call subAddMenuDic(pro_menu_id.t_marume, "発注丸め", e_menu_kbn.tool, e_tool_menu_kind.tool_marume)
            Call subAddMenuDic(pro_menu_id.t_time_disp, "時間表示", e_menu_kbn.tool, e_tool_menu_kind.tool_time_disp)
            '-- 印刷関連
            Call subAddMenuDic(pro_menu_id.p_print_menu, "印刷", e_menu_kbn.print, e_tool_menu_kind.tool_print_title)
            Call subAddMenuDic(pro_menu_id.p_print_pfc, "PFCグラフ", e_menu_kbn.print, e_tool_menu_kind.tool_pfc_glp)
            Call subAddMenuDic(pro_menu_id.p_print_shoks, "食品構成グラフ", e_menu_kbn.print, e_tool_menu_kind.tool_shoks_glp)

            '-- 第一階層メニュー設定
            Call ucpMenuStrip.subAddMenu(pro_menu_id.ttl_file, strMenu(0), e_menu_kbn.par)
            Call ucpMenuStrip.subAddMenu(pro_menu_id.ttl_edit, strMenu(1), e_menu_kbn.par)
            Call ucpMenuStrip.subAddMenu(pro_menu_id.ttl_read, strMenu(2), e_menu_kbn.par)
            Call ucpMenuStrip.subAddMenu(pro_menu_id.ttl_tool, strMenu(3), e_menu_kbn.par)
            Call ucpMenuStrip.subAddMenu(pro_menu_id.ttl_print, strMenu(4), e_menu_kbn.par)

            '-- Override initialization
            Call subOvrInitMenu()

            Call subOvrInitFirst()
            ' Applies the starting pattern (edit by default), which also records it in pro_GmnPtn.
            Call subOvrSetGmnPtnMain(pro_GmnPtn)
        Catch ex As clsShard.ThrowException
            ' Appends this method to the exception's call route and rethrows. Every method below
            ' uses the same pattern so the handler that finally shows the error can report the
            ' path taken.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 画面固有の初期化非継承処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrInitFirst()

    End Sub
    ''' <summary>
    ''' メニュー初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrInitMenu()
        Try
            ' Captions are given directly, so these items are added without consulting the
            ' definition table.
            Call ucpMenuStrip.subAddMenu(pro_menu_id.f_save, "登録(&S)　Ctrl+S", e_menu_kbn.file)
            Call ucpMenuStrip.subAddMenu(pro_menu_id.f_exit, "終了(&Q)　Ctrl+Q", e_menu_kbn.file)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 画面項目設定
    ''' </summary>
    ''' <param name="prm_gmn_ptn">[in]e_gmn_ptn画面パターン区分</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSetGmnPtnMain(ByVal prm_gmn_ptn As e_gmn_ptn)
        Try
            ' Redraw is suspended only when no operation is running. During a read or save the
            ' exec flag is already set, and the caller owns repainting.
            If pro_blnExecFlg = False Then Call pro_clsCom.subRedraw(Me, True)
            ' The hook runs before pro_GmnPtn is updated, so an override can compare the old
            ' pattern with the requested one.
            Call subOvrSetGmnPtn(prm_gmn_ptn)
            '-- 画面パターン
            pro_GmnPtn = prm_gmn_ptn
            If pro_blnExecFlg = False Then Call pro_clsCom.subRedraw(Me, False)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Redraw is resumed in Finally as well, so a failing hook cannot leave the form
            ' frozen.
            If pro_blnExecFlg = False Then Call pro_clsCom.subRedraw(Me, False)
        End Try
    End Sub
    ''' <summary>
    ''' 画面項目設定
    ''' </summary>
    ''' <param name="prm_gmn_ptn">[in]e_gmn_ptn画面パターン区分</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSetGmnPtn(ByVal prm_gmn_ptn As e_gmn_ptn)
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 画面項目設定(フォーカス設定対応)
    ''' </summary>
    ''' <param name="prm_gmn_ptn">[in]e_gmn_ptn画面パターン区分</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSetGmnPtnFocus(ByVal prm_gmn_ptn As e_gmn_ptn)
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " 終了処理 "

#End Region

    ''' <summary>
    ''' 終了処理
    ''' </summary>
    ''' <remarks>
    ''' ボタンコントロール終了処理
    ''' </remarks>
    Protected Overrides Sub subOvrFormClose()
        Try
            ' Close raises FormClosing, which may be cancelled by a hook or by the user answering
            ' No to the unsaved-data prompt.
            Me.Close()
            'Closeイベントでclsの解放
            If pro_blnEditFlg = False AndAlso pro_blnEditFlg_2 = False Then Me.Dispose()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


#Region " マウスメニュー関連 "
    ''' <summary>
    ''' マウスメニュー処理振分（eisb02%）
    ''' </summary>
    ''' <param name="toolkind">操作区分</param>
    ''' <param name="blnMsg">メッセージ有無（True=ターゲット側に問合せ後実行、False=そのまま実行）</param>
    ''' <param name="strMenuId">メニューID文字列</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrMenuSelect(ByVal toolkind As e_tool_menu_kind, ByVal blnMsg As Boolean, ByVal strMenuId As String)
        Try
            ' Only common operations are handled here. Any other kind falls to subOvrMenuOther
            ' with the raw ID string, which derived forms override for screen-specific items.
            Select Case toolkind
                Case e_tool_menu_kind.tool_save Or e_tool_menu_kind.tool_save_over
                    '-- 登録
                    Call subOvrUpdateMain(True)
                Case e_tool_menu_kind.tool_exit
                    '-- 終了
                    Call subOvrFormCloseMain()
                Case e_tool_menu_kind.tool_read
                    '-- 読込
                    Call subOvrReadMain()
                Case e_tool_menu_kind.tool_new
                    '-- 新規作成処理
                    If fncShowMessage(e_msg_no.any, pro_strGmnNm, "現在の編集内容をクリアします。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then Exit Select
                    pro_blnExecFlg = True
                    Try
                        Call subOvrNew()
                    Finally
                        ' Reset in an inner Finally so a failing subOvrNew does not leave the form
                        ' treated as busy.
                        pro_blnExecFlg = False
                    End Try
                Case e_tool_menu_kind.tool_delete
                    Call subOvrDelete() '削除
                Case e_tool_menu_kind.tool_line_ins
                    Call subOvrLineIns()    '行挿入
                Case e_tool_menu_kind.tool_line_del
                    Call subOvrLineDel()    '行削除
                Case e_tool_menu_kind.tool_line_clr
                    Call subOvrLineClr()    '行クリア
                Case e_tool_menu_kind.tool_undo
                    '-- 元に戻す
                    Call fncOvrUndo(True, True)
                Case e_tool_menu_kind.tool_redo
                    '-- やり直し
                    Call fncOvrRedo()
                Case Else
                    Call subOvrMenuOther(strMenuId)
            End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 元に戻す処理
    ''' </summary>
    ''' <param name="prm_pre">[in]前項取消状態</param>
    ''' <param name="prm_next">[in]次項取消状態</param>
    ''' <returns>True=実行,False=実行なし</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrUndo(Optional ByRef prm_pre As Boolean = False, Optional ByRef prm_next As Boolean = False) As Boolean
        ' The undo list reports through the two ByRef flags whether further undo and redo steps
        ' remain, and these directly enable or disable the two menu items.
        fncOvrUndo = False
        If IsNothing(pro_list_undo) = False Then
            Call pro_list_undo.subUndo(prm_pre, prm_next)
            Call subMenuEnableSet(pro_menu_id.e_undo, prm_pre)
            Call subMenuEnableSet(pro_menu_id.e_redo, prm_next)
            fncOvrUndo = True
        End If
    End Function
    ''' <summary>
    ''' やり直し処理
    ''' </summary>
    ''' <param name="prm_pre">[in]前項取消状態</param>
    ''' <param name="prm_next">[in]次項取消状態</param>
    ''' <returns>True=実行,False=実行なし</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrRedo(Optional ByRef prm_pre As Boolean = False, Optional ByRef prm_next As Boolean = False) As Boolean
        ' Mirror of fncOvrUndo. After stepping forward, the list's reported states update the same
        ' two menu items.
        fncOvrRedo = False
        If IsNothing(pro_list_undo) = False Then
            Call pro_list_undo.subRedo(prm_pre, prm_next)
            Call subMenuEnableSet(pro_menu_id.e_undo, prm_pre)
            Call subMenuEnableSet(pro_menu_id.e_redo, prm_next)
            fncOvrRedo = True
        End If
    End Function

    ''' <summary>
    ''' マウスメニュー処理振分（機器情報%）
    ''' </summary>
    ''' <param name="strMenuId">メニューID文字列</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrMenuOther(ByVal strMenuId As String)

    End Sub

#End Region

#Region " 読込処理 "
    ''' <summary>
    ''' 読込エラーチェック（eisb02%）
    ''' </summary>
    ''' <returns>判定結果（True=処理　False=中止]</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrReadErrChk() As Boolean
        ' Defaults to True, so without an override every read proceeds.
        fncOvrReadErrChk = True
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' 読込処理（eisb02%）
    ''' </summary>
    ''' <param name="prmCursor">Trueならばカーソルを砂時計に変更</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrReadMain(Optional ByVal prmCursor As Boolean = True)
        Try
            ' A False result from the check aborts before any state changes.
            If fncOvrReadErrChk() = False Then Exit Sub

            pro_blnExecFlg = True
            ' The wait cursor is optional so callers that manage the cursor themselves can pass
            ' False.
            If prmCursor = True Then Me.Cursor = Cursors.WaitCursor
            ' Invalidate and Refresh force a paint before the read, so the wait cursor and the
            ' current screen are shown while subOvrRead blocks.
            Me.Invalidate()
            Me.Refresh()

            '-- 読み込み
            Call subOvrRead()
            ' Both dirty flags are cleared after a successful read, because the loaded data now
            ' matches the stored data. On an exception they keep their previous values.
            pro_blnEditFlg = False
            pro_blnEditFlg_2 = False
            ' The post-read step by default runs subOvrHaita, which takes the status lock, sets
            ' the lock message and reapplies the screen pattern.
            Call subOvrReadAfter()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Always resets the exec flag and the cursor, even when the read fails.
            pro_blnExecFlg = False
            If prmCursor = True Then Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' 読込処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrRead()
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 読込後の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrReadAfter()
        Try
            ' A derived override that skips this call also skips locking and the screen-pattern
            ' refresh after a read.
            Call subOvrHaita()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 読込処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSelectMain()
        Try
            ' Either dirty flag triggers a confirmation with No as the default. Answering No
            ' leaves everything unchanged.
            If pro_blnEditFlg = True OrElse pro_blnEditFlg_2 = True Then
                If MessageBox.Show("未登録のデータがあります。よろしいですか？", pro_strGmnNm, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            pro_blnExecFlg = True
            Me.Invalidate()
            Me.Refresh()
            ' Releases any lock this form holds and clears the status label before searching,
            ' since the search pattern does not edit the locked data.
            Call fncOutStatusTBL()
            Call subSetStatusLavel()
            '-- 読み込み
            Call subOvrSelect()
            pro_blnEditFlg = False
            pro_blnEditFlg_2 = False
            ' Switches to the search pattern after the dirty flags are cleared. The exec flag is
            ' still set, so this call does not suspend redraw.
            Call subOvrSetGmnPtnMain(e_gmn_ptn.serch)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        Finally
            pro_blnExecFlg = False
        End Try
    End Sub
    ''' <summary>
    ''' 読込処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSelect()
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " 登録処理 "
    ''' <summary>
    ''' 登録処理(eisb02%(上書き保存))
    ''' </summary>
    ''' <param name="blnMsg">処理継続確認メッセージ表示フラグ:True(省略可、デフォルト==True)=表示 False=非表示</param>
    ''' <param name="prm_ret_err_chk"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrUpdateMain(Optional ByVal blnMsg As Boolean = True, Optional ByRef prm_ret_err_chk As Boolean = True)
        Try
            ' Order is the before-hook, the error check, the confirmation, the update, then the
            ' optional reload. The dirty flags are cleared only if every step completes.
            Call subOvrUpdateBefore()
            ' The check result is also passed back through the ByRef parameter, so callers can
            ' tell a failed check from a cancelled confirmation.
            prm_ret_err_chk = fncOvrUpdErrChk()
            If prm_ret_err_chk = False Then Exit Sub
            ' When blnMsg is False, the update runs without asking. When the user answers No, the
            ' method exits with the check result still True.
            If blnMsg = True AndAlso fncShowMessage(e_msg_no.q_save, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then Exit Sub
            pro_blnExecFlg = True
            Me.Cursor = Cursors.WaitCursor
            '-- 更新処理
            Call subOvrUpdate()
            ' The reload runs while the save is in progress. Its own Finally clears the exec flag
            ' and restores the default cursor before this method's Finally does the same.
            If _Prp_UpdReload = True Then
                Call subOvrReadMain()
            End If
            pro_blnEditFlg = False
            pro_blnEditFlg_2 = False
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        Finally
            pro_blnExecFlg = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrUpdate()
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 更新処理前処理(eisb02%(上書き保存))
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrUpdateBefore()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 更新エラーチェック
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrUpdErrChk() As Boolean
        fncOvrUpdErrChk = True
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

#Region " 新規作成処理関連 "
    ''' <summary>
    ''' 新規作成処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrNew()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " 削除処理関連 "
    ''' <summary>
    ''' 削除処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrDelete()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " 行操作関連 "
    ''' <summary>
    ''' 行挿入処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrLineIns()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 行削除処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrLineDel()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 行クリア処理（eisb02%）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrLineClr()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " フォームクロージング処理 "
    ''' <summary>
    ''' フォームクロージングのBefore処理
    ''' </summary>
    ''' <param name="prm_cancel">[in,out]FormClosingイベントのeキャンセルフラグ</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrFormClosingBefore(ByRef prm_cancel As Boolean)
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' フォームクロージングのAfter処理
    ''' </summary>
    ''' <param name="prm_cancel">[in,out]FormClosingイベントのeキャンセルフラグ</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrFormClosingAfter(ByRef prm_cancel As Boolean)
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region " メニュー操作 "
    ''' <summary>
    ''' メニュー項目追加
    ''' </summary>
    ''' <param name="prm_MenuId">メニューID</param>
    ''' <param name="prm_MenuName">メニュー名称</param>
    ''' <param name="prm_MenuKbn">メニュー区分</param>
    ''' <param name="prm_ToolMenuKind">操作区分</param>
    ''' <param name="prm_first">最初フラグ(省略可 デフォルト==False)</param>
    ''' <remarks></remarks>
    Protected Sub subAddMenuDic(ByVal prm_MenuId As pro_menu_id, ByVal prm_MenuName As String, ByVal prm_MenuKbn As e_menu_kbn, ByVal prm_ToolMenuKind As e_tool_menu_kind, Optional ByVal prm_first As Boolean = False)
        Try
            Dim ind As Integer = 0
            If prm_first = False Then
                ind = pro_menu.Length + 1
            End If
            ReDim Preserve pro_menu(ind)
            With pro_menu(ind)
                .menu_id = prm_MenuId
                .menu_name = prm_MenuName
                .menu_kbn = prm_MenuKbn
                .tool_menu_kind = prm_ToolMenuKind
            End With
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' メニュー項目追加（メニュー定義（メニュー名称））
    ''' </summary>
    ''' <param name="prm_MenuId">メニューID</param>
    ''' <param name="prm_strMenuName">メニュー告示(省略可 デフォルト==メニュー定義から取得)</param>
    ''' <param name="prm_MenuKbn">メニュー区分(省略可 デフォルト==メニュー定義から取得)</param>
    ''' <param name="prm_ToolMenuKind">操作区分(省略可 デフォルト==メニュー定義から取得)</param>
    ''' <remarks></remarks>
    Protected Sub subAddMenu(ByVal prm_MenuId As pro_menu_id, Optional ByVal prm_strMenuName As String = "", Optional ByVal prm_MenuKbn As e_menu_kbn = e_menu_kbn.par, Optional ByVal prm_ToolMenuKind As e_tool_menu_kind = e_tool_menu_kind.tool_any)
        Try
            Dim defMenu As srtMenu
            defMenu = Nothing
            If prm_strMenuName.Length = 0 Then
                'メニュー名称が指定されていない場合はメニュー定義から取得する
                defMenu = fncGetMenuInfo(prm_MenuId)
            Else
                defMenu.subSetData(prm_strMenuName, prm_MenuKbn, prm_ToolMenuKind)
            End If
            'メニュー項目を追加する
            Call ucpMenuStrip.subAddMenu(prm_MenuId, defMenu.menu_name, defMenu.menu_kbn)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' サブメニューのメニュー項目追加
    ''' </summary>
    ''' <param name="prm_MenuId">メニュー項目のメニューID</param>
    ''' <param name="prm_strMenuName">メニュー項目のメニュー名称</param>
    ''' <remarks></remarks>
    Protected Sub subAddMenuSubMenu(ByVal prm_MenuId As pro_menu_id, ByVal prm_strMenuName As String)
        Call ucpMenuStrip.subAddMenuEx(prm_MenuId, prm_strMenuName)
    End Sub
    ''' <summary>
    ''' メニュー項目の使用可能不能設定
    ''' </summary>
    ''' <param name="prm_MenuId">対象メニュー項目のメニューID</param>
    ''' <param name="prm_enable">True=使用可能 False＝使用不能</param>
    ''' <remarks></remarks>
    Protected Sub subMenuEnableSet(ByVal prm_MenuId As pro_menu_id, ByVal prm_enable As Boolean)
        Call ucpMenuStrip.subSetEnable(prm_MenuId, prm_enable)
    End Sub
    ''' <summary>
    ''' メニュー定義検索
    ''' </summary>
    ''' <param name="prm_intMenuId"></param>
    ''' <returns>該当するメニュー定義を返す なければNothingを返す</returns>
    ''' <remarks></remarks>
    Protected Function fncGetMenuInfo(ByVal prm_intMenuId As Object) As srtMenu
        fncGetMenuInfo = Nothing
        fncGetMenuInfo.menu_name = ""
        Try
            Dim min As Integer = 0
            Dim chckFlg As Boolean = False
            For min = 0 To pro_menu.Length - 1
                If pro_menu(min).menu_id = prm_intMenuId Then
                    chckFlg = True
                    Exit For
                End If
            Next
            If chckFlg = True Then
                fncGetMenuInfo.menu_id = pro_menu(min).menu_id
                fncGetMenuInfo.menu_name = pro_menu(min).menu_name
                fncGetMenuInfo.menu_kbn = pro_menu(min).menu_kbn
                fncGetMenuInfo.tool_menu_kind = pro_menu(min).tool_menu_kind
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

#End Region

#Region " 保守関連 "
    ''' <summary>
    ''' 編集変更設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subEditChanged()
        ' Changes made while an operation holds the exec flag are ignored, so loading or clearing
        ' data in code does not mark the form dirty.
        If pro_blnExecFlg = False Then pro_blnEditFlg = True
    End Sub
    ''' <summary>
    ''' 編集内容変更確認と破棄メッセージ表示処理
    ''' </summary>
    ''' <returns>継続不可=True,それ以外=False</returns>
    ''' <remarks></remarks>
    Protected Function fncChkEditChanged() As Boolean
        ' Returns True, meaning stop, only when the form is dirty and the user answers No. A clean
        ' form or a Yes answer returns False.
        fncChkEditChanged = True
        If pro_blnEditFlg = True AndAlso fncShowMessage(e_msg_no.q_edit_change, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then Exit Function
        fncChkEditChanged = False
    End Function

    ''' <summary>
    ''' 反映処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrHaita()
        Try
            ' Starts from the edit pattern. The permission and lock check may lower it to
            ' read-only.
            Dim gmnPtn As e_gmn_ptn = e_gmn_ptn.edit
            ' The lock and permission check runs only for the sisetsu product kind. For other
            ' kinds pro_lock_msg keeps its previous value.
            If pub_PkgInfo.pkg_shohin_kind = e_shohin_kind.sisetsu Then
                ' Any lock this form already holds is released before a new one is requested, so a
                ' reload does not stack locks.
                Call fncOutStatusTBL()
                Call subChkKengenMain(gmnPtn)
            End If
            Call subSetStatusLavel(pro_lock_msg)
            '-- 画面固定項目設定
            '-- 画面項目設定
            Call subOvrSetGmnPtnMain(gmnPtn)
            ' Cleared before the focus hook so that focus-driven events after a read can mark the
            ' form dirty normally.
            pro_blnExecFlg = False
            Call subOvrSetGmnPtnFocus(gmnPtn)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' アクセス権限チェック
    ''' </summary>
    ''' <param name="prm_gmn_ptn">[in,out]画面モード</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subChkKengenMain(ByRef prm_gmn_ptn As e_gmn_ptn)
        Dim lock_user_name() As String = Nothing
        ' Without save permission the screen becomes read-only and no lock is attempted, so
        ' pro_sts_lock and pro_lock_msg keep their previous values.
        If fncChkSaveKengen() = True Then
            '-- ステータステーブル読込
            pro_sts_lock = fncSetStatusTBL(lock_user_name)
            ' When another user holds the lock, the user is warned and the screen is read-only,
            ' with the in-use message kept for the status label.
            If pro_sts_lock = e_sts_lock.other_lock Then
                '-- 別ユーザーがロックがかかっている場合
                Call fncShowMessage(e_msg_no.w_use_other_user, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                prm_gmn_ptn = e_gmn_ptn.read_only
                pro_lock_msg = pub_msg_used_db
            Else
                pro_lock_msg = ""
            End If
        Else
            prm_gmn_ptn = e_gmn_ptn.read_only
        End If


    End Sub
    ''' <summary>
    ''' アクセス権限チェック処理の分岐
    ''' </summary>
    ''' <returns>操作が可能 == True , 操作が不可 == False </returns>
    ''' <remarks>アクセス権限があるかないか確認</remarks>
    Protected Overridable Function fncChkSaveKengen() As Boolean
        ' Defaults to True. Derived forms override this to deny saving, which makes
        ' subChkKengenMain set read-only.
        fncChkSaveKengen = True
    End Function
    ''' <summary>
    ''' ステータスラベル設定
    ''' </summary>
    ''' <param name="prm_msg">設定するメッセージ設定</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetStatusLavel(Optional ByVal prm_msg As String = "")
        Try
            lblStsMsg.Text = prm_msg
            ' The label is shown only for a non-empty message, so calling this with no argument
            ' hides it.
            lblStsMsg.Visible = Not (prm_msg.Length = 0)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ステータス管理テーブル使用設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetStatuTYP()
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ステータス管理テーブルデータ読込及びロック
    ''' </summary>
    ''' <param name="prm_lock_user_name">ロックしているユーザ−名+施設名([out]string(1)=ユーザー名,(2)=施設名)</param>
    ''' <returns>e_sts_lockステータスロック状況</returns>
    ''' <remarks></remarks>
    Protected Function fncSetStatusTBL(ByRef prm_lock_user_name() As String) As e_sts_lock
        fncSetStatusTBL = e_sts_lock.no_lock
        Try
            ' Locking applies only to SQL Server databases. For other kinds, and when no status
            ' rows were set up, the result stays no_lock.
            If pub_DbKind = e_db_kind.sqlsvr Then
                '-- ステータス管理テーブル設定
                Call subSetStatuTYP()
                '--使用しますのフラグがあるならば実施
                If IsNothing(pro_status_kanri) = False Then
                    ' The check fills prm_lock_user_name with the lock holder's user and facility
                    ' names. When it passes, this form then tries to take the lock; success gives
                    ' owner_lock and failure gives other_lock.
                    If pro_clsCom.fncTableLockCheck(pro_status_kanri, prm_lock_user_name) Then
                        If pro_clsCom.fncTableLock(pro_status_kanri) = True Then
                            fncSetStatusTBL = e_sts_lock.owner_lock
                        Else
                            fncSetStatusTBL = e_sts_lock.other_lock
                        End If
                    Else
                        ' A failed check returns other_lock without trying to take the lock.
                        Return e_sts_lock.other_lock
                    End If
                End If
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' ステータス管理テーブルデータアンロック
    ''' </summary>
    ''' <returns>True=アンロック成功,False=アンロック失敗</returns>
    ''' <remarks></remarks>
    Protected Function fncOutStatusTBL() As Boolean
        fncOutStatusTBL = True
        Try
            If pub_DbKind = e_db_kind.sqlsvr Then
                '-- [ownwr_lock]なら
                If pro_sts_lock = e_sts_lock.owner_lock Then
                    If pro_clsCom.fncTableLockDelete(pro_status_kanri) Then
                        ' When the release fails, the state stays owner_lock and False is
                        ' returned, so a later call will try again.
                        pro_sts_lock = e_sts_lock.no_lock
                    Else
                        fncOutStatusTBL = False
                    End If
                End If
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

#End Region

End Class
