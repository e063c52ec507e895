' Lets a user find a dish by cooking-form category tree, filter radios, name or food-name text and
' 代替 checkboxes, then shows that dish's food lines, nutrient totals and picture. subSetInit must
' run first: it loads the main nutrient definitions that every later query and sum in subOvrRead
' depends on, fills the radios and builds trvTkt. subOvrRead re-queries on each filter change,
' folds the per-food result rows into one list row per dish and caches food names, nutrient
' strings and image bytes by row for subRyoriSelected. pri_load_flg and pri_node_sel_flg keep
' change handlers from re-reading mid-setup, and Prp_RyoriSelMode decides layout and which events
' reach the host.
Option Explicit On

''' <summary>
''' subSetInit reads _Prp_RyoriSelMode for its radio titles, layout and list selection mode, so the
''' mode has to be set before subSetInit runs.
''' </summary>
Public Class uscRyoriSel
    Inherits uscBaseOrgPnl

#Region "料理選択時イベント定義"
    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：料理選択時イベント定義                                                                           '
    '         pub_ＥＶＴ_料理選択(prm_Key as srtPrmkey)                                                  '
    '         pub_ＥＶＴ_料理読込み(Rows as Long)                                                               '
    '                                                                                                          '
    '　　　　prm_Key  :料理キー                                                                                '
    '　　　　Rows    :読込件数                                                                                 '
    '----------------------------------------------------------------------------------------------------------'
    Event evtRyoriSelect(ByVal prm_Key As clsShard.srtPrmKey)
    ''' <summary>
    ''' Raised at the end of every subOvrRead with the new list row count, including 0.
    ''' </summary>
    Event evtRyoriRead(ByVal prm_RyoriCnt As Integer)

    ''' <summary>
    ''' Raised by subOvrRead alongside evtRyoriRead, and by subNodeSelect when a 大分類 node is clicked
    ''' in kanri_nmchg or kanri_move mode, where no read happens and the count is that of the
    ''' just-cleared list.
    ''' </summary>
    Event evtRowCountChanged(ByVal prm_row_count As Integer)
    ''' <summary>
    ''' Carries the dish list control and pro_eiyoka; raised by btnListSel and, in daigae mode, by a
    ''' cell click in place of evtRyoriSelect.
    ''' </summary>
    Event evtListSel(ByVal prm_list As Object, ByVal prm_eiyoka As Object)
#End Region

#Region "列挙体"
    ''' <summary>
    ''' Positions match the tab-separated fields of the key column written by subSetRyoriRow:
    ''' 調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号.
    ''' </summary>
    Private Enum e_key
        dai = 0
        sho = 1
        shokusyu = 2
        daigae = 3
        ryo_no = 4
    End Enum

    ''' <summary>
    ''' Compared with uscRdoRyoShn.Prp_rdoSelectedIdx in subOvrRead; any other index, such as the 0
    ''' set by subRyoriReloadTkt, adds no text condition.
    ''' </summary>
    Private Enum e_serchstr_kbn
        ryori = 1              '料理名
        shokuhin = 2           '食品名
    End Enum
#End Region

#Region "一覧構造体"
    ''' <summary>
    ''' Column indexes of spdListRyo; they follow the order in which subSetInit adds the columns, so
    ''' adding or reordering a column means changing both places.
    ''' </summary>
    Protected Enum e_col_no
        key = 0
        image = 1
        no = 2
        ryo_nm = 3
        tkt_nm = 4
        memo = 5
    End Enum

    ''' <summary>
    ''' Column indexes of spdListShn, matching the four columns subSetInit adds; subSetListShn fills
    ''' only No and shn_nm.
    ''' </summary>
    Protected Enum e_col_no_mei
        key = 0
        no = 1
        shn_nm = 2
        ary = 3
    End Enum
#End Region

#Region "構造体"
    ''' <summary>
    ''' Lets bytImage hold a separate byte array per list row; bt stays Nothing for a dish without
    ''' an image file name.
    ''' </summary>
    Structure strByte
        Dim bt() As Byte
    End Structure

    ''' <summary>
    ''' One hit of the name search; pri_RyoriInfo keeps these from index 1, with slot 0 left empty.
    ''' </summary>
    Structure strRyoriInfo
        Dim intChouriDai As Integer
        Dim intChouriSho As Integer
        Dim intRyoriNo As Integer
        Dim strRyoriNm As String
    End Structure
#End Region

#Region "定数"
    Private Const pri_conRyoriSelMode As clsEnum.e_ryo_sel_mode = clsEnum.e_ryo_sel_mode.sel        '料理選択モード
    ''' <summary>
    ''' Also the default width stored for the ryo_nm column in pro_def_col_width.
    ''' </summary>
    Private Const pri_conRyoConWidht As Integer = 276                                                '料理名
    Private Const pri_conSqlLikeOption As String = ""
    ''' <summary>
    ''' 食種区分 value used by the search-all condition in subOvrRead.
    ''' </summary>
    Private Const pri_cnsRyoShokushuKbn As String = "0"                                             '料理
#End Region

#Region "Private変数"
    ''' <summary>
    ''' Taken from pri_Key.pic_dir in subRyoriSelected and given a trailing backslash there.
    ''' </summary>
    Private pri_strPicDirNm As String = ""                          ' 料理池画像ファイル保存先
    ''' <summary>
    ''' Full-size copy of the selected dish image returned by fncGetActivePic; Nothing after
    ''' selecting a row without image bytes.
    ''' </summary>
    Private pri_img As Image                                        ' 選択中の料理画像
    ''' <summary>
    ''' True while subSetInit or the Prp_RyoriSelMode setter runs; the change handlers test it so
    ''' that clearing text or setting radios during setup does not start a query. It starts True,
    ''' and the setter called from New leaves it False.
    ''' </summary>
    Private pri_load_flg As Boolean = True                          ' 読込中フラグ
    ''' <summary>
    ''' True for the duration of subNodeSelect so that its own chkSerchAll.Checked = False does not
    ''' make chkSerchAll_CheckedChanged run a second read.
    ''' </summary>
    Private pri_node_sel_flg As Boolean = False                     ' ノード選択中フラグ
    ''' <summary>
    ''' 小分類 code of the node last read, as a string; "0" means a 大分類 node or search-all, which makes
    ''' the memo column show the 調理形態 name and selects the wider name-column layout in
    ''' subSetColWidth.
    ''' </summary>
    Private pri_tkt As String = "0"                                 ' 検索小分類コード
    ''' <summary>
    ''' Indexed by list row: filled by subSetRyoriRow during subOvrRead and read by
    ''' subRyoriSelected; outside kanri_nmchg and kanri_move it ends one slot longer than the number
    ''' of rows written.
    ''' </summary>
    Private bytImage() As strByte                                   ' イメージファイルのバイトデータ
    ''' <summary>
    ''' Copy of the key passed to subSetInit; cell clicks overwrite its selection fields and hand it
    ''' to the host through evtRyoriSelect.
    ''' </summary>
    Private pri_Key As clsShard.srtPrmKey                           ' 今画面キー(選択料理キー)
#End Region

#Region "Protected変数"
    ''' <summary>
    ''' SELECT-list fragment built in subSetInit from pro_eiyoka and passed to every dish query in
    ''' subOvrRead.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = ""              ' 選択栄養価SQL
    ''' <summary>
    ''' 栄養価番号 of each main nutrient in query order; subOvrRead sums the column named "栄養価" plus this
    ''' number, and the array length sets how many totals each dish keeps.
    ''' </summary>
    Protected pro_main_eiyoka() As Integer                  ' メイン栄養価テーブル
    ''' <summary>
    ''' Number, decimal places and 熱損耗率 per main nutrient, loaded by subSetInit and sent to the host
    ''' with evtListSel.
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka            ' 栄養価テーブル
    ''' <summary>
    ''' Indexed by e_col_no; subSetColWidth restores the tkt_nm and memo widths from here after
    ''' every read.
    ''' </summary>
    Protected pro_def_col_width() As Integer = {0, 0, 30, pri_conRyoConWidht, 110, 110}     ' 一覧既定幅
#End Region

#Region "Private変数"
    ''' <summary>
    ''' Set by subNodeSelect; subOvrRead reads its Tag unless chkSerchAll is checked, and step mode
    ''' of subRyoNameSearch reads it too, so a node must have been selected before either runs.
    ''' </summary>
    Private pri_active_node As TreeNode             ' アクティブノード
    ''' <summary>
    ''' Passed to the m_ryo_mei3 query in subOvrRead.
    ''' </summary>
    Private pri_koduke_base As Integer = 0          ' 個付ベース番号
    ''' <summary>
    ''' List row (Integer) to tab-joined food names, each prefixed with the allergy mark or two
    ''' spaces; cleared and refilled by subOvrRead.
    ''' </summary>
    Private pri_row_to_shnname As New Hashtable

    ''' <summary>
    ''' List row to tab-joined nutrient totals in pro_main_eiyoka order; a row with no entry makes
    ''' subRyoriSelected show zeros.
    ''' </summary>
    Private pri_row_to_eiyoka As New Hashtable      ' 行に該当する栄養価一覧
    ''' <summary>
    ''' Set from the selected node's Tag only for the sisetsu package; the name search treats this
    ''' pair as the category currently on screen.
    ''' </summary>
    Private pri_chouri_dai As Integer = 0           ' 調理形態大
    Private pri_chouri_sho As Integer = 0           ' 調理形態小
    ''' <summary>
    ''' Term of the last name search; searching the same term again steps through the cached hits
    ''' without querying.
    ''' </summary>
    Private pri_ryoname_bk As String = ""           ' 料理名検索（バックアップ）
    ''' <summary>
    ''' Hits of the name search, ordered by category and 料理番号, stored from index 1.
    ''' </summary>
    Private pri_RyoriInfo() As strRyoriInfo         ' 検索料理情報
    Private pri_RyoriCnt As Integer = 0             ' 検索料理数
    ''' <summary>
    ''' Index in pri_RyoriInfo of the hit last shown; 0 means no hit.
    ''' </summary>
    Private pri_index_seach As Integer = 0          ' 今まで表示した数をカウント
    ''' <summary>
    ''' While True, selecting a 小分類 node in kanri_nmchg or kanri_move (sisetsu) runs an exact-match
    ''' name search; subRyoNameSearch clears it around its own tree expansion so that expansion does
    ''' not start another search.
    ''' </summary>
    Private pri_flg_Serch As Boolean = False        ' 登録モード時（特食登録）2回目呼び出し検出用
#End Region

#Region "定義"
    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：初期処理                                                                                         '
    ' <機能説明>
    ' 初期処理のみ
    '
    ' <備考>
    '
    ' <使用例>
    '
    '----------------------------------------------------------------------------------------------------------'
    Public Sub New()
        'デザイナーサポート用
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        'デザイナーで設定した値を設定
        Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.sel
    End Sub
#End Region

    ''' <summary>
    ''' Each tree selection, whether from the user or from code setting SelectedNode, reads that
    ''' node's dishes through subNodeSelect.
    ''' </summary>
    Private Sub trvTkt_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTkt.AfterSelect
        Try
            subNodeSelect(e.Node)
        Catch oExcept As clsShard.ThrowException
            ' ThrowException already carries class and method, so it is shown as it is; other
            ' exceptions are wrapped first so the message has the same form.
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Restores the normal cursor whichever path the handler took.
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Called by the list on a click and by code after a reload with blnReadAfter True. Copies the
    ''' row's key, name, image name and food count into pri_Key, shows details in the modes listed
    ''' below, then either narrows the list to the clicked row (daigae) or raises evtRyoriSelect.
    ''' </summary>
    Private Sub spdListRyo_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean, Optional ByVal blnReadAfter As Boolean = False) Handles spdListRyo.evtCellClick
        Dim strTmp As String = ""
        Try
            'すでに選択されている行をクリックすると選択時発生イベント発生
            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri And
             Not blnReadAfter Then
                ' A user click in kanri mode drops any block selection; calls made after a reload
                ' pass blnReadAfter True and keep it.
                spdListRyo.subClearSelection()
            End If

            ' select_inf gets the five key fields. In kanri_nmchg and kanri_move a row that no
            ' dish landed on keeps the placeholder key written by subOvrRead: 大分類, 小分類, "0", "0"
            ' and the 1-based row number.
            strTmp = spdListRyo.fncGetText(prm_intRow, e_col_no.key, True)
            pri_Key.select_inf = Split(strTmp, vbTab)
            ' Set so that the cell leave that follows the click does not show details a second
            ' time; spdListRyo_LeaveCell clears it.
            pri_Key.selected = True
            pri_Key.ryori.name = spdListRyo.fncGetText(prm_intRow, e_col_no.ryo_nm, False)         ' 料理名
            ' Radio indexes are stored as they stand; 0 is the "全て" or "なし" button.
            pri_Key.ryori.ryo_kbn = uscRdoRyoKbn.Prp_BtnSelectedIdx
            pri_Key.ryori.zai_kbn = uscRdoZai.Prp_BtnSelectedIdx
            ' The tag of column 0 holds the number of food lines counted for the dish in
            ' subOvrRead.
            pri_Key.ryori.mei_cnt = CType(spdListRyo.fncGetTag(prm_intRow, e_col_no.key), Integer)
            pri_Key.ryori.img_id = spdListRyo.fncGetText(prm_intRow, e_col_no.image, True).Trim
            Select Case _Prp_RyoriSelMode
                ' kanri_nmchg and kanri_move show details here only for the sisetsu package; sel
                ' is not listed because the cell-leave and hover handlers show details in that
                ' mode.
                Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                     clsEnum.e_ryo_sel_mode.kanri_move
                    '栄養価設定時のようにメニューの料理登録とは異なる場合の措置
                    '設定時は現在の料理を表示することが多い
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        Call subRyoriSelected(prm_intRow)
                    End If
                Case clsEnum.e_ryo_sel_mode.save,
                    clsEnum.e_ryo_sel_mode.dk_ryore,
                    clsEnum.e_ryo_sel_mode.daigae,
                    clsEnum.e_ryo_sel_mode.kanri
                    '選択された時に詳細を表示
                    Call subRyoriSelected(prm_intRow)
            End Select

            ' In daigae mode the list keeps only the clicked row. Later rows are deleted before
            ' earlier ones so the earlier range's indexes stay valid: with 5 rows and row 2
            ' clicked, rows 3–4 go first, then rows 0–1, leaving the clicked dish as row 0.
            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.daigae Then
                '代替選択時はリストから削除（選択した料理は代替とならないため）
                If spdListRyo.Prp_RowCnt > 1 Then
                    If prm_intRow = 0 Then
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 1, spdListRyo.Prp_RowCnt - 1, True, -1, 0)
                    ElseIf prm_intRow = spdListRyo.Prp_RowCnt - 1 Then
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 0, spdListRyo.Prp_RowCnt - 2, True, -1, 0)
                    Else
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, prm_intRow + 1, spdListRyo.Prp_RowCnt - 1, True, -1, 0)
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 0, prm_intRow - 1, True, -1, 0)
                    End If
                End If
                ' The host receives the narrowed list and the nutrient definitions in place of
                ' evtRyoriSelect.
                RaiseEvent evtListSel(Me.spdListRyo, Me.pro_eiyoka)
            Else
                RaiseEvent evtRyoriSelect(pri_Key)     '呼び出し元へのイベントを発生
            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moving the active cell shows the new row's details in sel, kanri and daigae, unless a click
    ''' has just done so.
    ''' </summary>
    Private Sub spdListRyo_LeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean) Handles spdListRyo.evtLeaveCell
        Try
            'すでに選択が行われている場合再度選択時イベントを発生させない
            If Not pri_Key.selected Then
                Select Case _Prp_RyoriSelMode
                    Case clsEnum.e_ryo_sel_mode.sel,
                        clsEnum.e_ryo_sel_mode.kanri,
                        clsEnum.e_ryo_sel_mode.daigae
                        '選択された時に詳細を表示
                        Call subRyoriSelected(prm_intNewRow)
                End Select
            Else
                ' Consumes the flag set by the click, so only the leave belonging to that click is
                ' skipped.
                pri_Key.selected = False
            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Hover preview. Details are shown in sel and daigae, and in save and dk_ryore only for the
    ''' sisetsu package; in every other case the handler returns at once. Code also calls this to
    ''' show a row after a read, so the same mode rules apply to those calls.
    ''' </summary>
    Private Sub spdListRyo_evtMouseMove(ByVal prm_intRow As Integer) Handles spdListRyo.evtMouseMove
        Try
            If Not (_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.sel OrElse
                _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse
                _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore OrElse
                _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.daigae) Or
                (clsShard.pub_PkgInfo.pkg_shohin_kind <> clsEnum.e_shohin_kind.sisetsu And (_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore)) Then
                Exit Sub
            End If

            '選択された時に詳細を表示
            Call subRyoriSelected(prm_intRow)
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：ラジオボタンクリック時に発生するイベント                                                         '
    '         Call subOvrRead                                                                                                 '
    '----------------------------------------------------------------------------------------------------------'
    Private Sub rdoTglBtnClick() Handles uscRdoRyoKbn.evtToggleBtnClick, uscRdoZai.evtToggleBtnClick
        Try
            ' kanri_nmchg and kanri_move ignore the radios: subOvrRead adds no radio condition in
            ' those modes, so a re-read would give the same list.
            Select Case _Prp_RyoriSelMode
                Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                     clsEnum.e_ryo_sel_mode.kanri_move
                Case Else
                    subOvrRead()
            End Select

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Changing search type or text re-reads the list, then fills the food list for whichever row
    ''' is active after the read; an index of -1 clears it.
    ''' </summary>
    Private Sub uscSerchStr_Changed() Handles uscRdoRyoShn.EvtCheckedChanged, txtSerchText.TextChanged
        Try
            If Not pri_load_flg AndAlso
                Not pri_node_sel_flg Then
                subOvrRead()
                subSetListShn(spdListRyo.fncGetActiveRowIndex)
            End If
            ' The font is reapplied on every change, including those raised during setup.
            txtSerchText.Font = New Font("ＭＳ ゴシック", 11)

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Checked clears the tree selection so subOvrRead uses the search-all condition. Unchecked
    ''' selects the first top node, whose AfterSelect already reads that node before the read at the
    ''' end of this block.
    ''' </summary>
    Private Sub chkSerchAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSerchAll.CheckedChanged
        Try
            If Not pri_load_flg AndAlso
                Not pri_node_sel_flg Then
                ' Repaints before the query so the checkbox change is visible while the read runs.
                Call Me.Invalidate()
                Call Me.Refresh()
                If chkSerchAll.Checked Then
                    Me.trvTkt.SelectedNode = Nothing
                    '検索枠にフォーカスを移す
                    Me.txtSerchText.Focus()
                Else
                    ' Needs at least one top node; with an empty tree Item(0) raises and the
                    ' message below is shown.
                    Me.trvTkt.SelectedNode = Me.trvTkt.Nodes.Item(0)
                    '調理形態一覧にフォーカスを移す
                    Me.trvTkt.Focus()
                End If
                Call subOvrRead()
            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Either 代替 box re-reads; subOvrRead turns the two checkbox states into EXISTS conditions.
    ''' </summary>
    Private Sub chkDaigae_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDaigaeNasi.CheckedChanged, chkDaigaeAri.CheckedChanged
        Try
            If Not pri_load_flg AndAlso
                Not pri_node_sel_flg Then
                subOvrRead()
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：リスト表示ボタンクリック時発生イベント                                                                                       '
    '         Call pub_ＥＶＴ_リスト選択(spdListｶｽﾀﾑﾒﾆｭｰ, Me.prp_aoy_eiyouka)                                  '
    '----------------------------------------------------------------------------------------------------------'
    Private Sub btnListSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListSel.Click
        Try
            'イベント発生
            RaiseEvent evtListSel(Me.spdListRyo, Me.pro_eiyoka)

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the category of the last selected node (kept for sisetsu only) and steps to the
    ''' next hit.
    ''' </summary>
    Private Sub btnRyoNameSearch_Click(sender As Object, e As EventArgs) Handles btnRyoNameSearch.Click
        Try
            subRyoNameSearch(pri_chouri_dai, pri_chouri_sho, False)

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Enter only moves focus to the search button; the search itself runs from its Click handler.
    ''' </summary>
    Private Sub txtRyoNameSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRyoNameSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnRyoNameSearch.Select()
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the host: resets the key and panels, loads the main nutrient definitions
    ''' used by every later read, titles and sizes the filter radios from master tables, adjusts
    ''' layout for hidden radios, defines both lists' columns by mode, and builds trvTkt, expanding
    ''' it to prmKey's dish when one is given. Handlers stay quiet while pri_load_flg is True; the
    ''' Finally clears it even when setup fails.
    ''' </summary>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey,
                                 Optional ByVal prm_init_ryo_kbn As Integer = 0,
                                 Optional ByVal prm_init_zai_kbn As Integer = 0)
        Try
            Dim db As New clsDbMain
            ' Start values only; both are read again after the buttons get their titles.
            Dim intRyokbnCnt As Integer = uscRdoRyoKbn.fncGetBntCnt
            Dim intZaikbnCnt As Integer = uscRdoZai.fncGetBntCnt
            Dim strSql As String
            Dim dtMout As DataTable
            Dim intEiyoka() As Integer
            Dim dblEiyoka() As Double
            Dim i As Integer
            Dim dtRyokbn As DataTable
            Dim ryo_meisho As String = ""
            Dim row_cnt As Integer = 0
            Dim dtZairyo As DataTable
            Dim zai_meisho As String = ""
            Dim leave_row_cnt As Integer = 0

            pri_load_flg = True

            'キー設定
            pri_Key = prmKey
            ' Drops any selection the host's key carried, so the first click is treated as new.
            pri_Key.selected = False
            pri_Key.select_inf = Nothing
            ' The nutrient panel shows zeros until a row is selected.
            Call Me.uscEiyokaMain.subSetInit(pri_Key)
            Me.uscEiyokaMain.subSetEiyouka(0, 0, 0, 0, 0, 0)
            ' Its TextChanged handler runs but does nothing while pri_load_flg is True.
            Me.txtSerchText.Text = ""

            ' For the sisetsu package in save or dk_ryore the name search starts with the current
            ' dish name; emptying pri_ryoname_bk makes the first search query afresh, and
            ' pri_flg_Serch turns on the exact-match search on node selection.
            If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse
                    _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore Then
                    Me.txtRyoNameSearch.Text = prmKey.ryori.name
                    Me.btnRyoNameSearch.Enabled = True
                    pri_ryoname_bk = ""
                    pri_flg_Serch = True
                End If
            End If

            '個付ベース設定
            pri_koduke_base = prmKey.koduke_base

            'メイン栄養価取得
            strSql = "M_出力栄養価設定.画面帳票番号 = {0} " &
                        "AND M_出力栄養価設定.デフォルト区分 = 1 "
            ' Condition selecting the rows for screen number g_eiyoka_main that have デフォルト区分 1.
            strSql = String.Format(strSql, CInt(clsEnum.e_gmn_prt_no.g_eiyoka_main).ToString)

            dtMout = db.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, , strSql)

            Try
                ' All four arrays get one slot per returned row; with no rows they become empty
                ' and subRyoriSelected then shows zeros.
                ReDim intEiyoka(dtMout.Rows.Count - 1)
                ReDim dblEiyoka(dtMout.Rows.Count - 1)
                ReDim pro_eiyoka(dtMout.Rows.Count - 1)
                ReDim pro_main_eiyoka(dtMout.Rows.Count - 1)

                For i = 0 To dtMout.Rows.Count - 1
                    With pro_eiyoka(i)
                        .no = dtMout.Rows.Item(i)("栄養価番号")
                        .deci_keta = dtMout.Rows.Item(i)("小数桁")
                        .netu_ritu = dtMout.Rows.Item(i)("熱損耗率")
                    End With
                    ' The same numbers kept in a plain array for naming the summed columns in
                    ' subOvrRead.
                    pro_main_eiyoka(i) = dtMout.Rows.Item(i)("栄養価番号")
                Next

                '栄養価を一覧として取得
                pro_EiyoSelectSql = db.fncGetEiyokaSelectSql(pro_eiyoka,
                                                            "一人分量g1", "熱損耗フラグ",
                                                            prmKey.sys_inf.netu, False)
            Finally
                'DB切断
                If Not IsNothing(dtMout) Then dtMout.Dispose()
            End Try

            ' The food list is read-only; its columns are added in e_col_no_mei order.
            Call spdListShn.subSetInit(clsEnum.e_spd_op_mode.read_only, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, False, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)         '食品一覧初期設定
            Call spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Call spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 25, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Call spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食 品 名", 350, True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Call spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｱﾚﾙｷﾞｰ", 70, True, False, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Call spdListShn.subSetScrollvar(False, True)
            Call spdListShn.subSetExecFlg(False)

            '料理区分、食品大分類設定
            dtRyokbn = db.fncGetTblData(clsEnum.e_data_kind.m_ryokbn)
            Try
                ryo_meisho = ""
                row_cnt = 0
                ' Seven buttons. Button 0 is "なし" in save and dk_ryore, otherwise "全て". Buttons
                ' 1–6 take m_ryokbn rows in order, a row being used only when its 料理区分 equals the
                ' button index, so rows are expected sorted by 料理区分. Rows for 1, 2 and 4 title
                ' buttons 1, 2 and 4; button 3 gets an empty title and the row for 4 waits until i
                ' = 4.
                For i = 0 To 6
                    ryo_meisho = ""

                    If i = 0 Then
                        '代替の場合特殊
                        ryo_meisho = If(_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse
                                       _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore,
                                       "なし", "全て")
                    Else
                        If dtRyokbn.Rows.Count > row_cnt Then
                            With dtRyokbn.Rows(row_cnt)
                                If i = .Item("料理区分") Then
                                    ryo_meisho = .Item("料理区分名").ToString.Trim
                                    row_cnt = row_cnt + 1
                                End If
                            End With
                        End If
                    End If
                    Select Case i
                        Case 0
                            Me.uscRdoRyoKbn.Prp_BtnTitle1 = ryo_meisho
                        Case 1
                            Me.uscRdoRyoKbn.Prp_BtnTitle2 = ryo_meisho
                        Case 2
                            Me.uscRdoRyoKbn.Prp_BtnTitle3 = ryo_meisho
                        Case 3
                            Me.uscRdoRyoKbn.Prp_BtnTitle4 = ryo_meisho
                        Case 4
                            Me.uscRdoRyoKbn.Prp_BtnTitle5 = ryo_meisho
                        Case 5
                            Me.uscRdoRyoKbn.Prp_BtnTitle6 = ryo_meisho
                        Case 6
                            Me.uscRdoRyoKbn.Prp_BtnTitle7 = ryo_meisho
                    End Select
                Next i
                ' With fewer than two buttons counted the radio group is hidden; the initial
                ' selection is applied only when buttons exist.
                intRyokbnCnt = Me.uscRdoRyoKbn.fncGetBntCnt
                Me.uscRdoRyoKbn.Visible = If(intRyokbnCnt < 2, False, True)
                Me.uscRdoRyoKbn.Prp_BtnSelectedIdx = If(intRyokbnCnt = 0, 0, prm_init_ryo_kbn)
            Finally
                'DB切断
                If Not IsNothing(dtRyokbn) Then dtRyokbn.Dispose()
            End Try

            '材料区分設定
            dtZairyo = db.fncGetTblData(clsEnum.e_data_kind.m_zairyo)
            Try
                zai_meisho = ""
                leave_row_cnt = 0
                ' Same pairing for the material radios, taken from m_zairyo and keyed by 材料区分.
                For i = 0 To 6
                    zai_meisho = ""
                    If i = 0 Then
                        '代替の場合特殊
                        zai_meisho = If(_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse
                                        _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore,
                                        "なし", "全て")
                    Else
                        If dtZairyo.Rows.Count > leave_row_cnt Then
                            With dtZairyo.Rows(leave_row_cnt)
                                If i = .Item("材料区分") Then
                                    zai_meisho = .Item("材料名").ToString.Trim
                                    leave_row_cnt = leave_row_cnt + 1
                                End If
                            End With
                        End If
                    End If
                    Select Case i
                        Case 0
                            Me.uscRdoZai.Prp_BtnTitle1 = zai_meisho
                        Case 1
                            Me.uscRdoZai.Prp_BtnTitle2 = zai_meisho
                        Case 2
                            Me.uscRdoZai.Prp_BtnTitle3 = zai_meisho
                        Case 3
                            Me.uscRdoZai.Prp_BtnTitle4 = zai_meisho
                        Case 4
                            Me.uscRdoZai.Prp_BtnTitle5 = zai_meisho
                        Case 5
                            Me.uscRdoZai.Prp_BtnTitle6 = zai_meisho
                        Case 6
                            Me.uscRdoZai.Prp_BtnTitle7 = zai_meisho
                    End Select
                Next i
                intZaikbnCnt = Me.uscRdoZai.fncGetBntCnt
                Me.uscRdoZai.Visible = If(intZaikbnCnt < 2, False, True)
                Me.uscRdoZai.Prp_BtnSelectedIdx = If(intZaikbnCnt = 0, 0, prm_init_zai_kbn)
            Finally
                'DB切断
                If Not IsNothing(dtZairyo) Then dtZairyo.Dispose()
            End Try

            ' Each hidden radio group frees 28 pixels: grpSerch shrinks by the total and moves
            ' down 5. With both groups hidden the total is 56.
            If intRyokbnCnt < 2 OrElse
                intZaikbnCnt < 2 Then           '区分・大分類が無い場合

                Dim intHeight As Integer = 28        '区分高さ
                Dim int_total_height As Integer = (If(intRyokbnCnt < 2, intHeight, 0) +
                                                    If(intZaikbnCnt < 2, intHeight, 0))
                '料理一覧を一覧の寸法分あげる
                grpSerch.Height = grpSerch.Height - int_total_height

                grpSerch.Location = New Point(grpSerch.Location.X, grpSerch.Location.Y + 5)
                ' In save or dk_ryore with both groups hidden the filter group disappears and the
                ' list starts at the top of the name-search group (sisetsu) or of the tree, with a
                ' fixed height of 604.
                If (_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse
                    _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore) AndAlso
                    intRyokbnCnt < 2 AndAlso
                    intZaikbnCnt < 2 Then      '設定時で区分がない場合

                    grpSerch.Visible = False

                    'ジャンプ時のラベルサイズ
                    int_total_height = 10

                    '設定時は現在の料理を表示することが多い
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        spdListRyo.Location = New Point(spdListRyo.Location.X, grpRyoNameSearch.Location.Y)
                    Else
                        spdListRyo.Location = New Point(spdListRyo.Location.X, trvTkt.Location.Y)
                    End If

                    spdListRyo.Height = 604
                Else
                    '料理区分・
                    uscRdoZai.Location = New Point(uscRdoZai.Location.X, uscRdoZai.Location.Y - int_total_height)
                    ' Controls below the radios move up by the freed height.
                    uscRdoRyoShn.Location = New Point(uscRdoRyoShn.Location.X, uscRdoRyoShn.Location.Y - int_total_height)
                    txtSerchText.Location = New Point(txtSerchText.Location.X, txtSerchText.Location.Y - int_total_height)

                    ' The list moves 8 pixels less per hidden group and grows by the same amount:
                    ' with only the material radios hidden the shift is 28, so the list moves up
                    ' 20 and gains 20 in height.
                    int_total_height = int_total_height -
                                        (If(intRyokbnCnt < 2, 8, 0) +
                                         If(intZaikbnCnt < 2, 8, 0))
                    spdListRyo.Location = New Point(spdListRyo.Location.X, spdListRyo.Location.Y - int_total_height)
                    spdListRyo.Height = spdListRyo.Height + int_total_height
                End If
            End If

            '全料理チェックボックス
            chkSerchAll.Location = New Point(chkSerchAll.Location.X, uscRdoRyoShn.Location.Y + 27)

            '代替検索の場所
            pnlDaigaeSerch.Location = New Point(pnlDaigaeSerch.Location.X, chkSerchAll.Location.Y - 3)


            ' Modes listed here allow multi-row selection, which fncGetSelectRyoInfo reads; the
            ' others select a single row.
            Select Case Prp_RyoriSelMode
                Case clsEnum.e_ryo_sel_mode.save,
                     clsEnum.e_ryo_sel_mode.daigae,
                     clsEnum.e_ryo_sel_mode.dk_ryore,
                     clsEnum.e_ryo_sel_mode.kanri_move
                    Me.spdListRyo.subSetInit(clsEnum.e_spd_op_mode.row_multi, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)
                Case Else
                    Me.spdListRyo.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)
            End Select

            ' Added in e_col_no order.
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "イメージファイル", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 30, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名", pri_conRyoConWidht, True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "料理名", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])      '名称空間
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "調理形態", 110, True, False, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Me.spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "メモ", 110, True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.[On])
            Me.spdListRyo.subSetScrollvar(False, True)
            Me.spdListRyo.subSetExecFlg(False)

            '料理選択テーブルのデータを読む
            Dim daRyoSel As DataTable
            ' o_ryo_sel rows become the tree: a new top node whenever 調理形態大分類 changes, so rows
            ' must arrive grouped by it, and a child node per row. A top node's Tag is
            ' "大分類<tab>0", a child's is "大分類<tab>小分類", the form subNodeSelect and subOvrRead
            ' split.
            daRyoSel = db.fncGetTblData(clsEnum.e_data_kind.o_ryo_sel)
            Try
                'テーブル件数ループ
                Dim intTkt_Old As Integer = -1
                Dim intLcnt As Integer = 0
                Dim strTktOld As String = "0"
                Dim strTkt As String = ""
                Dim i_index As Integer = 0
                For i_index = 0 To daRyoSel.Rows.Count - 1
                    strTkt = daRyoSel.Rows(i_index)("調理形態大分類")

                    If (strTktOld <> strTkt) Then
                        ' Expansion to prmKey's dish waits until its group is complete, because
                        ' subTrvInitTenkai searches that group's children; it runs when the next
                        ' group starts. strTktOld is "0" on the first row, so a t_dai above 0
                        ' cannot match before any group exists.
                        If (prmKey.ryori.t_dai > 0) AndAlso
                            (prmKey.ryori.t_dai = CType(strTktOld, Double)) Then
                            'チャンク選択料理の小分類が別分類だと小分類の調理形態が展開されないためここで展開
                            Call subTrvInitTenkai(intTkt_Old, prmKey.ryori.t_sho, prmKey.ryori.ryo_no)
                        End If
                        trvTkt.Nodes.Add(daRyoSel.Rows(i_index)("大分類表示名称").ToString)
                        '表示用調理形態大分類コード,現在入っている大分類サブ番号
                        intTkt_Old = intTkt_Old + 1
                        intLcnt = 0
                        trvTkt.Nodes.Item(intTkt_Old).Tag = strTkt & Chr(9) & "0"
                    End If
                    'サブノードを追加
                    trvTkt.Nodes.Item(intTkt_Old).Nodes.Add(daRyoSel.Rows(i_index)("小分類表示名称").ToString)
                    '個別の形態情報を記憶
                    trvTkt.Nodes.Item(intTkt_Old).Nodes(intLcnt).Tag = strTkt & Chr(9) & daRyoSel.Rows(i_index)("調理形態小分類").ToString
                    ' Child index within the current top node, reset to 0 for each new group.
                    intLcnt = intLcnt + 1
                    strTktOld = strTkt
                Next i_index

                'キー項目の大分類が最後となった場合の対応
                If (prmKey.ryori.t_dai > 0) AndAlso
                    (prmKey.ryori.t_dai = CType(strTktOld, Double)) Then
                    'チャンク選択料理の小分類が別分類だと小分類の調理形態が展開されないためここで展開
                    Call subTrvInitTenkai(intTkt_Old, prmKey.ryori.t_sho, prmKey.ryori.ryo_no)
                End If
            Finally
                'DB切断
                If Not IsNothing(daRyoSel) Then daRyoSel.Dispose()
            End Try

            'フォーカスを置く場所
            If Me.chkSerchAll.Checked Then
                '検索枠にフォーカスを移す
                Me.ActiveControl = Me.txtSerchText
            Else
                '調理形態一覧にフォーカスを移す
                Me.ActiveControl = Me.trvTkt
            End If


            ' Only the three text columns can be resized by the user.
            Me.spdListRyo.subSetColResizeble(e_col_no.ryo_nm, True)
            Me.spdListRyo.subSetColResizeble(e_col_no.tkt_nm, True)
            Me.spdListRyo.subSetColResizeble(e_col_no.memo, True)

        Catch oExcept As clsShard.ThrowException
            ' Adds this method to the call route and passes the error up to the host unchanged.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            pri_load_flg = False
        End Try
    End Sub

    ''' <summary>
    ''' Expands and selects a category from code. prm_dai_idx is the position of the top node in
    ''' trvTkt, not its code. The child whose 小分類 equals prm_sho_no is read through subNodeSelect
    ''' and selected; when prm_ryo_no is above 0 the row whose No equals it is shown, made active
    ''' and scrolled to the top.
    ''' </summary>
    Private Sub subTrvInitTenkai(ByVal prm_dai_idx As Integer, ByVal prm_sho_no As Integer, ByVal prm_ryo_no As Integer)
        Dim strRyoKbn() As String
        Dim i As Integer
        Dim j As Integer
        Dim intRNo As Integer

        Try
            'ノードの自動選択時に交互読込対策
            intRNo = 0

            'ノードを選択した場合読込み
            With Me.trvTkt.Nodes.Item(prm_dai_idx)
                For i = 0 To .Nodes.Count - 1
                    ' Split without arguments splits on white space, tab included, so "3<tab>2"
                    ' gives {"3", "2"}.
                    strRyoKbn = .Nodes(i).Tag.ToString.Split
                    If CType(strRyoKbn(1), Double) = prm_sho_no Then
                        Call subNodeSelect(.Nodes(i))
                        ' Setting SelectedNode raises AfterSelect, which runs subNodeSelect for
                        ' the same node again.
                        trvTkt.SelectedNode = .Nodes.Item(i)
                        Exit For
                    End If
                Next

                '読込後スクロールと選択を行なう
                If prm_ryo_no > 0 Then
                    ' Linear scan of the No column; Integer.Parse raises on a row whose No text is
                    ' empty.
                    For j = 0 To Me.spdListRyo.Prp_RowCnt - 1
                        intRNo = Integer.Parse(Me.spdListRyo.fncGetText(j, e_col_no.no, True))

                        If intRNo = prm_ryo_no Then
                            ' Goes through the hover handler, so details show only in the modes it
                            ' accepts.
                            Call spdListRyo_evtMouseMove(j)
                            Call Me.spdListRyo.subSetActiveRow(j)
                            Me.spdListRyo.subSetTopRow(j)
                            Exit For
                        End If
                    Next j
                End If
            End With
            ' Leaves search-all off even when no child matched.
            Me.chkSerchAll.Checked = False
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the dish list from the current filters. The WHERE text is written with the M_料理.
    ''' prefix and rewritten to RM. just before the query. The result has one row per food line;
    ''' consecutive rows with the same BRAKE_KEY form one dish, written as one list row by
    ''' subSetRyoriRow when the key changes and once more after the loop. Afterwards the first row
    ''' is selected, both count events are raised and column widths are recalculated.
    ''' </summary>
    Protected Sub subOvrRead()
        Try
            Dim db As New clsDbMain
            Dim strRyoKbn As String = ""   '現在入っている料理区分
            Dim strMeisyo As String = ""   '現在入っている料理名称
            Dim strChoZai As String = ""   '現在入っている調理済材料名
            Dim strStr As String = ""      '現在入っている文字列
            Dim strCikuMark As String = "" '蓄積マーク
            Dim cikuMark2 As String = ""    '蓄積マーク２
            Dim strNowRyoKbn As String = "" '現在データの料理区分
            Dim strNowMeisyo As String = "" '現在データの料理名称
            Dim strNowArl As String = ""    '現在データのアレルギー文字(表示用)
            Dim strNowChoZai As String = "" '現在データの調理済材料名
            Dim strNowStr As String = ""    '現在データの文字列
            Dim strNowLvlGrp As String = "" 'アレルギーレベルグループ
            Dim strTkt As String = ""       '調理形態大分類
            Dim daWork As DataTable
            Dim strInsSql As String = ""
            Dim strSql As String = ""
            Dim strSerchSql As String = ""
            Dim strSubSql As String = ""
            Dim strZyoken As String = ""
            Dim i As Integer
            Dim j As Integer
            Dim strListBuf As String
            Dim intNowRyoKbn As Integer = 0    '現在データの料理区分CNT
            Dim intNowShn As Integer = 0    '現在データの食品CNT
            Dim intNowRecCnt As Integer = 0    '現在レコードの食品CNT
            Dim intRow As Integer = 0
            Dim intKari As Integer = 0      '仮の数
            Dim strWork() As String = Nothing
            Dim intEiyou() As Decimal
            Dim lngEiyousum As Double
            Dim dtLevDisp As DataTable
            Dim intLevDisp As Integer

            strSerchSql = ""
            strSql = ""
            strInsSql = ""
            strSubSql = ""

            Me.Cursor = Cursors.WaitCursor

            ' Clears the food list first so foods of the previous dish are not left showing.
            Call Me.spdListShn.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す
            ' Reset so search-all is treated as a 大分類-level list for headers and widths.
            pri_tkt = "0"
            If Me.chkSerchAll.Checked Then
                ' Search-all: every dish with 食種区分 "0" and 代替番号 0, whatever its category.
                strSerchSql = "M_料理.食種区分 = {0} "  '料理
                strSerchSql = strSerchSql &
                                "AND M_料理.代替番号 = {1} " '料理
                strSerchSql = String.Format(strSerchSql, pri_cnsRyoShokushuKbn, "0")
            Else
                '検索文字列設定
                'tag(0)大分類 tag(1)小分類
                strWork = pri_active_node.Tag.ToString.Split(Chr(9))
                strTkt = strWork(0)
                pri_tkt = strWork(1)

                strSerchSql = "M_料理.調理形態大分類 = " & strTkt
                If Not pri_tkt = "0" Then
                    strSerchSql = strSerchSql &
                                    " AND M_料理.調理形態小分類 = " & pri_tkt
                End If
                strSerchSql = strSerchSql &
                                " AND M_料理.食種区分 = 0"
                strSerchSql = strSerchSql &
                                " AND M_料理.代替番号 = 0 "
            End If

            'スプレッドの調理形態項目見出し切り替え
            Call spdListRyo.subSetColHeadInf(e_col_no.key, e_col_no.memo,
                                             If(pri_tkt = "0", "調理形態", "メモ"), Nothing, Nothing, 0, 0.0F, Nothing, False)

            'モードによる分岐
            Select Case _Prp_RyoriSelMode
                ' No radio or text condition in these two modes.
                Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                    clsEnum.e_ryo_sel_mode.kanri_move
                Case Else
                    'ラジオボタンによる検索
                    '材料区分
                    If Me.uscRdoZai.Prp_BtnSelectedIdx > 0 Then
                        strSubSql = strSubSql &
                                        String.Format("AND M_料理.材料区分 = {0} ", Me.uscRdoZai.Prp_BtnSelectedIdx)
                    End If
                    '料理区分
                    If Me.uscRdoRyoKbn.Prp_BtnSelectedIdx > 0 Then
                        strSubSql = strSubSql &
                                        String.Format("AND M_料理.料理区分 = {0} ", Me.uscRdoRyoKbn.Prp_BtnSelectedIdx)
                    End If
                    '検索文字列
                    strStr = db.fncStzSql(Me.txtSerchText.Text.Trim).Replace("%", "％").Replace("_", "＿")
                    '料理名のみ検索
                    If uscRdoRyoShn.Prp_rdoSelectedIdx = e_serchstr_kbn.ryori AndAlso
                        strStr.Length > 0 Then
                        'かなと普通の両方検索するように変更
                        strSubSql = strSubSql & String.Format("AND (M_料理.料理名 + ' ' LIKE '%{0}%' OR M_料理.料理名かな + ' ' LIKE '%{0}%') ", strStr)
                    End If

                    '食品名検索の場合料理明細と結合しテーブルを引いて表示する
                    If uscRdoRyoShn.Prp_rdoSelectedIdx = e_serchstr_kbn.shokuhin AndAlso
                        strStr.Length > 0 Then
                        ' Food-name search keeps a dish when one of its 料理明細 lines joins to an
                        ' M_食品 row whose 呼び名 or ひらがな contains the text; the subquery is correlated
                        ' on RM's five key columns. The text went through fncStzSql and had % and
                        ' _ replaced by full-width forms, so those characters no longer act as
                        ' LIKE wildcards.
                        strInsSql = "AND EXISTS ( "

                        strInsSql = strInsSql & " SELECT * FROM M_料理明細 EST INNER JOIN M_食品 ON M_食品.食品群 = EST.食品群 AND M_食品.食品コード = EST.食品コード AND M_食品.食品枝番 = EST.食品枝番 " & System.Environment.NewLine
                        strInsSql = strInsSql & " WHERE RM.調理形態大分類=EST.調理形態大分類 AND RM.調理形態小分類=EST.調理形態小分類 " & System.Environment.NewLine
                        strInsSql = strInsSql & "   AND RM.食種区分=EST.食種区分 AND RM.代替番号=EST.代替番号 AND RM.料理番号=EST.料理番号 " & System.Environment.NewLine
                        strInsSql = strInsSql & "   AND (M_食品.呼び名 + ' ' LIKE '%{0}%' OR M_食品.ひらがな + ' ' LIKE '%{0}%') ) " & System.Environment.NewLine

                        ' Both {0} placeholders take the same text.
                        strInsSql = String.Format(strInsSql, strStr)

                        strSubSql = strSubSql + strInsSql
                    End If
            End Select
            strSerchSql = strSerchSql + strSubSql

            '代替検索
            If pnlDaigaeSerch.Visible = True Then
                ' Applied only while pnlDaigaeSerch is visible: chkDaigaeAri unchecked adds NOT
                ' EXISTS (dishes without an M_料理代替 row), chkDaigaeNasi unchecked adds EXISTS; both
                ' unchecked combine into an empty list, both checked add nothing.
                Dim strDaigaeSql As String = ""
                strDaigaeSql = " EXISTS "
                strDaigaeSql = strDaigaeSql + "  (SELECT 1 FROM M_料理代替 RD "
                strDaigaeSql = strDaigaeSql + "          WHERE RD.調理形態大分類 = RM.調理形態大分類 "
                strDaigaeSql = strDaigaeSql + "            AND RD.調理形態小分類 = RM.調理形態小分類 "
                strDaigaeSql = strDaigaeSql + "            AND RD.食種区分 = RM.食種区分 "
                strDaigaeSql = strDaigaeSql + "            AND RD.代替番号 = RM.代替番号 "
                strDaigaeSql = strDaigaeSql + "            AND RD.料理番号 = RM.料理番号) "

                If chkDaigaeAri.Checked = False Then
                    strSerchSql = strSerchSql + " AND NOT " & strDaigaeSql
                End If
                If chkDaigaeNasi.Checked = False Then
                    strSerchSql = strSerchSql + " AND " & strDaigaeSql
                End If
            End If

            '料理データを読み込む
            daWork = db.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei3, pro_EiyoSelectSql, strSerchSql.Replace("M_料理.", "RM."), , pri_koduke_base)

            Try
                '表示用編集
                strChoZai = ""
                strNowChoZai = ""
                intNowRecCnt = 0
                i = 0
                strCikuMark = ""
                strNowLvlGrp = ""
                '初期件数
                strNowStr = ""

                ' The first row's key seeds the break key so the first row does not close an empty
                ' dish.
                If daWork.Rows.Count > 0 Then
                    strNowStr = daWork.Rows(0)("BRAKE_KEY")
                End If

                Select Case _Prp_RyoriSelMode
                    ' In kanri_nmchg and kanri_move the list is pre-sized to 600 numbered rows
                    ' with placeholder keys, and each dish later lands on row 料理番号 − 1, so numbers
                    ' without a dish stay as empty rows; bytImage covers every row up front.
                    Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                         clsEnum.e_ryo_sel_mode.kanri_move
                        '初期化
                        spdListRyo.subSetListDataInit(600, -1, 0, 0, 0)
                        spdListRyo.subSetAutoNo(e_col_no.no, 0)

                        ' Placeholder key per row: 大分類, 小分類, "0", "0", row number, five fields
                        ' like a real key.
                        For intRow = 1 To Me.spdListRyo.Prp_RowCnt
                            '調理形態大，調理形態小，料理順
                            strListBuf = strTkt & Chr(9) & pri_tkt & Chr(9) & "0"
                            'アレルギーレベルのダミーデータを格納
                            strListBuf = strListBuf & Chr(9) & "0" & Chr(9) & intRow.ToString
                            Call spdListRyo.subSetValue(intRow - 1, e_col_no.key, strListBuf)
                        Next

                        '行でループさせているのでテーブルの件数確保
                        ReDim bytImage(spdListRyo.Prp_RowCnt - 1)

                    ' Other modes start empty; rows and bytImage grow as dishes are written.
                    Case Else
                        Call spdListRyo.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す
                        bytImage = Nothing
                End Select

                ' One running total per main nutrient.
                ReDim intEiyou(pro_main_eiyoka.Length - 1)
                pri_row_to_shnname.Clear()
                pri_row_to_eiyoka.Clear()

                Dim strShnNm As New System.Text.StringBuilder

                '料理一覧に表示
                For i = 0 To daWork.Rows.Count - 1
                    ' Rows with 個付番号 0 decide dish breaks and add food names; other rows only add
                    ' nutrients to the dish being collected. When BRAKE_KEY changes, row i − 1
                    ' closes the previous dish: for keys A, A, B, row 2 writes dish A from row 1
                    ' with 2 foods to list row 0, then names and totals restart for B.
                    If daWork.Rows(i)("個付番号") = 0 Then
                        'BRAKE_KEYを比較して表示するかしないかを決定
                        If strNowStr <> daWork.Rows(i)("BRAKE_KEY") Then
                            'BRAKE_KEY が異なったら行追加
                            strNowStr = daWork.Rows(i)("BRAKE_KEY")

                            '切り替わったところで「1行前のレコード」をもとに設定（複合食品対応）
                            Call subSetRyoriRow(db, daWork.Rows(i - 1), i - 1, intNowShn, intNowRecCnt, strCikuMark, strShnNm.ToString, intEiyou)

                            ' Accumulators restart for the dish whose first row is i.
                            strShnNm.Length = 0
                            strShnNm.Clear()
                            intNowRecCnt = 0
                            intEiyou = Nothing
                            ReDim intEiyou(pro_main_eiyoka.Length - 1)
                            strCikuMark = ""

                            ' List row the next dish will take.
                            intNowShn = intNowShn + 1
                        End If

                        '印 複合品かつアレルギーなのかを考慮
                        If daWork.Rows(i)("アレルギーフラグ") = 1 OrElse
                            daWork.Rows(i)("複合食品アレルギーフラグ") = 1 Then
                            strCikuMark = clsShard.pub_strAryMark
                            strChoZai = clsShard.pub_strAryMark
                        Else
                            ' Two spaces stand in place of the mark on unmarked lines.
                            strChoZai = "  "
                        End If

                        ' Tab-separated so subSetListShn can split them back into rows.
                        If intNowRecCnt > 0 Then
                            strShnNm.Append(vbTab)
                        End If

                        strShnNm.Append(strChoZai).Append(daWork.Rows(i)("呼び名"))
                        intNowRecCnt = intNowRecCnt + 1
                    End If

                    '栄養価を加算
                    For intKari = 0 To pro_main_eiyoka.Length - 1
                        ' Column name is "栄養価" followed by the nutrient number from
                        ' pro_main_eiyoka; number 3 reads column 栄養価3.
                        intEiyou(intKari) += daWork.Rows(i)("栄養価" & pro_main_eiyoka(intKari))
                    Next
                Next

                'レコードが存在する時点で表示
                If daWork.Rows.Count > 0 Then
                    '最後の行の処理を実施
                    j = daWork.Rows.Count - 1

                    Call subSetRyoriRow(db, daWork.Rows(j), j, intNowShn, intNowRecCnt, strCikuMark, strShnNm.ToString, intEiyou)
                End If

            Finally
                'DB切断
                If Not IsNothing(daWork) Then daWork.Dispose()
            End Try

            ' After a non-empty read the first row becomes active and its details are shown: kanri
            ' modes go through the cell-click path with blnReadAfter True, keeping any block
            ' selection and raising evtRyoriSelect; other modes go through the hover path.
            If Me.spdListRyo.Prp_RowCnt > 0 Then
                Me.spdListRyo.subSetActiveRow(0)
                Me.spdListRyo.subSetTopRow(0)

                Select Case _Prp_RyoriSelMode
                    Case clsEnum.e_ryo_sel_mode.kanri,
                        clsEnum.e_ryo_sel_mode.kanri_nmchg,
                        clsEnum.e_ryo_sel_mode.kanri_move

                        '複数選択可能モード読み込み終了時には
                        '個別選択と別にセルクリックを発生させる
                        Call Me.spdListRyo_evtCellClick(0, 0, False, True)
                    Case Else
                        '先頭を選択中にする focus を離して選択中状態を確保
                        Call Me.spdListRyo_evtMouseMove(0)
                End Select

                '料理件数表示
                Me.lblRyoCnt.Text = Me.spdListRyo.Prp_RowCnt.ToString & " 件"

                'フォーカスを置く場所
                Me.spdListRyo.TabStop = True
            Else
                '写真削除
                picPicture.BackgroundImage = Nothing

                '栄養価非表示
                Me.uscEiyokaMain.subSetEiyouka(0, 0, 0, 0, 0, 0)
                '件数
                Me.lblRyoCnt.Text = "0 件"

                'フォーカスを置く場所
                Me.spdListRyo.TabStop = False
                '食品も削除
                Call spdListShn.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す
            End If

            ' Both events carry the same count.
            RaiseEvent evtRowCountChanged(Me.spdListRyo.Prp_RowCnt)
            RaiseEvent evtRyoriRead(Me.spdListRyo.Prp_RowCnt)


            '幅を再計算
            Call subSetColWidth()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            '一覧実行フラグ解除
            Me.spdListRyo.subSetExecFlg(False)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes one dish to the list and caches its food names and nutrient totals by row. prm_row_no
    ''' is the running dish count and prm_shn_cnt the number of food lines; in kanri_nmchg and
    ''' kanri_move the row comes from 料理番号 instead.
    ''' </summary>
    Private Sub subSetRyoriRow(ByVal prm_db As clsDbMain, ByVal prm_dr As DataRow, ByVal prm_rec_no As Integer, ByVal prm_row_no As Integer, ByVal prm_shn_cnt As Integer, ByVal prm_ryo_arl_mark As String, ByVal prm_shn_name As String, ByVal prm_eiyoka() As Decimal)
        Dim row_no As Integer = 0
        Dim key As System.Text.StringBuilder
        Dim mark As String = If(prm_ryo_arl_mark.Length > 0, prm_ryo_arl_mark, ChrW(&H3000))
        Dim img_fl_nm As String = ""
        Dim i_index As Integer = 0

        key = New System.Text.StringBuilder
        key.Length = 0
        key.Clear()

        Select Case _Prp_RyoriSelMode
            Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                    clsEnum.e_ryo_sel_mode.kanri_move

                ' 料理番号 7 goes to row 6 of the pre-sized list.
                row_no = prm_dr("料理番号") - 1

            Case Else
                ' Row count grows one at a time; bytImage keeps one slot more than the rows
                ' written, so after row 0 its length is 2.
                row_no = prm_row_no

                'データ行追加
                spdListRyo.subSetRowCnt(prm_row_no + 1)

                'データ行追加
                ReDim Preserve bytImage(prm_row_no + 1)

        End Select

        With prm_dr
            Call spdListRyo.subSetValue(row_no, e_col_no.no, .Item("料理番号").ToString)
            Call spdListRyo.subSetText(row_no, e_col_no.ryo_nm, .Item("料理名"))
            Call spdListRyo.subSetText(row_no, e_col_no.tkt_nm, .Item("調理形態表示名"))

            '大選択時は小分類名表示
            'メモ欄に小分類名表示
            If pri_tkt = "0" Then
                Call spdListRyo.subSetText(row_no, e_col_no.memo, .Item("調理形態表示名"))
            Else
                Call spdListRyo.subSetText(row_no, e_col_no.memo, .Item("メモ"))
            End If

            ' Key text: five tab-separated fields in e_key order; the cell-click handler splits it
            ' into select_inf and the fncGet functions return it to the host.
            key.Append(.Item("調理形態大分類")).Append(vbTab).Append(.Item("調理形態小分類")).Append(vbTab).Append(.Item("食種区分"))
            key.Append(vbTab).Append(.Item("代替番号")).Append(vbTab).Append(.Item("料理番号"))

            Call Me.spdListRyo.subSetText(row_no, e_col_no.key, key.ToString)
            ' Food-line count kept in the tag of column 0 and read back as mei_cnt on click.
            Call spdListRyo.subSetTag(row_no, 0, prm_shn_cnt)

            img_fl_nm = .Item("イメージファイル名")

            ' Image bytes are fetched row by row during the read, so a read loads the image of
            ' every listed dish that has one.
            If img_fl_nm.Length > 0 Then
                Call spdListRyo.subSetText(row_no, e_col_no.image, img_fl_nm)
                bytImage(row_no).bt = prm_db.fncGetImageByte(img_fl_nm)
            End If

            '栄養価
            key.Length = 0
            key.Clear()
            For i_index = 0 To prm_eiyoka.Length - 1

                If i_index > 0 Then
                    key.Append(vbTab)
                End If

                key.Append(prm_eiyoka(i_index).ToString)
            Next

            '行に該当する栄養価と食品名を一時的に保持
            pri_row_to_eiyoka(row_no) = key.ToString
            pri_row_to_shnname(row_no) = prm_shn_name
        End With
    End Sub

    ''' <summary>
    ''' Fills spdListShn with one row per cached food name of the given list row; a negative row
    ''' only clears it.
    ''' </summary>
    Private Sub subSetListShn(ByVal prm_intRow As Integer)
        Try
            Dim db As New clsDbMain
            Dim strRyoKey() As String
            Dim strShokuhin() As String
            Dim strns As String = ""
            Dim i As Integer

            If prm_intRow < 0 Then
                spdListShn.subSetListDataInit(0, -1, 0, 0, 0)     '行を削除
                Exit Sub
            End If

            ' The exec flag is raised while filling and dropped in Finally.
            spdListShn.subSetExecFlg(True)
            '料理選択読込み時、下段に食品一覧で選択行に使われるデータを表示

            strRyoKey = spdListRyo.fncGetText(prm_intRow, e_col_no.key, True).Split(Chr(9))
            ' The row must have been written by subSetRyoriRow; a missing entry comes back as
            ' Nothing, and Split on it raises, surfacing as ThrowException.
            strShokuhin = pri_row_to_shnname(prm_intRow).Split(vbTab)

            Call spdListShn.subSetListDataInit(strShokuhin.Length, -1, 0, 0, 0)
            spdListShn.subSetAutoNo(e_col_no_mei.no, 0)
            For i = 0 To strShokuhin.Length - 1
                spdListShn.subSetValue(i, e_col_no_mei.shn_nm, strShokuhin(i))
            Next

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            '食品一覧実行フラグ解除
            Me.spdListShn.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to a node selection: clears picture, nutrients and count, records the node and reads
    ''' its dishes. A 大分類 node (second Tag field "0") is expanded and read at that level, except in
    ''' kanri_nmchg and kanri_move where the list stays empty. A 小分類 node is read, and for sisetsu
    ''' in those two modes may also run the exact-match name search.
    ''' </summary>
    Private Sub subNodeSelect(ByVal prm_node As TreeNode)
        pri_node_sel_flg = True
        Try

            'ノードを選択した場合図と栄養価を初期化
            picPicture.BackgroundImage = Nothing

            uscEiyokaMain.subSetEiyouka(0, 0, 0, 0, 0, 0)
            Me.lblRyoCnt.Text = "0 件"

            Me.spdListRyo.TabStop = False
            'すべて検索から調理形態をクリックした場合、すべて検索のチェックボックスを戻す
            Me.chkSerchAll.Checked = False

            '現在データのノードを退避
            pri_active_node = prm_node

            Dim blnSub_flg As Boolean = False

            '調理形態大小分類情報を得る
            If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                ' Tag fields are converted to Integer on assignment; only sisetsu keeps them for
                ' the name search.
                pri_chouri_dai = prm_node.Tag.ToString.Split(Chr(9))(0)
                pri_chouri_sho = prm_node.Tag.ToString.Split(Chr(9))(1)
            End If

            If prm_node.Tag.ToString.Split(Chr(9))(1) = "0" Then
                'データ件数クリア
                Call spdListRyo.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す

                '件数クリア
                Call spdListShn.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す

                'クリック時サブノードが閉じている場合開く
                If prm_node.IsExpanded = False Then
                    ' Opens a closed group; an open one stays open.
                    prm_node.Toggle()
                End If

                Select Case _Prp_RyoriSelMode
                    Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                         clsEnum.e_ryo_sel_mode.kanri_move
                        If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                            btnRyoNameSearch.Enabled = False
                        End If
                        ' No read happens here, so the host is told the count of the just-cleared
                        ' list.
                        RaiseEvent evtRowCountChanged(Me.spdListRyo.Prp_RowCnt)
                    Case Else
                        Call subOvrRead()
                End Select
            Else
                blnSub_flg = True

                Call subOvrRead()

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    Select Case _Prp_RyoriSelMode
                        Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                             clsEnum.e_ryo_sel_mode.kanri_move
                            ' Puts the list on the dish named in txtRyoNameSearch within this 小分類.
                            If pri_flg_Serch Then subRyoNameSearch(pri_chouri_dai, pri_chouri_sho, True)
                            btnRyoNameSearch.Enabled = True
                    End Select
                End If
            End If

        Finally
            ' Cleared even when the read fails.
            pri_node_sel_flg = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows one list row's details, food list, nutrient totals and picture, all from the caches
    ''' filled by subOvrRead. A row with no cached totals shows zeros and an empty food list.
    ''' </summary>
    Private Sub subRyoriSelected(ByVal prm_intRow As Integer)
        Try
            Dim sngEiyou() As Double
            Dim strKari As String
            Dim strEiyou() As String
            Dim i As Integer
            Dim OBJ As clsCommon
            Dim img As System.Drawing.Image

            ' The Hashtable returns Nothing for a row never written, such as an empty numbered row
            ' in kanri_nmchg or kanri_move.
            If pri_row_to_eiyoka(prm_intRow) Is Nothing Then
                uscEiyokaMain.subSetEiyouka({"0", "0", "0", "0", "0", "0"})
                Call Me.spdListShn.subSetListDataInit(0, -1, 0, 0, 0)          '表示を消す
            Else
                '食品一覧表示(一覧行指定)
                subSetListShn(prm_intRow)

                ' The panel takes six values; the loop expects at most six cached totals, and any
                ' it does not fill stay 0.
                ReDim sngEiyou(5)
                '栄養価
                strKari = pri_row_to_eiyoka(prm_intRow)
                strEiyou = strKari.Split(Chr(9))

                For i = 0 To strEiyou.Length - 1
                    ' Val reads the text with a period as decimal mark and gives 0 for text it
                    ' cannot read.
                    sngEiyou(i) = Val(strEiyou(i))
                Next i
                uscEiyokaMain.subSetEiyouka(sngEiyou(0), sngEiyou(1), sngEiyou(2), sngEiyou(3), sngEiyou(4), sngEiyou(5))


                '画像ディレクトリ
                pri_strPicDirNm = pri_Key.pic_dir
                'ディレクトリ末尾に"\"が無い場合付加する
                If Not pri_strPicDirNm.Substring(pri_strPicDirNm.Length - 1) = "\" Then pri_strPicDirNm = pri_strPicDirNm & "\"

                ' No bytes: the picture is cleared and the image it held is disposed.
                If IsNothing(bytImage(prm_intRow).bt) OrElse
                    bytImage(prm_intRow).bt.Length = 0 Then
                    '写真削除
                    Dim oldImg As System.Drawing.Image = picPicture.BackgroundImage
                    Me.picPicture.BackgroundImage = Nothing
                    If oldImg IsNot Nothing Then oldImg.Dispose()
                    pri_img = Nothing
                Else
                    ' The new image is set before the old one is disposed, so the box never holds
                    ' a disposed image; the decoded source is disposed once both copies exist.
                    OBJ = New clsCommon
                    img = OBJ.ByteArrayToImage(bytImage(prm_intRow).bt)
                    Me.pri_img = New Bitmap(img)
                    Dim oldImg As System.Drawing.Image = picPicture.BackgroundImage
                    picPicture.BackgroundImage = New Bitmap(img, picPicture.Width, picPicture.Height)
                    If oldImg IsNot Nothing Then oldImg.Dispose()
                    img.Dispose()
                End If
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Switches between the 大分類 layout (No hidden, name 305 wide, 調理形態 shown) and the 小分類 layout
    ''' (No shown, name 275 wide, memo shown), less the vertical scroll bar width; with a 17-pixel
    ''' bar the name column is 288 or 258.
    ''' </summary>
    Private Sub subSetColWidth()
        Dim intVclSrlBarWidth As Integer
        Dim i_col_cnt As Integer

        intVclSrlBarWidth = Me.spdListRyo.fncGetVclSrlBarWidth
        i_col_cnt = 0

        If pri_tkt = "0" Then
            '大選択の場合調理形態表示
            Me.spdListRyo.subSetColVisible(e_col_no.no, e_col_no.no, False)
            Me.spdListRyo.subSetColWidth(e_col_no.ryo_nm, e_col_no.ryo_nm, 305 - intVclSrlBarWidth)
            Me.spdListRyo.subSetColVisible(e_col_no.tkt_nm, e_col_no.tkt_nm, True)
            Me.spdListRyo.subSetColVisible(e_col_no.memo, e_col_no.memo, False)
        Else
            '小選択の場合メモ表示
            Me.spdListRyo.subSetColVisible(e_col_no.no, e_col_no.no, True)
            Me.spdListRyo.subSetColWidth(e_col_no.ryo_nm, e_col_no.ryo_nm, 275 - intVclSrlBarWidth)
            Me.spdListRyo.subSetColVisible(e_col_no.tkt_nm, e_col_no.tkt_nm, False)
            Me.spdListRyo.subSetColVisible(e_col_no.memo, e_col_no.memo, True)
        End If
        ' The other two columns go back to their default widths.
        Me.spdListRyo.subSetColWidth(e_col_no.tkt_nm, e_col_no.tkt_nm, pro_def_col_width(e_col_no.tkt_nm))
        Me.spdListRyo.subSetColWidth(e_col_no.memo, e_col_no.memo, pro_def_col_width(e_col_no.memo))
    End Sub

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：料理名検索起動                                                                                   '
    '----------------------------------------------------------------------------------------------------------'
    Private Sub subRyoNameSearch(ByVal prm_intChouri_Dai As Integer, ByVal prm_intChouri_Sho As Integer, Optional prm_blnAllMatch As Boolean = False)
        ' Two modes. Step mode (prm_blnAllMatch False) moves to the hit following the active row
        ' in category and number order, wrapping around. Exact mode finds the hit in the given 大分類
        ' and 小分類 whose name equals the text. Hits are cached in pri_RyoriInfo and reused while
        ' the term stays the same in step mode. The list is positioned on row 料理番号 − 1, which
        ' matches the pre-sized layout of kanri_nmchg and kanri_move.
        Try
            Dim blnFindData As Boolean = False
            Dim db As New clsDbMain
            Dim strChouriMei As String
            Dim strFilter As String = ""
            Dim strSort As String = ""
            Dim strSql As String = ""
            Dim intDai_Now As Integer = 0
            Dim intSho_Now As Integer = 0
            Dim intNo_Now As Integer = 0
            Dim dt As DataTable

            Dim i_index As Integer = 0

            'SQL方式検索
            strChouriMei = db.fncStzSql(txtRyoNameSearch.Text.Trim).Replace("%", "％").Replace("_", "＿")
            ' Both {0} take the search text; it is matched against the name or the かな name, each
            ' with a space appended.
            strFilter = "WHERE (料理名 + ' ' LIKE '%{0}%' OR 料理名かな + ' ' LIKE '%{0}%') " '料理
            ' Step mode relies on this order.
            strSort = "ORDER BY 調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号 "
            strSql = ""

            '調理中
            intDai_Now = 0
            intSho_Now = 0
            intNo_Now = 0

            ' Stops list reactions; the Finally lifts this also after the early exit for an empty
            ' term.
            Call spdListRyo.subSetExecFlg(True)              '一覧の動作を停止

            '料理名無しは検索対象外
            If strChouriMei = "" Then Exit Sub

            '検索単語が変わったら新規検索
            If prm_blnAllMatch = False AndAlso
                pri_ryoname_bk = strChouriMei Then
            Else
                ' Slot 0 stays empty so hit numbers start at 1.
                Erase pri_RyoriInfo
                ReDim pri_RyoriInfo(0)
                pri_RyoriCnt = 0
                strFilter = String.Format(strFilter, strChouriMei)

                strSql = "SELECT 調理形態大分類, 調理形態小分類, 料理番号, 料理名 " & System.Environment.NewLine
                strSql = strSql & "FROM M_料理 " & System.Environment.NewLine
                strSql = strSql & strFilter & System.Environment.NewLine
                strSql = strSql & strSort

                dt = db.fncGetQueryData(strSql)
                Try
                    '検索対象データをメモリに保持(データ量が少ない前提)
                    pri_RyoriCnt = dt.Rows.Count
                    For i_index = 0 To dt.Rows.Count - 1
                        With dt.Rows(i_index)
                            ' The array grows one slot per row and ends with length count + 1.
                            ReDim Preserve pri_RyoriInfo(i_index + 1)
                            pri_RyoriInfo(i_index + 1).intChouriDai = Integer.Parse(.Item("調理形態大分類"))
                            pri_RyoriInfo(i_index + 1).intChouriSho = Integer.Parse(.Item("調理形態小分類"))
                            pri_RyoriInfo(i_index + 1).intRyoriNo = Integer.Parse(.Item("料理番号"))
                            pri_RyoriInfo(i_index + 1).strRyoriNm = .Item("料理名").ToString.Trim
                        End With
                    Next
                Finally
                    If Not IsNothing(dt) Then dt.Dispose()
                End Try
            End If
            '料理名検索　完全一致から調べ始める
            If prm_blnAllMatch = True Then
                ' Exact mode takes the first hit with matching category and whole name; if there
                ' is none the index stays 0.
                pri_index_seach = 0
                For i_index = 1 To pri_RyoriCnt
                    With pri_RyoriInfo(i_index)
                        If .intChouriDai = prm_intChouri_Dai And
                            .intChouriSho = prm_intChouri_Sho And
                            .strRyoriNm = strChouriMei Then
                            pri_index_seach = i_index
                            blnFindData = True
                            Exit For
                        End If
                    End With
                Next
            Else
                '検索最後まで検索中の場合、もう一回
                If pri_RyoriCnt = pri_index_seach Then
                    ' After the last hit, the next step wraps to the first.
                    pri_index_seach = 1
                Else
                    ' Current position: category from the active node, number from the active
                    ' row's No.
                    intDai_Now = pri_active_node.Tag.ToString.Split(Chr(9))(0)
                    intSho_Now = pri_active_node.Tag.ToString.Split(Chr(9))(1)
                    intNo_Now = spdListRyo.fncGetCellText(spdListRyo.fncGetActiveRowIndex(), e_col_no.no, True)

                    ' Picks the first hit placed after the current position by the three
                    ' conditions. pri_index_seach is set one ahead and stepped back on a match;
                    ' without a match it ends at count + 1 and wraps to 1. At (2, 1, No 5) with
                    ' hits (1,3,2), (2,1,5), (2,1,8), hits 1 and 2 fail and hit 3 is chosen.
                    For i_index = 1 To pri_RyoriCnt
                        pri_index_seach = i_index + 1

                        If (pri_RyoriInfo(i_index).intChouriDai >= intDai_Now And
                            pri_RyoriInfo(i_index).intChouriSho >= intSho_Now And
                            pri_RyoriInfo(i_index).intRyoriNo > intNo_Now) OrElse
                            (pri_RyoriInfo(i_index).intChouriDai >= intDai_Now And
                            pri_RyoriInfo(i_index).intChouriSho > intSho_Now) OrElse
                            pri_RyoriInfo(i_index).intChouriDai > intDai_Now Then
                            pri_index_seach = pri_index_seach - 1
                            Exit For
                        End If
                    Next

                    If pri_index_seach > pri_RyoriCnt Then
                        pri_index_seach = 1
                    End If
                End If

                blnFindData = True
            End If

            If pri_RyoriCnt > 0 Then
                ' With pri_index_seach 0 this reads the empty slot. blnFindData is False, so
                ' nothing moves.
                With pri_RyoriInfo(pri_index_seach)
                    If blnFindData Then
                        If Not prm_blnAllMatch Then
                            ' The tree is rebuilt only when the hit lies in a different category
                            ' from the one shown. Hits in the shown category just move within the
                            ' current list.
                            If pri_chouri_dai = .intChouriDai AndAlso
                                pri_chouri_sho = .intChouriSho Then
                                'ツリー更新無し
                            Else
                                ' Expands the tree to the hit's category with pri_flg_Serch off,
                                ' so subNodeSelect does not start another search; the top node
                                ' index is taken as 大分類 − 1, which needs top nodes ordered 1, 2, 3
                                ' without gaps.
                                pri_flg_Serch = False
                                subTrvInitTenkai(.intChouriDai - 1, .intChouriSho, .intRyoriNo)
                                pri_flg_Serch = True
                            End If
                        End If

                        ' Row 料理番号 − 1 is scrolled to the top and made active.
                        spdListRyo.subSetTopRow(.intRyoriNo - 1)
                        spdListRyo.subSetActiveRow(.intRyoriNo - 1)
                        '料理選択時と同じ処理（再表示）を行う
                        subRyoriSelected(.intRyoriNo - 1)
                    End If
                End With
            Else
                ' Exact searches give no message; only the button search reports that nothing was
                ' found.
                If Not prm_blnAllMatch Then
                    'ShowMessage([Msg番号],[Msgﾊﾟﾗﾒｰﾀ1],[Msgﾊﾟﾗﾒｰﾀ2],[MsgﾎﾞﾀﾝPtn],[MsgIcon],[FocusPtn],[TboFocus],[RED指定])
                    Dim strTitle As String
                    ' The title is the parent form's text after its last "-"; without "-" the
                    ' whole text is used.
                    strTitle = Me.ParentForm.Text.Substring(Me.ParentForm.Text.LastIndexOf("-") + 1)
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, strTitle.Trim, "検索対象料理が存在しません。", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, "", False)
                End If
            End If
            ' A later search with the same term steps instead of querying.
            pri_ryoname_bk = strChouriMei
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            '一覧実行中フラグを落とす
            Call spdListRyo.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads with the current filters, then selects row 0 or the row active before, and repeats
    ''' on that row the selection step subOvrRead performs for row 0.
    ''' </summary>
    Public Sub subRyoriReload(Optional ByVal prm_active_row_change As Boolean = True)
        Try
            ' Captured before subOvrRead, which moves the active row to 0.
            Dim build_tryo_row_idx As Integer = If(prm_active_row_change,
                                                   0, spdListRyo.fncGetActiveRowIndex)

            '料理を再表示
            Call subOvrRead()

            If spdListRyo.Prp_RowCnt > 0 Then
                spdListRyo.subSetActiveRow(build_tryo_row_idx)

                Select Case _Prp_RyoriSelMode
                    Case clsEnum.e_ryo_sel_mode.kanri,
                        clsEnum.e_ryo_sel_mode.kanri_nmchg,
                        clsEnum.e_ryo_sel_mode.kanri_move

                        '複数選択可能モード読み込み終了時には
                        '個別選択と別にセルクリックを発生させる
                        Call Me.spdListRyo_evtCellClick(build_tryo_row_idx, 0, False, True)
                    Case Else
                        Call Me.spdListRyo_evtMouseMove(build_tryo_row_idx)
                End Select
            Else
                Call Me.spdListShn.subSetListDataInit(0, -1, 0, 0, 0)
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shows the given 大分類 and 小分類 with filters reset: the tree is expanded there, which reads the
    ''' list, and then the list is read once more.
    ''' </summary>
    Public Sub subRyoriReloadTkt(ByVal prm_tkt_dai As Integer, ByVal prm_tkt_sho As Integer)
        Try
            Dim bef_tkt_dai As Integer
            Dim i_index As Integer = 0

            '調理形態一覧を指定された状態に展開する

            '条件をリセット
            uscRdoRyoKbn.Prp_BtnSelectedIdx = 0
            ' Index 0 matches neither search type, so no text condition. Clearing the text or
            ' unchecking chkSerchAll raises their handlers when the value actually changes, which
            ' can read before the expansion below.
            uscRdoRyoShn.Prp_rdoSelectedIdx = 0
            txtSerchText.Text = ""
            chkSerchAll.Checked = False

            '調理形態一覧で選定を行う
            pri_tkt = prm_tkt_sho
            bef_tkt_dai = 0

            ' Holds each node's 大分類 code while scanning and the matching node's index once found,
            ' which is what subTrvInitTenkai takes.
            For i_index = 0 To trvTkt.Nodes.Count - 1
                bef_tkt_dai = trvTkt.Nodes(i_index).Tag.ToString.Split(Chr(9))(0)

                '今回の大分類と一致した場合大分類を展開する
                If bef_tkt_dai = prm_tkt_dai Then
                    bef_tkt_dai = i_index
                    Exit For
                End If
            Next

            '新しい展開を行う
            subTrvInitTenkai(bef_tkt_dai, prm_tkt_sho, 0)

            '料理を表示
            subOvrRead()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：選択されている料理情報の取得                                                                     '
    '         一覧で複数選択を行う時がある                                                                             '
    '  戻り値:選択行数                                                                                         '
    '----------------------------------------------------------------------------------------------------------'
    Public Function fncGetSelectRyoInfo(ByRef prm_strRyoInf() As String) As Integer
        ' Returns the number of selected rows that have a name and fills prm_strRyoInf with one
        ' string per row: the five key fields, the name and the image file name, tab-separated.
        ' Block selections are walked block by block; otherwise the active row is used. When
        ' nothing qualifies the array is Nothing.
        Try
            Dim intRow As Integer
            Dim i As Integer
            Dim blnReturn As Boolean
            Dim blckInf() As clsShard.srtListSelection
            Dim strRet As String = ""
            Dim strShrRet() As String = Nothing

            fncGetSelectRyoInfo = 0

            If spdListRyo.fncChkBlockSelected Then
                '複数選択されている場合
                blckInf = spdListRyo.fncGetSelection()
                For intRow = LBound(blckInf) To UBound(blckInf)
                    With blckInf(intRow)
                        For i = 0 To .row_cnt - 1
                            '料理名の無い行は対象外
                            If spdListRyo.fncGetText(.row_no + i, e_col_no.ryo_nm, True).Trim = "" Then
                            Else
                                ' The function's own return value serves as counter and next
                                ' index.
                                ReDim Preserve strShrRet(fncGetSelectRyoInfo)
                                strRet = spdListRyo.fncGetText(.row_no + i, e_col_no.ryo_nm, False)
                                strShrRet(fncGetSelectRyoInfo) = spdListRyo.fncGetText(.row_no + i, e_col_no.key, True) & vbTab & strRet & vbTab & spdListRyo.fncGetText(.row_no + i, e_col_no.image, True)
                                fncGetSelectRyoInfo = fncGetSelectRyoInfo + 1
                            End If
                        Next
                    End With
                Next
            Else
                Dim row_index As Integer = spdListRyo.fncGetActiveRowIndex

                ' -1 means there is no active row.
                If row_index > -1 Then
                    '複数選択でない時は現在アクティブセル上の値を返す
                    If spdListRyo.fncGetText(row_index, e_col_no.ryo_nm, True).Trim <> "" Then
                        ReDim strShrRet(0)
                        strRet = spdListRyo.fncGetText(row_index, e_col_no.ryo_nm, False)
                        strShrRet(0) = spdListRyo.fncGetText(row_index, e_col_no.key, True) & vbTab & strRet & vbTab & spdListRyo.fncGetText(row_index, e_col_no.image, True)
                        fncGetSelectRyoInfo = 1
                    End If
                End If
            End If

            prm_strRyoInf = strShrRet
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：現在選択されている料理情報の取得
    '         一覧で複数選択を行った時選択連番配列の先頭を返す                               '
    '  戻り値:選択行数                                                                                         '
    '----------------------------------------------------------------------------------------------------------'
    Public Function fncGetActiveRyoInfo(ByRef prm_strRyoInf As String) As Integer
        ' Returns 1 with the key, name and image name of one row, or 0 with an empty string. With
        ' a block selection the block's first row is used unless it is the active row, in which
        ' case its last row is; the block selection is then cleared.
        Try
            Dim intActiveRow As Integer
            Dim blckInf() As clsShard.srtListSelection
            Dim strRet As String
            Dim blnReturn As Boolean
            Dim strShrRet As String

            intActiveRow = spdListRyo.fncGetActiveRowIndex

            If spdListRyo.fncChkBlockSelected Then
                '選択が複数行の場合、選択の先頭を選択として処理する
                blckInf = spdListRyo.fncGetSelection()
                With blckInf(0)
                    ' Block rows 4–6 with row 4 active gives 6; with row 6 active it gives 4.
                    intActiveRow = If(.row_no = intActiveRow, (.row_no + .row_cnt - 1), .row_no)
                End With

                spdListRyo.subClearSelection()
            End If

            strShrRet = ""
            fncGetActiveRyoInfo = 0
            If intActiveRow > -1 Then
                strRet = spdListRyo.fncGetText(intActiveRow, e_col_no.ryo_nm, False)
                strShrRet = spdListRyo.fncGetText(intActiveRow, e_col_no.key, True) & vbTab & strRet & vbTab & spdListRyo.fncGetText(intActiveRow, e_col_no.image, True)
                'アクティブ行を移動し選択中にする
                spdListRyo.subSetActiveRow(intActiveRow)
                fncGetActiveRyoInfo = 1
            End If

            prm_strRyoInf = strShrRet
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------'
    ' 内容　：選択中の料理の画像を取得する
    ''----------------------------------------------------------------------------------------------------------'
    Public Function fncGetActivePic() As System.Drawing.Image
        ' The same Bitmap is returned until another row selection replaces it; Nothing after a row
        ' without image.
        fncGetActivePic = pri_img
    End Function

    ''' <summary>
    ''' Lets the host trigger a click on the active cell; with blnReadAfter False, kanri mode drops
    ''' the block selection.
    ''' </summary>
    Public Sub subRyoSel()
        Me.spdListRyo_evtCellClick(Me.spdListRyo.fncGetActiveRowIndex(), Me.spdListRyo.fncGetActiveColIndex(), False, False)
    End Sub

    ''' <summary>
    ''' Backing field read directly by the handlers; the setter assigns it only after laying out the
    ''' controls.
    ''' </summary>
    Private _Prp_RyoriSelMode As clsEnum.e_ryo_sel_mode
    <System.ComponentModel.DefaultValueAttribute(0), System.ComponentModel.Description("料理選択モードを取得・設定します。")> _
   Public Property Prp_RyoriSelMode() As clsEnum.e_ryo_sel_mode
        Get
            Return _Prp_RyoriSelMode
        End Get
        Set(ByVal value As clsEnum.e_ryo_sel_mode)
            ' Width given to the control at the end: 1000, or 630 for kanri_nmchg and kanri_move
            ' outside sisetsu. minSiz_l is the tree height those modes use.
            Dim minSiz_w As Integer = 1000
            Dim minSiz_l As Integer = 570

            ' Each set first restores the common visibility, so switching modes starts from the
            ' same base.
            pnlShn.Visible = True
            uscRdoRyoShn.Visible = True
            txtSerchText.Visible = True
            lblRyoCnt.Visible = True
            trvTkt.Enabled = True
            spdListRyo.Enabled = True

            '料理登録時専用部品は呼び元で設定する形とした為隠しとく
            Me.btnListSel.Visible = False
            Me.pnlDaigaeSerch.Visible = False

            Me.grpRyoNameSearch.Visible = False
            ' subOvrRead applies the 代替 filter only while this panel is visible.
            If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then Me.pnlDaigaeSerch.Visible = True
            Me.spdListRyo.Size = New Size(419, 544)

            ' Keeps change handlers from reading during the layout changes below.
            pri_load_flg = True

            Select Case value
                Case clsEnum.e_ryo_sel_mode.sel
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        trvTkt.Width = 181
                        grpSerch.Location = New Point(190, 7)
                        spdListRyo.Location = New Point(189, 137)
                    End If
                Case clsEnum.e_ryo_sel_mode.kanri
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        lblRyoCnt.Visible = False

                        trvTkt.Width = 120
                        grpSerch.Location = New Point(130, grpSerch.Location.Y)
                        spdListRyo.Location = New Point(129, spdListRyo.Location.Y)
                    End If
                Case clsEnum.e_ryo_sel_mode.kanri_nmchg,
                    clsEnum.e_ryo_sel_mode.kanri_move
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        pnlShn.Visible = True
                    Else
                        pnlShn.Visible = False
                    End If
                    uscRdoRyoShn.Visible = False
                    txtSerchText.Visible = False
                    lblRyoCnt.Visible = False
                    chkSerchAll.Visible = False
                    pnlDaigaeSerch.Visible = False

                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        grpRyoNameSearch.Visible = True
                    End If

                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    Else
                        minSiz_w = 630
                    End If

                    spdListRyo.Height = 524
                    grpSerch.Text = "料理区分登録指定"
                    grpSerch.Height = 80
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        grpRyoNameSearch.Height = 80
                        ' A tree height of 570 marks this layout as done, so setting the mode
                        ' again does not shift the controls twice.
                        If (trvTkt.Height <> minSiz_l) Then
                            grpSerch.Location = New Point(grpSerch.Location.X, trvTkt.Location.Y)            '一覧の最上部に
                            grpRyoNameSearch.Location = New Point(grpRyoNameSearch.Location.X, trvTkt.Location.Y)            '料理名検索を一覧の最上部に
                            spdListRyo.Location = New Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 10)
                            trvTkt.Height = minSiz_l
                            trvTkt.Location = New Point(trvTkt.Location.X, spdListRyo.Location.Y)   '一覧と調理形態一覧を上から
                        End If
                    Else
                        grpSerch.Location = New Point(grpSerch.Location.X, trvTkt.Location.Y)            '一覧の最上部に
                        spdListRyo.Location = New Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 10)
                    End If
                Case clsEnum.e_ryo_sel_mode.save
                    grpSerch.Enabled = True
                    picPicture.Size = New Size(180, 120)
                    picPicture.Location = New Point(picPicture.Location.X, 46)
                    Me.uscEiyokaMain.Location = New Point(Me.uscEiyokaMain.Location.X, picPicture.Location.Y)
                    spdListShn.Location = New Point(spdListShn.Location.X, Me.uscEiyokaMain.Location.Y + Me.uscEiyokaMain.Height + 10)


                    spdListShn.Height = 424

                    ' Column widths need the columns added by subSetInit.
                    If spdListRyo.Prp_ColCnt > 0 Then
                        Call subSetColWidth()
                    End If
                ' In daigae the tree, filters and list are disabled, so the list changes only
                ' through code such as the cell-click handler.
                Case clsEnum.e_ryo_sel_mode.daigae
                    grpSerch.Enabled = False
                    pnlShn.Visible = False
                    trvTkt.Enabled = False
                    spdListRyo.Enabled = False
                    Call subSetColWidth()
                Case clsEnum.e_ryo_sel_mode.dk_ryore
                    grpSerch.Enabled = False
                    pnlShn.Visible = False
                    trvTkt.Enabled = False
                    spdListRyo.Enabled = False
                    ' dk_ryore uses a narrow list without the 調理形態 and memo columns.
                    spdListRyo.Size = New Size(309, spdListRyo.Height)
                    spdListRyo.subSetColVisible(e_col_no.tkt_nm, e_col_no.tkt_nm, False)
                    spdListRyo.subSetColVisible(e_col_no.memo, e_col_no.memo, False)


                Case clsEnum.e_ryo_sel_mode.saihu
                    ' Only saihu shows the button that raises evtListSel.
                    btnListSel.Visible = True

            End Select
            Me.Width = minSiz_w
            ' Stored after the layout, so code above still sees the previous mode.
            _Prp_RyoriSelMode = value
            Me.Invalidate()
            pri_load_flg = False
        End Set
    End Property

End Class
