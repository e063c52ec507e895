' Provides a dish picker. A tree of major and minor cooking forms sits on the left, a grid lists
' the dishes of the chosen form, and the hovered or chosen dish shows its food list, main nutrient
' totals and photo. Selecting a tree node runs subNodeSelect, which calls subOvrRead. subOvrRead
' has subSetDataView load the detail rows, filters and sorts them in a DataView, and folds the
' rows of each dish into one grid row through subSetRyoriRow, keeping food names, nutrient totals
' and image bytes in side stores keyed by a row key column. Hover, leave-cell and click handlers
' call subRyoriSelected to show those stored details, and a click raises evtRyoriSelect or
' evtListSel for the host. subSetInit reads the current Prp_RyoriSelMode for its button titles and
' layout, creates the two work tables and builds the tree; the tables are dropped on dispose.
Imports System.Reflection
Imports System.Text


Partial Public Class uscRyoriSelSisetu
    Inherits uscBaseOrgPnl


#Region "メンバー変数定義"

    ''' <summary>
    ''' Mode the constructor applies through Prp_RyoriSelMode, so a new control starts in the plain
    ''' selection layout before subSetInit runs.
    ''' </summary>
    Private Const pri_conRyoriSelMode As clsEnum.e_ryo_sel_mode = clsEnum.e_ryo_sel_mode.sel
    ''' <summary>
    ''' Fixed row count of the grid in the registration modes, where subOvrRead fills every slot
    ''' with a key and subSetRyoriRow puts each dish at row 料理番号 - 1, so a dish number above this
    ''' count has no slot.
    ''' </summary>
    Private Const pri_conRyoEditCnt As Integer = 3000

    ''' <summary>
    ''' Cache of the detail rows of every cooking form loaded so far; subSetDataView merges each
    ''' newly loaded form into it and subOvrRead filters it through pri_ryo_dv instead of querying
    ''' again. Setting pri_ryo_dv to Nothing makes the next load start over from the database.
    ''' </summary>
    Private pri_ryo_dt As DataTable = Nothing
    Private pri_ryo_dv As DataView = Nothing
    ''' <summary>
    ''' Work table names carry the clsShard.pub_strWkPlace prefix; subSetWkTbl creates them,
    ''' subSetDataView joins and edits them, and the Disposed handler drops them.
    ''' </summary>
    Private pri_tbl_name_daigae As String = clsShard.pub_strWkPlace & "W_料理代替"
    Private pri_tbl_name_ckt As String = clsShard.pub_strWkPlace & "W_調理形態"
    ''' <summary>
    ''' Set in subRyoriSelected from pri_Key.pic_dir, with a trailing backslash added when missing.
    ''' </summary>
    Private pri_strPicDirNm As String = ""
    ''' <summary>
    ''' Full-size copy of the photo of the last dish shown by subRyoriSelected, returned by
    ''' fncGetActivePic; Nothing when that dish has no image bytes.
    ''' </summary>
    Private pri_img As Image
    ''' <summary>
    ''' True while the mode setter or subSetInit changes controls; the check-box and search-text
    ''' handlers do nothing while it is set, so setup does not start reads.
    ''' </summary>
    Private pri_load_flg As Boolean = True
    ''' <summary>
    ''' True while subNodeSelect runs, so that unchecking chkSerchAll inside it does not start a
    ''' second read through chkSerchAll_CheckedChanged.
    ''' </summary>
    Private pri_node_sel_flg As Boolean = False

    ''' <summary>
    ''' Minor cooking form of the current view as text, set by subOvrRead from the active node. "0"
    ''' means the view spans a whole major form or every form: the memo column then shows form
    ''' names, the No column is hidden and a memo header click sorts by form order.
    ''' </summary>
    Private pri_tkt As String = "0"

    ''' <summary>
    ''' Set once subSetWkTbl has created the work tables, so Disposed drops them only when they were
    ''' made.
    ''' </summary>
    Private pri_wk_tbl_make_flg As Boolean = False

    Private pri_clsCom As New clsCommon

    Private pri_clsDb As New clsDbMain

    Private Const pri_conSqlLikeOption As String = ""
    Private Const pri_cnsRyoShokushuKbn As String = "0"

#End Region

#Region "プロパティー"

    ''' <summary>
    ''' The setter first restores the shared defaults (panels shown, list button and name-search
    ''' group hidden), then applies the layout of the chosen mode, fixes the width at 1000 and
    ''' stores the mode. pri_load_flg stays True throughout, so control changes made here start no
    ''' reads.
    ''' </summary>
    <System.ComponentModel.Description("料理選択モードを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Prp_RyoriSelMode() As clsEnum.e_ryo_sel_mode

        Get
            Return _Prp_RyoriSelMode
        End Get

        Set(ByVal value As clsEnum.e_ryo_sel_mode)

            pnlShn.Visible = True
            uscRdoRyoShn.Visible = True
            txtSerchText.Visible = True
            lblRyoCnt.Visible = True
            trvTkt.Enabled = True
            spdListRyo.Enabled = True
            btnListSel.Visible = False
            grpRyoNameSearch.Visible = False

            pri_load_flg = True
            uscRdoRyoKbn.subSetBtnText(False)
            uscRdoZai.subSetBtnText(False)

            Select Case value
                ' Plain, substitution and continuous selection share one layout. sel_continue is
                ' the compact variant, with the count label and food panel hidden and a narrower
                ' tree and search group. Only daigae shows the list button.
                Case clsEnum.e_ryo_sel_mode.sel, clsEnum.e_ryo_sel_mode.daigae, clsEnum.e_ryo_sel_mode.sel_continue
                    lblRyoCnt.Visible = If(value = clsEnum.e_ryo_sel_mode.sel_continue, False, True)
                    pnlShn.Visible = If(value = clsEnum.e_ryo_sel_mode.sel_continue, False, True)
                    btnListSel.Visible = If(value = clsEnum.e_ryo_sel_mode.daigae, True, False)
                    pnlShn.Visible = If(value = clsEnum.e_ryo_sel_mode.sel_continue, False, True)

                    trvTkt.Width = If(value = clsEnum.e_ryo_sel_mode.sel_continue, 120, 181)
                    grpSerch.Width = If(value = clsEnum.e_ryo_sel_mode.sel_continue, 420, 803)

                    ' In sel_continue the category buttons shrink to share 403 pixels once either
                    ' row has more than 6. For example, 8 buttons give CInt(403 / 8) = 50 pixels
                    ' and 13 give 31; otherwise each button stays 60 wide.
                    Dim intBtnSizeWidth As Integer = 60
                    If value = clsEnum.e_ryo_sel_mode.sel_continue Then
                        Dim intRyoBtnCnt As Integer = uscRdoRyoKbn.fncGetBntCnt()
                        Dim intZaiBtnCnt As Integer = uscRdoZai.fncGetBntCnt()
                        Dim intBntCount As Integer = If(intRyoBtnCnt < intZaiBtnCnt, intZaiBtnCnt, intRyoBtnCnt)
                        If intBntCount > 6 Then
                            intBtnSizeWidth = CInt(403 / intBntCount)
                        End If
                        uscRdoRyoKbn.subSetBtnText(True)
                        uscRdoZai.subSetBtnText(True)
                    End If

                    uscRdoRyoKbn.Prp_BtnSize = New Drawing.Size(intBtnSizeWidth, 25)
                    uscRdoZai.Prp_BtnSize = New Drawing.Size(intBtnSizeWidth, 25)

                    uscRdoRyoKbn.Width = If(value = clsEnum.e_ryo_sel_mode.sel_continue, 415, 793)
                    uscRdoZai.Width = uscRdoRyoKbn.Width

                    ' The dish grid follows the left edge of the search group after the group
                    ' moves.
                    grpSerch.Location = New Drawing.Point(If(value = clsEnum.e_ryo_sel_mode.sel_continue, 130, 190), grpSerch.Location.Y)
                    spdListRyo.Location = New Drawing.Point(grpSerch.Location.X, spdListRyo.Location.Y)

                ' Registration modes replace the search-text row with the name-search group and
                ' retitle the group box.
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                    pnlShn.Visible = True
                    grpSerch.Text = "料理区分登録指定"
                    uscRdoRyoShn.Visible = False
                    txtSerchText.Visible = False
                    lblRyoCnt.Visible = False
                    chkSerchAll.Visible = False
                    pnlDaigaeSerch.Visible = False
                    grpRyoNameSearch.Visible = True
                Case clsEnum.e_ryo_sel_mode.select_gun
                    grpSerch.Enabled = True
                    ' The restore below needs the positions recorded at the end of subSetInit.
                    ' Before that they are still 0, which is the Integer value of Nothing, so the
                    ' restore is skipped.
                    If pri_init_pos_grp_serch_Y = Nothing Then Exit Select
                    subSetColWidth()
                    spdListRyo.Location = New Drawing.Point(pri_init_pos_list_ryo_X, pri_init_pos_list_ryo_Y)
                    spdListRyo.Size = pri_init_size_list_ryo
                    spdListShn.Size = pri_init_size_list_shn

                ' select_kanri and moto_seisaku show the grid read-only: search group, tree and
                ' grid are disabled and the food panel hidden.
                Case clsEnum.e_ryo_sel_mode.select_kanri
                    grpSerch.Enabled = False
                    pnlShn.Visible = False
                    trvTkt.Enabled = False
                    spdListRyo.Enabled = False
                    subSetColWidth()

                Case clsEnum.e_ryo_sel_mode.moto_seisaku
                    grpSerch.Enabled = False
                    pnlShn.Visible = False
                    trvTkt.Enabled = False
                    spdListRyo.Enabled = False
                    spdListRyo.Size = New Drawing.Size(303, spdListRyo.Height)
            End Select

            Me.Width = 1000

            _Prp_RyoriSelMode = value
            Me.Invalidate()

            pri_load_flg = False
        End Set

    End Property
    Private _Prp_RyoriSelMode As clsEnum.e_ryo_sel_mode

#End Region

#Region "変数定義"

    ''' <summary>
    ''' Direction of the last header sort. subOvrRead resets it to True, so after each read the
    ''' first header click sorts descending and later clicks alternate.
    ''' </summary>
    Private pri_sort_asc As Boolean = False

    ''' <summary>
    ''' Nutrient column SQL built in subSetInit and spliced into the detail query of subSetDataView
    ''' just before FROM. subOvrRead reads the resulting columns by the name 栄養価 followed by each
    ''' number in pro_main_eiyoka.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = ""
    Protected pro_main_eiyoka() As Integer
    ''' <summary>
    ''' Nutrient settings read in subSetInit, one per default row of the main nutrient screen, and
    ''' passed to the host with evtListSel.
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka

    ''' <summary>
    ''' Default widths indexed by e_col_no; the zeros belong to the helper columns 0 to 5.
    ''' subSetColWidth subtracts the scroll bar width from the dish name column, and in aggregate
    ''' views also gives the name column the 31 pixels of the hidden No column.
    ''' </summary>
    Protected pro_def_col_width() As Integer = New Integer() {0, 0, 0, 0, 0, 0, 31, 268, 116, 116}

    ''' <summary>
    ''' Node whose tag drives the filter in subOvrRead and the start position of the name search. It
    ''' keeps the last node even while chkSerchAll has cleared the tree selection.
    ''' </summary>
    Private pri_active_node As Windows.Forms.TreeNode
    ''' <summary>
    ''' Both tables are keyed by the row_key cell value, not by the grid row, so the tab-separated
    ''' food names and nutrient totals stay linked to their dish after the grid is re-sorted.
    ''' subOvrRead clears and refills them on every read.
    ''' </summary>
    Private pri_row_to_shnname As Hashtable = New Hashtable
    Private pri_row_to_eiyoka As Hashtable = New Hashtable
    ''' <summary>
    ''' Major and minor cooking form of the last selected node, used as the form given to the name
    ''' search.
    ''' </summary>
    Private pri_chouri_dai As Integer = 0
    Private pri_chouri_sho As Integer = 0
    ''' <summary>
    ''' Last name-search key. A button search with the same key reuses pri_RyoriInfo instead of
    ''' querying again.
    ''' </summary>
    Private pri_ryoname_bk As String = ""

    ''' <summary>
    ''' Name-search hits, numbered from 1: element 0 is unused and query row i sits at i + 1.
    ''' pri_RyoriCnt is the hit count and pri_index_seach the current hit.
    ''' </summary>
    Private pri_RyoriInfo() As strRyoriInfo
    Private pri_RyoriCnt As Integer = 0
    Private pri_index_seach As Integer = 0
    ''' <summary>
    ''' When True, selecting a minor node in the registration modes jumps to the dish named in the
    ''' name-search box. subRyoNameSearch clears it while it changes the tree itself, so the jump
    ''' does not run twice.
    ''' </summary>
    Private pri_flg_Serch As Boolean = False

    ''' <summary>
    ''' Layout captured at the end of subSetInit so that the select_gun branch of the mode setter
    ''' can put the grid back. An Integer set to Nothing is 0, which the setter treats as not yet
    ''' captured.
    ''' </summary>
    Private pri_init_pos_grp_serch_X As Integer = Nothing
    Private pri_init_pos_grp_serch_Y As Integer = Nothing

    Private pri_init_pos_list_ryo_X As Integer = Nothing
    Private pri_init_pos_list_ryo_Y As Integer = Nothing

    Private pri_init_size_grp_serch As New Drawing.Size
    Private pri_init_size_list_ryo As New Drawing.Size
    Private pri_init_size_list_shn As New Drawing.Size

#End Region

#Region "列挙定義"

    ''' <summary>
    ''' Column order of the dish grid. subSetInit adds the columns in exactly this order, so a
    ''' change here needs the same change there. Columns 0 to 5 are helpers: the key string, the row
    ''' key into the side stores, three sort keys and the image file name.
    ''' </summary>
    Protected Enum e_col_no
        key = 0
        row_key = 1
        sort_tkt = 2
        sort_key = 3
        sort_kana = 4
        image = 5
        no = 6
        ryo_nm = 7
        ryo_nm_kana = 8
        memo = 9
    End Enum

    ''' <summary>
    ''' Columns of the food list shown for the selected dish, in the order subSetInit adds them.
    ''' </summary>
    Protected Enum e_col_no_mei
        key = 0
        no = 1
        shn_nm = 2
        ary = 3
    End Enum

    ''' <summary>
    ''' Positions in the tab-separated tree tags and row keys: field 0 is the major form and field 1
    ''' the minor form. Row keys hold 0 in fields 2 and 3 and the dish number in field 4. subOvrRead
    ''' also uses dai as the index of its one-element filter array.
    ''' </summary>
    Private Enum e_key
        dai = 0
        sho = 1
        shokusyu = 2
        daigae = 3
        ryo_no = 4
    End Enum

    ''' <summary>
    ''' Values of uscRdoRyoShn. They choose whether the search text is matched against dish names in
    ''' the DataView filter or against the food names of each dish while subOvrRead groups the rows.
    ''' </summary>
    Private Enum e_serchstr_kbn
        ryori = 1
        shokuhin = 2
    End Enum


#End Region

#Region "イベント定義"

    ''' <summary>
    ''' evtRyoriSelect carries pri_Key after a row click outside daigae mode. evtListSel carries the
    ''' grid and nutrient settings in daigae mode or from the list button. The row-count events fire
    ''' after each subOvrRead.
    ''' </summary>
    Public Event evtRyoriSelect(ByVal prm_Key As clsShard.srtPrmKey)
    Public Event evtRyoriRead(ByVal prm_RyoriCnt As Integer)
    Public Event evtRowCountChanged(prm_row_count As Integer)
    Public Event evtListSel(ByVal prm_list As Object, ByVal prm_eiyoka As Object)

#End Region

#Region "構造体定義"

    ''' <summary>
    ''' One name-search hit: its forms, dish number, name, and the display orders used to find the
    ''' next hit after the current row.
    ''' </summary>
    Public Structure strRyoriInfo
        Dim intChouriDai As Integer
        Dim intChouriSho As Integer
        Dim intRyoriNo As Integer
        Dim strRyoriNm As String
        Dim intChouriDaiDispNo As Integer
        Dim intChouriShoDispNo As Integer
    End Structure
    ''' <summary>
    ''' Image bytes of one dish. bytImage is indexed by the same row key as the two hashtables.
    ''' </summary>
    Public Structure strByte
        Dim bt As Byte()
    End Structure
    Private bytImage() As strByte

    ''' <summary>
    ''' Key given to subSetInit. A row click fills its select_inf and ryori fields before it is
    ''' raised, and its selected flag lets the next leave-cell event skip one refresh.
    ''' </summary>
    Private pri_Key As clsShard.srtPrmKey

#End Region

#Region "フォームイベント"

    ''' <summary>
    ''' Applying the default mode here runs the whole layout setter once, before the host calls
    ''' subSetInit.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Prp_RyoriSelMode = pri_conRyoriSelMode

    End Sub

    ''' <summary>
    ''' Drops the work tables only if subSetWkTbl created them; subSetWkTbl swallows errors from the
    ''' drop.
    ''' </summary>
    Private Sub uscRyoriSelSisetu_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        If pri_wk_tbl_make_flg = True Then
            subSetWkTbl(True)
        End If

    End Sub

#End Region

#Region "コントロールイベント"

#Region "料理選択ツリー"

    ''' <summary>
    ''' Both forms are repainted before subNodeSelect, which may query the database, so the new
    ''' selection shows during the load. Errors appear in a message box instead of reaching the
    ''' tree.
    ''' </summary>
    Private Sub trvTkt_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTkt.AfterSelect

        Try

            MyBase.ParentForm.Refresh()
            MyBase.Refresh()
            subNodeSelect(e.Node)

        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            MyBase.Cursor = Cursors.Default
        End Try


    End Sub

#End Region

#Region "料理一覧 (メニュー)"

    ''' <summary>
    ''' Handles header and row clicks, and is also called directly by subOvrRead, subRyoriReload and
    ''' subRyoSel to act as a click. A header click sorts the grid. A row click builds pri_Key from
    ''' the row and raises evtRyoriSelect, or in daigae mode trims the grid to the clicked row and
    ''' raises evtListSel.
    ''' </summary>
    Private Sub spdListRyo_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean, Optional ByVal blnReadAfter As Boolean = False) Handles spdListRyo.evtCellClick
        Dim strValue As String
        Try
            '料理登録（管理）の場合、Ctrl + クリックでは処理しない
            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri Then
                ' In kanri mode a Ctrl+click is cancelled through prm_cancel and ignored, before
                ' pri_Key is touched.
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    prm_cancel = True
                    Exit Sub
                End If
            End If
            ' Row -1 is the header. Only the listed selection modes sort; the other modes reach
            ' the exit below without sorting.
            If spdListRyo.Prp_RowCnt > 0 AndAlso prm_intRow = -1 AndAlso _Prp_RyoriSelMode <> clsEnum.e_ryo_sel_mode.save Then

                Select Case CInt(_Prp_RyoriSelMode)
                    Case clsEnum.e_ryo_sel_mode.sel, clsEnum.e_ryo_sel_mode.select_gun, clsEnum.e_ryo_sel_mode.daigae, clsEnum.e_ryo_sel_mode.sel_continue

                        ' Reverses the last direction: right after a read pri_sort_asc is True, so
                        ' this click sorts descending.
                        Dim blnSortAsc As Boolean = IIf(pri_sort_asc = False, True, False)
                        Dim intSortCol As Integer
                        ' Name columns sort by the kana key, which falls back to the name when no
                        ' kana is stored. The memo column sorts by form display order while it
                        ' shows form names (pri_tkt "0"), and by its own text otherwise.
                        Select Case prm_intCol
                            Case e_col_no.ryo_nm, e_col_no.ryo_nm_kana
                                intSortCol = CInt(e_col_no.sort_kana)
                            Case e_col_no.memo
                                '集計時は調理形態順でソート
                                If pri_tkt = "0" Then
                                    intSortCol = CInt(e_col_no.sort_tkt)
                                Else
                                    intSortCol = prm_intCol
                                End If
                            Case Else
                                intSortCol = prm_intCol
                        End Select
                        ' sort_key (display order, dish number, detail number) is the ascending
                        ' tie-breaker, so rows with equal primary values keep a fixed order.
                        Dim intCols() As Integer = New Integer() {intSortCol, Integer.Parse(CInt(e_col_no.sort_key))}
                        Dim blnAsns() As Boolean = {blnSortAsc, True}
                        pri_sort_asc = blnAsns(0)

                        Me.Cursor = Cursors.WaitCursor

                        spdListRyo.subSortRow(intCols, blnAsns)

                        ' After sorting, the first row is scrolled to, activated and shown.
                        spdListRyo.subSetTopRow(0)
                        spdListRyo.subSetActiveRow(0)

                        subRyoriSelected(0)

                End Select

            End If

            If (prm_intRow = -1) Then Exit Sub

            '行識別キー、分量
            strValue = spdListRyo.fncGetText(prm_intRow, CInt(e_col_no.key), True)
            ' select_inf gets the five row-key fields plus the third field of the active node's
            ' tag divided by 100. For example, key 3,5,0,0,12 with a tag field of 250 gives the
            ' six fields 3,5,0,0,12,2.5.
            strValue = strValue & vbTab & (CDbl(pri_active_node.Tag.ToString().Split(vbTab)(2)) / 100).ToString

            pri_Key.select_inf = Split(strValue, vbTab)
            pri_Key.selected = True
            pri_Key.ryori.name = spdListRyo.fncGetText(prm_intRow, CInt(e_col_no.ryo_nm))
            pri_Key.ryori.ryo_kbn = uscRdoRyoKbn.Prp_BtnSelectedIdx
            pri_Key.ryori.zai_kbn = uscRdoZai.Prp_BtnSelectedIdx
            ' mei_cnt is the detail-row count that subSetRyoriRow stored in the key cell's tag;
            ' img_id is the image file name from the helper column.
            pri_Key.ryori.mei_cnt = spdListRyo.fncGetTag(prm_intRow, CInt(e_col_no.key))
            pri_Key.ryori.img_id = spdListRyo.fncGetText(prm_intRow, CInt(e_col_no.image), True).Trim

            Select Case CInt(_Prp_RyoriSelMode)
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                    ' Registration modes refresh the details on click only for the sisetsu package
                    ' kind. The select modes always refresh here, because they skip the hover
                    ' refresh.
                    If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                        subRyoriSelected(prm_intRow)
                    End If
                Case clsEnum.e_ryo_sel_mode.select_gun, clsEnum.e_ryo_sel_mode.select_kanri, clsEnum.e_ryo_sel_mode.moto_seisaku
                    subRyoriSelected(prm_intRow)
            End Select

            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.daigae Then
                ' daigae keeps only the clicked row. For a middle row, the rows after it are
                ' deleted first, so prm_intRow still points at it when rows 0 to prm_intRow - 1
                ' go. For example, 5 rows and a click on row 2 delete rows 3-4, then 0-1.
                If spdListRyo.Prp_RowCnt > 1 Then
                    If prm_intRow = 0 Then
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 1, spdListRyo.Prp_RowCnt - 1, True)
                    ElseIf prm_intRow = (spdListRyo.Prp_RowCnt - 1) Then
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 0, spdListRyo.Prp_RowCnt - 2, True)
                    Else
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, prm_intRow + 1, spdListRyo.Prp_RowCnt - 1, True)
                        spdListRyo.subListAction(clsEnum.e_spd_lst_act.del, 0, prm_intRow - 1, True)
                    End If

                    ' The kept row is now row 0. Its memo text is reset to the form name held in
                    ' the tag before the grid goes out with evtListSel.
                    spdListRyo.subSetText(0, e_col_no.memo, spdListRyo.fncGetTag(0, e_col_no.memo))
                End If

                RaiseEvent evtListSel(spdListRyo, pro_eiyoka)
            Else
                RaiseEvent evtRyoriSelect(pri_Key)
            End If

        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally

            Me.Cursor = Cursors.Default

        End Try


    End Sub

    ''' <summary>
    ''' Double clicks on the header are cancelled.
    ''' </summary>
    Private Sub spdListRyo_evtCellDoubleClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdListRyo.evtCellDoubleClick
        If prm_intRow < 0 Then
            prm_cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' pri_Key.selected works as a one-shot flag. After a click sets it, the next cell change only
    ''' clears it; otherwise the details follow the new row in sel, kanri and daigae modes.
    ''' </summary>
    Private Sub spdListRyo_LeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean) Handles spdListRyo.evtLeaveCell

        Try

            If pri_Key.selected = False Then
                If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.sel OrElse _
                    _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri _
                    OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.daigae Then
                    subRyoriSelected(prm_intNewRow)
                End If
            Else
                pri_Key.selected = False
            End If

        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Hovering shows a row's details in every mode except the three select modes, which update on
    ''' click instead.
    ''' </summary>
    Private Sub spdListRyo_evtMouseMove(ByVal prm_intRow As Integer) Handles spdListRyo.evtMouseMove
        Try
            Select Case _Prp_RyoriSelMode
                Case clsEnum.e_ryo_sel_mode.select_gun, clsEnum.e_ryo_sel_mode.select_kanri, clsEnum.e_ryo_sel_mode.moto_seisaku
                    Exit Sub
                Case Else
                    subRyoriSelected(prm_intRow)
            End Select

        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Sub

#End Region

#Region "検索"
    ''' <summary>
    ''' Any category button change re-reads the grid, except in the registration modes, where
    ''' subOvrRead ignores the buttons anyway.
    ''' </summary>
    Private Sub rdoTglBtnClick() Handles uscRdoZai.evtToggleBtnClick, uscRdoRyoKbn.evtToggleBtnClick
        Try
            Select Case _Prp_RyoriSelMode
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                Case Else
                    subOvrRead()
            End Select
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Errors from the reload are shown here, because subSerchTextChange rethrows them.
    ''' </summary>
    Private Sub txtSerchText_TextChanged() Handles txtSerchText.TextChanged
        Try
            subSerchTextChange()
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The match-target choice only matters when there is search text, so an empty box saves a
    ''' read.
    ''' </summary>
    Private Sub uscRdoRyoShn_EvtCheckedChanged(ByVal prm_Index As Integer) Handles uscRdoRyoShn.EvtCheckedChanged
        Try
            'txtSerchTextが空の場合refreshしない
            If txtSerchText.Text.Trim.Length > 0 Then
                subSerchTextChange()
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' When checked, the tree selection is cleared and subOvrRead loads every form. When unchecked
    ''' by the user, selecting the first node makes AfterSelect reload that node. Both are skipped
    ''' while loading or inside subNodeSelect, which unchecks the box itself.
    ''' </summary>
    Private Sub chkSerchAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSerchAll.CheckedChanged
        Try

            If pri_load_flg = False AndAlso pri_node_sel_flg = False Then
                ' Repainting first shows the new check state before the read, which may be slow.
                Me.Invalidate()
                Me.Refresh()

                If chkSerchAll.Checked Then
                    trvTkt.SelectedNode = Nothing
                    txtSerchText.Focus()
                    subOvrRead()
                Else
                    trvTkt.SelectedNode = trvTkt.Nodes(0)
                    trvTkt.Focus()
                End If
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The kana and memo columns are shown one at a time.
    ''' </summary>
    Private Sub chkKanaDisp_CheckedChanged(sender As Object, e As EventArgs) Handles chkKanaDisp.CheckedChanged
        Try

            If pri_load_flg = False AndAlso pri_node_sel_flg = False Then
                spdListRyo.subSetColVisible(e_col_no.ryo_nm_kana, e_col_no.ryo_nm_kana, Me.chkKanaDisp.Checked)
                spdListRyo.subSetColVisible(e_col_no.memo, e_col_no.memo, Not Me.chkKanaDisp.Checked)
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Either substitution box re-reads, because the filter built in subOvrRead depends on both
    ''' boxes.
    ''' </summary>
    Private Sub chkDaigae_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDaigaeNasi.CheckedChanged, chkDaigaeAri.CheckedChanged
        Try

            If pri_load_flg = False AndAlso pri_node_sel_flg = False Then
                subOvrRead()
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region "料理一覧 (食品)"

    ''' <summary>
    ''' Button 0 shows the food list; any other button shows the photo in its place.
    ''' </summary>
    Private Sub uscRdoShnName_evtCheckedChanged(ByVal prm_Index As Integer) Handles uscRdoShnName.evtCheckedChanged
        spdListShn.Visible = If(uscRdoShnName.Prp_BtnSelectedIdx = 0, True, False)
        picPicture.Visible = If(uscRdoShnName.Prp_BtnSelectedIdx = 0, False, True)
    End Sub

    ''' <summary>
    ''' Memo cells are reset to the form names held in their tags before the whole grid is handed to
    ''' the host.
    ''' </summary>
    Private Sub btnListSel_Click(sender As Object, e As System.EventArgs) Handles btnListSel.Click

        Try

            For i As Integer = 0 To spdListRyo.Prp_RowCnt - 1
                spdListRyo.subSetText(i, e_col_no.memo, spdListRyo.fncGetTag(i, e_col_no.memo))
            Next

            RaiseEvent evtListSel(spdListRyo, pro_eiyoka)

        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "料理名検索"
    ''' <summary>
    ''' Finds the next dish whose name or kana contains the search text, after the current row in
    ''' tree order.
    ''' </summary>
    Private Sub btnRyoNameSearch_Click(sender As Object, e As EventArgs) Handles btnRyoNameSearch.Click
        Try
            subRyoNameSearch(pri_chouri_dai, pri_chouri_sho, False)
        Catch exTh As clsShard.ThrowException
            exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            exTh.subErrMsgDisp(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Enter only moves focus to the search button; the search itself still needs the button.
    ''' </summary>
    Private Sub txtRyoNameSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRyoNameSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.btnRyoNameSearch.Select()
        End If
    End Sub
#End Region

#End Region

#Region "データ編集・表示等"

    ''' <summary>
    ''' Prepares the control for a key. It resets pri_Key, loads the nutrient settings and food-list
    ''' columns, titles the category buttons, and shifts the layout for missing button rows. It then
    ''' defines the grid columns, creates the work tables and builds the tree, selecting the form
    ''' and dish in prmKey.ryori when given. Errors are rethrown as clsShard.ThrowException, and
    ''' pri_load_flg is cleared in every case.
    ''' </summary>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey, Optional ByVal prm_init_ryo_kbn As Integer = 0, Optional ByVal prm_init_zai_kbn As Integer = 0, Optional ByVal prm_memo_disp As Boolean = False)

        Try

            Dim strWhere As String
            Dim intRyoBtnCnt As Integer = uscRdoRyoKbn.fncGetBntCnt()
            Dim intZaiBtnCnt As Integer = uscRdoZai.fncGetBntCnt()
            ' Held True through the whole setup so the handlers of controls changed here stay
            ' idle; Finally clears it.
            pri_load_flg = True

            uscRdoRyoKbn.subSetBtnText(False)
            uscRdoZai.subSetBtnText(False)

            pri_load_flg = True

            '表示キーをセット
            pri_Key = prmKey
            pri_Key.selected = False
            pri_Key.select_inf = Nothing

            '栄養価のテキストボックスに画面帳票番号を指定してからサブルーチン呼び出し

            uscEiyokaMain.subSetInit(pri_Key)
            ' Zeros the six nutrient boxes until a dish is chosen.
            uscEiyokaMain.subSetEiyouka(New String() {0, 0, 0, 0, 0, 0})

            '食品一覧
            '枠内
            txtSerchText.Text = ""

            ' Default nutrients of the main nutrient screen. Their row count fixes the size of
            ' pro_eiyoka, pro_main_eiyoka and the totals summed in subOvrRead.
            strWhere = "M_出力栄養価設定.画面帳票番号 = {0} AND M_出力栄養価設定.デフォルト区分 = 1 "
            strWhere = String.Format(strWhere, CInt(clsEnum.e_gmn_prt_no.g_eiyoka_main).ToString)

            Using dtNutri As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, , strWhere)

                Dim intMainEiyou As Integer() = New Integer(dtNutri.Rows.Count - 1) {}
                Dim douMainEiyou As Double() = New Double(dtNutri.Rows.Count - 1) {}
                ReDim pro_eiyoka(dtNutri.Rows.Count - 1)
                ReDim pro_main_eiyoka(dtNutri.Rows.Count - 1)

                For intIdxNutri As Integer = 0 To dtNutri.Rows.Count - 1
                    With pro_eiyoka(intIdxNutri)
                        .no = dtNutri.Rows(intIdxNutri).Item("栄養価番号")
                        .deci_keta = dtNutri.Rows(intIdxNutri).Item("小数桁")
                        .netu_ritu = dtNutri.Rows(intIdxNutri).Item("熱損耗率")
                    End With
                    pro_main_eiyoka(intIdxNutri) = dtNutri.Rows(intIdxNutri).Item("栄養価番号")
                Next

                ' The nutrient SQL is built once here, and subSetDataView splices it into every
                ' detail query.
                pro_EiyoSelectSql = pri_clsDb.fncGetEiyokaSelectSql(pro_eiyoka, "一人分量g1", "熱損耗フラグ", prmKey.sys_inf.netu)

            End Using


            ' Food list columns, added in the order of e_col_no_mei.
            spdListShn.subSetInit(clsEnum.e_spd_op_mode.read_only)

            '食品名列
            spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, System.Windows.Forms.ImeMode.On)

            spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 25, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食 品 名", 350, True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            spdListShn.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｱﾚﾙｷﾞｰ", 70, True, False, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            spdListShn.subSetScrollvar(False, True)
            spdListShn.subSetExecFlg(False)

            Using dtRyokbn As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryokbn)

                Dim strBtnName As String = ""
                Dim intIdx As Integer = 0
                Dim aryBtnName(12) As String

                ' Thirteen buttons. Button 0 is the no-filter choice, titled なし in save and
                ' dk_ryore modes and 全て otherwise. Buttons 1 to 12 take master rows in their
                ' returned order, and a row is used only when its category equals the button
                ' number, so gaps stay blank. For example, categories 1, 2 and 5 fill buttons 1, 2
                ' and 5 and leave 3 and 4 empty.
                For i As Integer = 0 To 12

                    strBtnName = ""

                    If i = 0 Then

                        strBtnName = If(_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse _
                            _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore, "なし", "全て")

                    Else

                        If dtRyokbn.Rows.Count > intIdx Then

                            With dtRyokbn.Rows(intIdx)

                                If i = .Item("料理区分") Then

                                    strBtnName = .Item("料理区分名").ToString.Trim
                                    intIdx = intIdx + 1

                                End If

                            End With

                        End If

                    End If

                    Select Case i
                        Case 0 : uscRdoRyoKbn.Prp_BtnTitle1 = strBtnName
                        Case 1 : uscRdoRyoKbn.Prp_BtnTitle2 = strBtnName
                        Case 2 : uscRdoRyoKbn.Prp_BtnTitle3 = strBtnName
                        Case 3 : uscRdoRyoKbn.Prp_BtnTitle4 = strBtnName
                        Case 4 : uscRdoRyoKbn.Prp_BtnTitle5 = strBtnName
                        Case 5 : uscRdoRyoKbn.Prp_BtnTitle6 = strBtnName
                        Case 6 : uscRdoRyoKbn.Prp_BtnTitle7 = strBtnName
                        Case 7 : uscRdoRyoKbn.Prp_BtnTitle8 = strBtnName
                        Case 8 : uscRdoRyoKbn.Prp_BtnTitle9 = strBtnName
                        Case 9 : uscRdoRyoKbn.Prp_BtnTitle10 = strBtnName
                        Case 10 : uscRdoRyoKbn.Prp_BtnTitle11 = strBtnName
                        Case 11 : uscRdoRyoKbn.Prp_BtnTitle12 = strBtnName
                        Case 12 : uscRdoRyoKbn.Prp_BtnTitle13 = strBtnName
                    End Select

                    aryBtnName(i) = strBtnName

                Next

                '料理区分ボタンの表示・非表示を設定
                intRyoBtnCnt = uscRdoRyoKbn.fncGetBntCnt()
                ' A button row is shown only with at least two buttons; fncGetBntCnt is read again
                ' after the titles are set.
                uscRdoRyoKbn.Visible = If(intRyoBtnCnt < 2, False, True)

                '料理区分ボタンの初期選択設定
                uscRdoRyoKbn.Prp_BtnSelectedIdx = If(intRyoBtnCnt = 0 Or aryBtnName(prm_init_ryo_kbn).Trim.Length = 0, 0, prm_init_ryo_kbn)
            End Using

            ' Same title rule for the ingredient buttons, using 材料区分 and 材料名 and the same 0 to 12
            ' range for prm_init_zai_kbn.
            Using dtZairyo As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_zairyo)

                Dim strBtnName As String = ""
                Dim intIdx As Integer = 0
                Dim aryBtnName(12) As String

                For i As Integer = 0 To 12
                    strBtnName = ""
                    If i = 0 Then
                        strBtnName = If(_Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.save OrElse _
                            _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.dk_ryore, "なし", "全て")

                    Else

                        If dtZairyo.Rows.Count > intIdx Then

                            With dtZairyo.Rows(intIdx)

                                If i = .Item("材料区分") Then

                                    strBtnName = .Item("材料名").ToString.Trim
                                    intIdx = intIdx + 1

                                End If

                            End With

                        End If

                    End If

                    Select Case i
                        Case 0 : uscRdoZai.Prp_BtnTitle1 = strBtnName
                        Case 1 : uscRdoZai.Prp_BtnTitle2 = strBtnName
                        Case 2 : uscRdoZai.Prp_BtnTitle3 = strBtnName
                        Case 3 : uscRdoZai.Prp_BtnTitle4 = strBtnName
                        Case 4 : uscRdoZai.Prp_BtnTitle5 = strBtnName
                        Case 5 : uscRdoZai.Prp_BtnTitle6 = strBtnName
                        Case 6 : uscRdoZai.Prp_BtnTitle7 = strBtnName
                        Case 7 : uscRdoZai.Prp_BtnTitle8 = strBtnName
                        Case 8 : uscRdoZai.Prp_BtnTitle9 = strBtnName
                        Case 9 : uscRdoZai.Prp_BtnTitle10 = strBtnName
                        Case 10 : uscRdoZai.Prp_BtnTitle11 = strBtnName
                        Case 11 : uscRdoZai.Prp_BtnTitle12 = strBtnName
                        Case 12 : uscRdoZai.Prp_BtnTitle13 = strBtnName
                    End Select

                    aryBtnName(i) = strBtnName

                Next

                intZaiBtnCnt = uscRdoZai.fncGetBntCnt()

                '材料区分ボタンの表示・非表示を設定
                uscRdoZai.Visible = If(intZaiBtnCnt < 2, False, True)

                '材料区分ボタンの初期選択設定
                uscRdoZai.Prp_BtnSelectedIdx = If(intZaiBtnCnt = 0 Or aryBtnName(prm_init_zai_kbn).Trim.Length = 0, 0, prm_init_zai_kbn)

            End Using

            'ボタン表示エリアの移動とグループサイズを変更
            '1段分のボタン高さ
            Dim intOneBtnRow As Integer = 29

            ' Number of visible button rows, 0 to 2, which drives every shift below.
            Dim intBtnRowCnt As Integer = If(intRyoBtnCnt < 2, 0, 1) + If(intZaiBtnCnt < 2, 0, 1)
            Dim intMovePixcel As Integer = 0
            Dim intListHeiht_add As Integer = 0

            Dim blnSubItemArea As Boolean = True

            Select Case CInt(_Prp_RyoriSelMode)
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                    ' With no button rows in the registration modes, the group collapses to 5
                    ' pixels and the lists move up by its old height.
                    If intBtnRowCnt = 0 Then
                        grpSerch.Visible = False
                        blnSubItemArea = False
                        intMovePixcel = grpSerch.Height
                        grpSerch.Height = 5
                    End If
            End Select

            If blnSubItemArea = True Then

                If intBtnRowCnt < 2 Then
                    ' Each missing button row frees 29 pixels. For example, one visible row moves
                    ' the search row up 29, and no visible rows move it up 58.
                    intMovePixcel = intOneBtnRow * (2 - intBtnRowCnt)
                End If

                uscRdoZai.Location = New Drawing.Point(uscRdoZai.Location.X, uscRdoZai.Location.Y - intMovePixcel)

                Dim intMove As Integer = uscRdoRyoShn.Location.Y - intMovePixcel
                uscRdoRyoShn.Location = New Drawing.Point(uscRdoRyoShn.Location.X, intMove)
                txtSerchText.Location = New Drawing.Point(txtSerchText.Location.X, intMove + 1)
                chkSerchAll.Location = New Drawing.Point(chkSerchAll.Location.X, intMove + 30)
                pnlDaigaeSerch.Location = New Drawing.Point(pnlDaigaeSerch.Location.X, intMove + 25)

                Select Case CInt(_Prp_RyoriSelMode)
                    Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                        ' Registration modes also hide the search-text row, so the group shrinks
                        ' by another 50 pixels.
                        intMovePixcel = intMovePixcel + 50
                End Select

                grpSerch.Height = grpSerch.Height - intMovePixcel

            End If

            Select Case CInt(_Prp_RyoriSelMode)
                Case clsEnum.e_ryo_sel_mode.sel, clsEnum.e_ryo_sel_mode.daigae, clsEnum.e_ryo_sel_mode.sel_continue

                    ' Case 2, with both button rows shown, leaves this layout as it is.
                    Select Case intBtnRowCnt
                        Case 0, 1
                            '料理名一覧移動
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 7)
                            pnlShn.Location = New Drawing.Point(pnlShn.Location.X, spdListRyo.Location.Y)

                            ' The grids grow by the freed height minus 18 with no button row, or
                            ' minus 9 with one. For example, one row frees 29 pixels, so the grids
                            ' grow by 20 and the tree by 4 - 9 = -5.
                            intListHeiht_add = If(intBtnRowCnt = 0, 18, 9)

                            'ツリー・リスト一覧のサイズ変更
                            trvTkt.Height = trvTkt.Height + (4 - intListHeiht_add)
                            spdListRyo.Height = spdListRyo.Height + (intMovePixcel - intListHeiht_add)
                            spdListShn.Height = spdListShn.Height + (intMovePixcel - intListHeiht_add)

                        Case 2

                    End Select

                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                    ' The search box starts with the key's dish name and pri_flg_Serch is set, so
                    ' when the tree selects a minor node, subNodeSelect jumps to that dish.
                    ' Clearing pri_ryoname_bk makes the first button search query afresh.
                    txtRyoNameSearch.Text = prmKey.ryori.name
                    btnRyoNameSearch.Enabled = False
                    pri_ryoname_bk = ""
                    pri_flg_Serch = True

                    Select Case intBtnRowCnt
                        Case 0
                            intListHeiht_add = 28
                            trvTkt.Height = trvTkt.Height - (grpRyoNameSearch.Height + 8)
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 2)
                        Case 1
                            intListHeiht_add = 19
                            trvTkt.Height = trvTkt.Height - (grpRyoNameSearch.Height)
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 6)
                        Case 2
                            intListHeiht_add = 30
                            trvTkt.Height = trvTkt.Height - (grpRyoNameSearch.Height + 10)
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 6)
                    End Select

                    trvTkt.Location = New Drawing.Point(trvTkt.Location.X, grpRyoNameSearch.Location.Y + grpRyoNameSearch.Height + 5)
                    pnlShn.Location = New Drawing.Point(pnlShn.Location.X, spdListRyo.Location.Y)
                    ' When a memo area is requested, it takes another 40 pixels from the grid
                    ' height.
                    spdListRyo.Height = spdListRyo.Height + (intMovePixcel - intListHeiht_add - If(prm_memo_disp, 40, 0))
                    spdListShn.Height = spdListShn.Height + (intMovePixcel - intListHeiht_add)

                Case clsEnum.e_ryo_sel_mode.select_gun '料理選択（他群）

                    Select Case intBtnRowCnt
                        Case 0, 1
                            '料理名一覧移動
                            grpSerch.Location = New Drawing.Point(grpSerch.Location.X, grpSerch.Location.Y + 8)
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, grpSerch.Location.Y + grpSerch.Height + 7)
                            pnlShn.Location = New Drawing.Point(pnlShn.Location.X, spdListRyo.Location.Y)

                            '食品一覧を広げる
                            intListHeiht_add = If(intBtnRowCnt = 0, 38, 29)

                            'ツリー・リスト一覧のサイズ変更
                            trvTkt.Height = trvTkt.Height + (12 - intListHeiht_add)
                            spdListRyo.Height = spdListRyo.Height + (intMovePixcel - intListHeiht_add)
                            spdListShn.Height = spdListShn.Height + (intMovePixcel - intListHeiht_add)
                        ' With both rows shown, select_gun still drops the group 8 pixels and
                        ' shrinks the lists to make room for it.
                        Case 2
                            intListHeiht_add = 8
                            grpSerch.Location = New Drawing.Point(grpSerch.Location.X, grpSerch.Location.Y + intListHeiht_add)
                            spdListRyo.Location = New Drawing.Point(spdListRyo.Location.X, spdListRyo.Location.Y + intListHeiht_add)
                            pnlShn.Location = New Drawing.Point(pnlShn.Location.X, pnlShn.Location.Y + intListHeiht_add)
                            spdListRyo.Height = spdListRyo.Height - (intListHeiht_add + 12)
                            spdListShn.Height = spdListShn.Height - (intListHeiht_add + 32)
                            trvTkt.Height = trvTkt.Height - (intListHeiht_add + 5)

                    End Select

            End Select

            '選択画面幅設定
            pri_init_pos_grp_serch_X = grpSerch.Location.X
            ' These captured values are what the select_gun branch of the mode setter restores; a
            ' non-zero Y marks them as captured.
            pri_init_pos_grp_serch_Y = grpSerch.Location.Y
            pri_init_pos_list_ryo_X = spdListRyo.Location.X
            pri_init_pos_list_ryo_Y = spdListRyo.Location.Y
            pri_init_size_list_ryo = spdListRyo.Size
            pri_init_size_list_shn = spdListShn.Size


            '料理一覧
            Select Case Prp_RyoriSelMode
                ' Modes that hand several dishes to the host get multi-row selection, read by
                ' fncGetSelectRyoInfo; the other modes select one row.
                Case clsEnum.e_ryo_sel_mode.select_gun, clsEnum.e_ryo_sel_mode.select_kanri, clsEnum.e_ryo_sel_mode.moto_seisaku,
                     clsEnum.e_ryo_sel_mode.kanri_nmchg
                    spdListRyo.subSetInit(clsEnum.e_spd_op_mode.row_multi, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, False, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, True, False)
                Case Else
                    spdListRyo.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, False, True, True, Nothing, False, False, -1, False, False, True, True, False, 0, True, False, False, True, False)
            End Select

            '料理一覧列
            'キー項目
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            '行番号キー
            spdListRyo.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "行番号ｷｰ", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 0, 99999.0, 0.0, False, 1D, "0")

            '並び替え用（調理形態）
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "sort調理形態", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            '並び替え用（キー）
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "sortｷｰ", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            '並び替え用（かな）
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "sortかな", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            'イメージファイル
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "イメージファイル", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            'No
            spdListRyo.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 31, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 0, 9999.0, 0.0, False, 1D, "0")

            '料理名
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名", pro_def_col_width(e_col_no.ryo_nm), True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "料理名", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            '料理名かな
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名かな", pro_def_col_width(e_col_no.ryo_nm_kana), True, False, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            'メモ
            spdListRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "メモ", pro_def_col_width(e_col_no.memo), True, True, Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

            spdListRyo.subSetScrollvar(False, True)
            spdListRyo.subSetExecFlg(False)

            ' The work tables must exist before the tree is filled, because selecting a node below
            ' already reads through subSetDataView, which joins them.
            subSetWkTbl(False)


            'トリーデータ(大分類～調理形態小分類)
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.o_ryo_sel _
                                                            , , "TDM.調理形態表示名<>'' AND TSM.調理形態表示名<>''")
                ' Rows arrive grouped by major form. A top node is added whenever the major
                ' changes, and each row adds one child. Tags hold major, minor, major display
                ' order and minor display order, tab-separated, with minor 0 on the top node.
                Dim intIdx As Integer = -1
                Dim intIdx2 As Integer = 0
                Dim strOldChouriDai As String = "0"
                Dim strChouriDai As String = ""


                For i As Integer = 0 To dt.Rows.Count - 1
                    strChouriDai = dt.Rows(i).Item("調理形態大分類")

                    If Not strOldChouriDai = strChouriDai Then

                        ' The wanted major is opened only when the loop leaves it, so all of its
                        ' children already exist; the check after the loop covers the last major.
                        ' For example, with rows of majors 1, 1, 2 and t_dai 1, this runs at the
                        ' third row on node 0.
                        If prmKey.ryori.t_dai > 0 AndAlso CDbl(strOldChouriDai) = prmKey.ryori.t_dai Then
                            subTrvInitTenkai(intIdx, prmKey.ryori.t_sho, prmKey.ryori.ryo_no)
                        End If

                        trvTkt.Nodes.Add(dt.Rows(i).Item("大分類表示名称").ToString)
                        intIdx = intIdx + 1
                        intIdx2 = 0

                        trvTkt.Nodes(intIdx).Tag = strChouriDai & vbTab & "0" & vbTab & dt.Rows(i).Item("大分類表示順").ToString & vbTab & "0"
                    End If
                    trvTkt.Nodes(intIdx).Nodes.Add(dt.Rows(i).Item("小分類表示名称").ToString)
                    trvTkt.Nodes(intIdx).Nodes(intIdx2).Tag = strChouriDai _
                        & vbTab & dt.Rows(i).Item("調理形態小分類").ToString & vbTab & dt.Rows(i).Item("大分類表示順").ToString _
                        & vbTab & dt.Rows(i).Item("小分類表示順").ToString

                    intIdx2 = intIdx2 + 1
                    strOldChouriDai = strChouriDai

                Next

                If prmKey.ryori.t_dai > 0 AndAlso CDbl(strOldChouriDai) = prmKey.ryori.t_dai Then
                    subTrvInitTenkai(intIdx, prmKey.ryori.t_sho, prmKey.ryori.ryo_no)
                End If

            End Using

            ' Without a preselected form, the first top node is chosen, which also triggers the
            ' first read through AfterSelect.
            If IsNothing(trvTkt.SelectedNode) = True Then
                trvTkt.SelectedNode = trvTkt.Nodes.Item(0)
            End If

            Select Case CInt(_Prp_RyoriSelMode)
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                    pri_flg_Serch = True
            End Select


            spdListRyo.subSetColResizeble(e_col_no.ryo_nm, True)
            spdListRyo.subSetColResizeble(e_col_no.ryo_nm_kana, True)
            spdListRyo.subSetColResizeble(e_col_no.memo, True)

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally
            pri_load_flg = False
        End Try

    End Sub

    ''' <summary>
    ''' Selects the child of top node prm_dai_idx whose minor form is prm_sho_no, which reads its
    ''' dishes through AfterSelect. For a dish number above 0 it then finds that dish in the grid by
    ''' its No, shows it, activates it and scrolls to it. Split() with no arguments splits on white
    ''' space, tabs included.
    ''' </summary>
    Private Sub subTrvInitTenkai(ByVal prm_dai_idx As Integer, ByVal prm_sho_no As Integer, ByVal prm_ryo_no As Integer)
        Dim intRyoriNo As Integer = 0
        Try
            For i As Integer = 0 To trvTkt.Nodes(prm_dai_idx).Nodes.Count - 1

                Dim strKey As String() = trvTkt.Nodes(prm_dai_idx).Nodes(i).Tag.ToString.Split()

                If strKey(1) = prm_sho_no Then

                    trvTkt.SelectedNode = trvTkt.Nodes(prm_dai_idx).Nodes(i)
                    Exit For

                End If

            Next

            If prm_ryo_no > 0 Then

                For i As Integer = 0 To spdListRyo.Prp_RowCnt - 1

                    intRyoriNo = Integer.Parse(spdListRyo.fncGetText(i, e_col_no.no, True))

                    If intRyoriNo = prm_ryo_no Then

                        spdListRyo_evtMouseMove(i)
                        spdListRyo.subSetActiveRow(i)
                        spdListRyo.subSetTopRow(i)
                        Exit For
                    End If

                Next

            End If

            ' Picking a node leaves the all-forms search switched off.
            chkSerchAll.Checked = False

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the dish grid. It picks the scope (all forms or the active node), loads any forms
    ''' not yet cached through subSetDataView, and builds a DataView filter from the buttons, search
    ''' text and substitution boxes. It then collapses the detail rows of each dish into one grid
    ''' row. Finally it selects row 0, updates the count label, raises the row-count events and
    ''' resets column widths.
    ''' </summary>
    Protected Sub subOvrRead()

        Try
            Dim chrFlt() As String = {""}
            Dim strRyoKey As String = ""
            Dim strRyoName As String = ""
            Dim strRyoGroupKey As String = ""
            Dim strSerchWord As String
            Dim aryKey As String() = Nothing
            Dim strTktDai As String = ""

            Me.Cursor = Cursors.WaitCursor

            spdListShn.subSetListDataInit()

            ' Reset to the aggregate marker; the node branch below overwrites it with the node's
            ' minor form.
            pri_tkt = "0"

            If chkSerchAll.Checked = True Then
                ' All forms: subSetDataView(0, 0) loads every form not yet cached, and the filter
                ' keeps any major above 0.
                chrFlt(e_key.dai) = "調理形態大分類 > 0 "
                subSetDataView(0, 0)
            Else
                ' A top node has minor 0 and filters by major only, giving the aggregate view; a
                ' child filters by both forms.
                aryKey = pri_active_node.Tag.ToString().Split(vbTab)
                strTktDai = aryKey(e_key.dai)
                pri_tkt = aryKey(e_key.sho)
                chrFlt(e_key.dai) = "調理形態大分類 = " & strTktDai
                If Not pri_tkt = "0" Then
                    chrFlt(e_key.dai) = chrFlt(e_key.dai) & " AND 調理形態小分類 = " & pri_tkt
                End If
                subSetDataView(CInt(strTktDai), CInt(pri_tkt))
            End If

            ' Column 9 is the memo column; its header names what subSetRyoriRow writes into it for
            ' this scope.
            spdListRyo.subSetColHeadInf(0, 9, If(pri_tkt = "0", "調理形態", "メモ"))

            '検索ワードの呼び出し
            strSerchWord = pri_clsDb.fncStzSql(txtSerchText.Text.Trim).Replace("%", "％").Replace("_", "＿").Replace("*", "＊").Replace("[", "［").Replace("]", "］")

            ' The registration modes ignore the category buttons and the search text.
            Select Case CInt(_Prp_RyoriSelMode)
                Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                Case Else
                    '材料区分に指定ありの場合
                    If uscRdoZai.Prp_BtnSelectedIdx > 0 Then
                        chrFlt(e_key.dai) = chrFlt(e_key.dai) & String.Format("AND 材料区分 = {0} ", uscRdoZai.Prp_BtnSelectedIdx)
                    End If
                    '料理区分に指定ありの場合
                    If uscRdoRyoKbn.Prp_BtnSelectedIdx > 0 Then
                        chrFlt(e_key.dai) = chrFlt(e_key.dai) & String.Format("AND 料理区分 = {0} ", uscRdoRyoKbn.Prp_BtnSelectedIdx)
                    End If
                    '検索キーに対応（料理名）
                    If (uscRdoRyoShn.Prp_rdoSelectedIdx = e_serchstr_kbn.ryori AndAlso strSerchWord.Length > 0) Then
                        ' %, _, *, [ and ] in the search word were replaced by full-width forms
                        ' above, so typed characters cannot act as LIKE wildcards; the word may
                        ' appear anywhere in the name or the kana.
                        chrFlt(e_key.dai) = chrFlt(e_key.dai) & String.Format("AND (料理名 + ' ' LIKE '%{0}%' OR 料理名かな + ' ' LIKE '%{0}%') ", strSerchWord)
                    End If
            End Select

            ' With the substitution panel shown: chkDaigaeAri alone keeps dishes that have a row
            ' in the substitution work table, chkDaigaeNasi alone keeps those without, both
            ' checked add nothing, and neither adds 表示順=0.
            If pnlDaigaeSerch.Visible = True Then
                If chkDaigaeAri.Checked = False AndAlso chkDaigaeNasi.Checked = False Then
                    '全て
                    chrFlt(e_key.dai) = chrFlt(e_key.dai) & "AND 表示順=0 "
                ElseIf chkDaigaeAri.Checked = True AndAlso chkDaigaeNasi.Checked = False Then
                    '代替済みのみ
                    chrFlt(e_key.dai) = chrFlt(e_key.dai) & "AND 代替設定フラグ = 1 "
                ElseIf chkDaigaeAri.Checked = False AndAlso chkDaigaeNasi.Checked = True Then
                    '未代替のみ
                    chrFlt(e_key.dai) = chrFlt(e_key.dai) & "AND 代替設定フラグ = 0 "
                Else
                    '全て
                End If
            End If

            pri_ryo_dv.RowFilter = chrFlt(e_key.dai)

            Dim intPreRow As Integer = 0

            ' Sorting by display order, dish and detail number keeps the detail rows of each dish
            ' together, which the break-key loop below relies on.
            pri_ryo_dv.Sort = "表示順, 料理番号, 明細番号 "

            Using dtRyori As DataTable = pri_ryo_dv.ToTable()

                Dim strRyoriName As String = ""
                Dim strCurentFlagAllery As String = ""
                Dim intMeisaiCnt As Integer = 0
                Dim intNextRow As Integer = 0
                Dim intRow As Integer = 0
                Dim strCurentBrakeKey As String = ""
                Dim strNextbrakeKey As String = ""
                Dim strCurentSortKana As String = ""
                Dim dblSoushouritu As Decimal() = Nothing

                If (dtRyori.Rows.Count > 0) Then
                    With dtRyori.Rows(0)
                        ' BRAKE_KEY joins major (3 digits), minor (3 digits) and dish number (4
                        ' digits). For example, 2, 15 and 7 give 0020150007. A change in it marks
                        ' the start of a new dish.
                        strCurentBrakeKey = .Item("BRAKE_KEY")
                    End With
                End If

                Select Case CInt(_Prp_RyoriSelMode)
                    Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                        ' Registration modes get a fixed grid of pri_conRyoEditCnt numbered rows,
                        ' each keyed with its form and slot number. Dishes land at row 料理番号 - 1,
                        ' and unused numbers stay as empty keyed rows.
                        spdListRyo.subSetListDataInit(pri_conRyoEditCnt)
                        spdListRyo.subSetAutoNo(6)
                        For i As Integer = 1 To spdListRyo.Prp_RowCnt
                            strRyoKey = strTktDai & vbTab & pri_tkt & vbTab & "0"
                            strRyoKey = strRyoKey & vbTab & "0" & vbTab & i.ToString
                            spdListRyo.subSetValue(i - 1, e_col_no.key, strRyoKey)
                        Next
                        ReDim bytImage(spdListRyo.Prp_RowCnt - 1)
                    Case Else
                        ' Other modes size the grid for the detail-row count, an upper bound on
                        ' the dish count, and trim it after the loop.
                        spdListRyo.subSetListDataInit(dtRyori.Rows.Count)
                        bytImage = Nothing
                        ReDim bytImage(dtRyori.Rows.Count)
                End Select

                ' One running total per main nutrient, reset at each dish break.
                ReDim dblSoushouritu(pro_main_eiyoka.Length - 1)

                pri_row_to_shnname.Clear()
                pri_row_to_eiyoka.Clear()

                Dim intEiyoIdx As Integer = 0
                Dim ary_shnName As New StringBuilder
                Dim strKeyall As New StringBuilder
                Dim blnSelect As Boolean = False

                For i As Integer = 0 To dtRyori.Rows.Count - 1
                    With dtRyori.Rows(i)

                        ' On a break, the finished dish is written from its last detail row, i -
                        ' 1, and the accumulators are reset. The first row never breaks, because
                        ' the key was primed from it.
                        If strCurentBrakeKey <> .Item("BRAKE_KEY") Then
                            With dtRyori.Rows(i)
                                strCurentBrakeKey = .Item("BRAKE_KEY")
                            End With

                            intNextRow = i - 1
                            blnSelect = False

                            blnSelect = True

                            ' With food-name search, the dish is kept only if the search word
                            ' occurs in the joined readings and names of its foods.
                            If (uscRdoRyoShn.Prp_rdoSelectedIdx = e_serchstr_kbn.shokuhin AndAlso strSerchWord.Length > 0) Then
                                If fncSerchChk(strKeyall.ToString(), strSerchWord) = False Then
                                    blnSelect = False
                                End If
                            End If

                            If blnSelect = True Then
                                subSetRyoriRow(pri_clsDb, dtRyori.Rows(intNextRow), intNextRow, intRow, intMeisaiCnt, strCurentFlagAllery, ary_shnName.ToString(), dblSoushouritu)
                                intRow = intRow + 1
                            End If

                            ary_shnName.Length = 0
                            ary_shnName.Clear()
                            strKeyall.Length = 0
                            strKeyall.Clear()
                            intMeisaiCnt = 0
                            dblSoushouritu = Nothing
                            ReDim dblSoushouritu(pro_main_eiyoka.Length - 1)
                            strCurentFlagAllery = ""

                        End If

                        '料理内にアレルギー食品があるかをチェック
                        If .Item("アレルギーフラグ") = 1 OrElse .Item("複合食品アレルギーフラグ") = 1 Then
                            ' A food with either allergy flag marks the dish and prefixes its own
                            ' name with the mark; other foods get two spaces so the names line up.
                            strCurentFlagAllery = clsShard.pub_strAryMark
                            strRyoriName = clsShard.pub_strAryMark
                        Else
                            strRyoriName = "  "
                        End If

                        ' Food names and search text are tab-separated per dish; subSetListShn
                        ' splits the names apart again.
                        If (intMeisaiCnt > 0) Then
                            ary_shnName.Append(vbTab)
                            strKeyall.Append(vbTab)
                        End If

                        ary_shnName.Append(strRyoriName).Append(.Item("呼び名"))
                        strKeyall.Append(.Item("ひらがな")).Append(.Item("呼び名"))

                        intMeisaiCnt = intMeisaiCnt + 1
                        ' Adds this food's value of each main nutrient, read from the column 栄養価
                        ' plus its number.
                        For intIdx As Integer = 0 To pro_main_eiyoka.Length - 1
                            dblSoushouritu(intIdx) += .Item("栄養価" & pro_main_eiyoka(intIdx))
                        Next

                    End With
                Next

                ' The last dish has no following break, so it is written here under the same
                ' search rule.
                If dtRyori.Rows.Count > 0 Then
                    blnSelect = True
                    If (uscRdoRyoShn.Prp_rdoSelectedIdx = e_serchstr_kbn.shokuhin AndAlso strSerchWord.Length > 0) Then
                        If fncSerchChk(strKeyall.ToString(), strSerchWord) = False Then
                            blnSelect = False
                        End If
                    End If

                    If blnSelect = True Then
                        intNextRow = dtRyori.Rows.Count - 1
                        subSetRyoriRow(pri_clsDb, dtRyori.Rows(intNextRow), intNextRow, intRow, intMeisaiCnt, strCurentFlagAllery, ary_shnName.ToString(), dblSoushouritu)
                        intRow = intRow + 1
                    End If

                    Select Case CInt(_Prp_RyoriSelMode)
                        Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                        Case Else
                            ' Trims the grid to the dishes written, and bytImage to intRow + 1
                            ' entries.
                            spdListRyo.subSetRowCnt(intRow)
                            ReDim Preserve bytImage(intRow)
                    End Select
                End If
            End Using

            If spdListRyo.Prp_RowCnt > 0 Then
                spdListRyo.subSetActiveRow(0)
                spdListRyo.subSetTopRow(0)
                ' Registration modes treat the first row as clicked, which raises evtRyoriSelect;
                ' the other modes only show its details.
                If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_nmchg _
                    OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_move Then
                    Me.spdListRyo_evtCellClick(0, 0, False, True)

                Else
                    spdListRyo_evtMouseMove(0)

                End If

                lblRyoCnt.Text = spdListRyo.Prp_RowCnt.ToString & " 件"
                spdListRyo.TabStop = True
            Else
                ' With no dishes, the picture, nutrients and food list are cleared and the grid
                ' leaves the tab order.
                picPicture.BackgroundImage = Nothing
                uscEiyokaMain.subSetEiyouka(New String() {0, 0, 0, 0, 0, 0})
                lblRyoCnt.Text = "0 件"
                spdListRyo.TabStop = False
                spdListShn.subSetListDataInit()
            End If


            RaiseEvent evtRowCountChanged(spdListRyo.Prp_RowCnt)

            RaiseEvent evtRyoriRead(spdListRyo.Prp_RowCnt)

            subSetColWidth()
            pri_sort_asc = True
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally
            spdListRyo.subSetExecFlg()

            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Writes one dish into the grid from the last of its detail rows, which carries the dish-level
    ''' columns. It stores the food names, nutrient totals and image bytes under the row index
    ''' written to, and puts that index into the row_key column. In registration modes the index is
    ''' 料理番号 - 1; otherwise it is prm_row_no.
    ''' </summary>
    Private Sub subSetRyoriRow(ByVal prm_db As clsDbMain _
                                , ByVal prm_dr As DataRow _
                                , ByVal prm_rec_no As Integer _
                                , ByVal prm_row_no As Integer _
                                , ByVal prm_shn_cnt As Integer _
                                , ByVal prm_ryo_arl_mark As String _
                                , ByVal prm_shn_name As String _
                                , ByVal prm_eiyoka() As Decimal)

        Dim strImgFileNm As String = ""
        Dim intRowNo As Integer = 0
        Dim ary_row_key As New StringBuilder
        Dim str_value As String = ""

        intRowNo = 0
        ary_row_key.Length = 0
        ary_row_key.Clear()
        Select Case CInt(_Prp_RyoriSelMode)
            Case clsEnum.e_ryo_sel_mode.kanri, clsEnum.e_ryo_sel_mode.kanri_nmchg
                intRowNo = prm_dr.Item("料理番号") - 1
            Case Else
                intRowNo = prm_row_no
        End Select

        With prm_dr
            '料理区分選択で全てを選択の場合、分類表示順を先頭に付与する
            str_value = String.Format("{0:D4}", .Item("表示順"))
            ' Sort keys are zero-padded text so they sort as numbers. For example, display order
            ' 12, dish 7 and detail 3 give 0012 and 0012_007_03.
            spdListRyo.subSetText(intRowNo, e_col_no.sort_tkt, str_value)
            str_value = String.Format("{0:D4}_{1:D3}_{2:D2}", .Item("表示順"), .Item("料理番号"), .Item("明細番号"))
            spdListRyo.subSetText(intRowNo, e_col_no.sort_key, str_value)

            'かな検索用
            If .Item("料理名かな").ToString.Trim.Length = 0 Then
                spdListRyo.subSetText(intRowNo, e_col_no.sort_kana, .Item("料理名"))
            Else
                spdListRyo.subSetText(intRowNo, e_col_no.sort_kana, .Item("料理名かな"))
            End If

            'No列に料理番号を設定
            spdListRyo.subSetValue(intRowNo, e_col_no.no, .Item("料理番号"))

            spdListRyo.subSetText(intRowNo, e_col_no.ryo_nm, .Item("料理名"))

            spdListRyo.subSetText(intRowNo, e_col_no.ryo_nm_kana, .Item("料理名かな"))

            '調理形態
            spdListRyo.subSetTag(intRowNo, e_col_no.memo, .Item("調理形態表示名"))

            '集計時は集計名表示
            '通常は大分類名+調理形態名
            If pri_tkt = "0" Then
                ' The tag keeps the plain form name for btnListSel and daigae to restore. In an
                ' aggregate view the text is the form name, prefixed with the major name and a
                ' hyphen while chkSerchAll is checked; in a single-form view it is the dish memo.
                spdListRyo.subSetText(intRowNo, e_col_no.memo, (If(chkSerchAll.Prp_Checked, .Item("大分類名") & "-", "") & .Item("調理形態表示名")))
            Else
                spdListRyo.subSetText(intRowNo, e_col_no.memo, .Item("メモ") & " ")
            End If

            'コンボのキー情報作成
            ary_row_key.Append(.Item("調理形態大分類")).Append(vbTab).Append(.Item("調理形態小分類")).Append(vbTab).Append("0")
            ' The key is major, minor, 0, 0 and dish number, tab-separated; a row click splits it
            ' into pri_Key.select_inf.
            ary_row_key.Append(vbTab).Append("0").Append(vbTab).Append(.Item("料理番号"))

            'キー情報設定
            spdListRyo.subSetText(intRowNo, e_col_no.key, ary_row_key.ToString())
            '処理分量設定
            spdListRyo.subSetTag(intRowNo, e_col_no.key, prm_shn_cnt)

            'イメージファイル(転送処理で使用する可能性があるため列も作成している。非表示にしてはいけない)
            strImgFileNm = .Item("イメージファイル名")
            ' Image bytes are fetched here during the read, so showing a dish later uses the
            ' stored bytes.
            If strImgFileNm.Length > 0 Then
                spdListRyo.subSetText(intRowNo, e_col_no.image, strImgFileNm)
                bytImage(intRowNo).bt = prm_db.fncGetImageByte(strImgFileNm)
            End If

            ary_row_key.Length = 0
            ary_row_key.Clear()
            ' Totals are joined with tabs in pro_main_eiyoka order; subRyoriSelected reads them
            ' back.
            For i As Integer = 0 To prm_eiyoka.Length - 1
                If i > 0 Then ary_row_key.Append(vbTab)
                ary_row_key.Append(prm_eiyoka(i).ToString())
            Next

            '料理名選択用
            pri_row_to_eiyoka.Item(intRowNo) = ary_row_key.ToString()
            pri_row_to_shnname.Item(intRowNo) = prm_shn_name
            ' Storing the side-store index in the row itself lets lookups survive re-sorting.
            spdListRyo.subSetValue(intRowNo, e_col_no.row_key, intRowNo)

        End With
    End Sub

    ''' <summary>
    ''' Fills the food list from the tab-separated names stored under the row's row_key value; a
    ''' negative row only clears the list.
    ''' </summary>
    Private Sub subSetListShn(ByVal prm_intRow As Integer)

        Dim objDb As clsDbMain
        Dim aryRyoriNameKana As String()
        Dim intMeisaiNo As Integer

        Try
            objDb = New clsDbMain

            If prm_intRow < 0 Then
                spdListShn.subSetListDataInit()
                Exit Sub
            End If

            spdListShn.subSetExecFlg(True)

            intMeisaiNo = CInt(spdListRyo.fncGetValue(prm_intRow, CInt(e_col_no.row_key), True))
            aryRyoriNameKana = pri_row_to_shnname.Item(intMeisaiNo).Split(vbTab)

            spdListShn.subSetListDataInit(aryRyoriNameKana.Length)

            spdListShn.subSetAutoNo(e_col_no_mei.no)

            For intIdx As Integer = 0 To aryRyoriNameKana.Length - 1
                spdListShn.subSetValue(intIdx, e_col_no_mei.shn_nm, aryRyoriNameKana(intIdx))
            Next

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally
            spdListShn.subSetExecFlg()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the dishes for a tree node. A top node (minor 0) is expanded and, outside the
    ''' registration modes, shown as an aggregate of its forms; registration modes leave the grid
    ''' empty for it and disable the name search. A child node is read and, in registration modes
    ''' with pri_flg_Serch set, jumps to the dish named in the search box. pri_node_sel_flg stays
    ''' raised throughout.
    ''' </summary>
    Private Sub subNodeSelect(ByVal prm_node As Windows.Forms.TreeNode)

        Dim blnAfterRead As Boolean

        pri_node_sel_flg = True
        Try

            picPicture.BackgroundImage = Nothing
            uscEiyokaMain.subSetEiyouka(New String() {0, 0, 0, 0, 0, 0})
            lblRyoCnt.Text = "0 件"
            spdListRyo.TabStop = False
            ' Picking a node switches off the all-forms search.
            chkSerchAll.Checked = False

            pri_active_node = prm_node
            blnAfterRead = False

            pri_chouri_dai = prm_node.Tag.ToString.Split(vbTab)(0)
            pri_chouri_sho = prm_node.Tag.ToString.Split(vbTab)(1)

            If prm_node.Tag.ToString.Split(vbTab)(1) = "0" Then

                spdListRyo.subSetListDataInit()
                spdListShn.subSetListDataInit()

                If Not prm_node.IsExpanded Then
                    prm_node.Toggle()
                End If

                Select Case CInt(_Prp_RyoriSelMode)

                    Case clsEnum.e_ryo_sel_mode.kanri _
                        , clsEnum.e_ryo_sel_mode.kanri_nmchg
                        btnRyoNameSearch.Enabled = False

                        ' Tells the host the grid is now empty.
                        RaiseEvent evtRowCountChanged(spdListRyo.Prp_RowCnt)

                    Case Else

                        subOvrRead()

                End Select

            Else

                blnAfterRead = True

                subOvrRead()

                Select Case CInt(_Prp_RyoriSelMode)
                    Case clsEnum.e_ryo_sel_mode.kanri _
                                        , clsEnum.e_ryo_sel_mode.kanri_nmchg

                        If pri_flg_Serch = True Then
                            ' All-match mode looks for the exact name within this form only and
                            ' shows no message when it is absent.
                            subRyoNameSearch(pri_chouri_dai, pri_chouri_sho, True)
                        End If

                        btnRyoNameSearch.Enabled = True
                End Select

            End If

        Finally
            pri_node_sel_flg = False
        End Try

    End Sub

    ''' <summary>
    ''' 料理選択時の処理
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    Private Sub subRyoriSelected(ByVal prm_intRow As Integer)

        ' Shows the details of a grid row. The row_key cell gives the index into the side stores,
        ' from which the food list, nutrient totals and photo are taken. A row with no stored
        ' totals, such as an empty registration slot, clears the food list and zeros the
        ' nutrients.
        Try
            Dim intMeisaiNo As Integer
            intMeisaiNo = CInt(spdListRyo.fncGetValue(prm_intRow, CInt(e_col_no.row_key), True))

            If pri_row_to_eiyoka.Item(intMeisaiNo) Is Nothing Then
                uscEiyokaMain.subSetEiyouka(New String() {"0", "0", "0", "0", "0", "0"})
                spdListShn.subSetListDataInit()
                Exit Sub
            End If

            Call subSetListShn(prm_intRow)

            Dim dblEiyo(5) As Double
            Dim strEiyokaList As String = pri_row_to_eiyoka.Item(intMeisaiNo)
            Dim aryEiyoka As String() = strEiyokaList.Split(vbTab)
            ' Val turns each stored total back into a number for the six nutrient boxes.
            For i As Integer = 0 To aryEiyoka.Length - 1
                dblEiyo(i) = Val(aryEiyoka(i))
            Next

            uscEiyokaMain.subSetEiyouka(New String() {dblEiyo(0), dblEiyo(1), dblEiyo(2), dblEiyo(3), dblEiyo(4), dblEiyo(5)})
            pri_strPicDirNm = pri_Key.pic_dir
            ' The picture folder gets a trailing backslash when it lacks one.
            If Not pri_strPicDirNm.Substring(pri_strPicDirNm.Length - 1) = "\" Then
                pri_strPicDirNm = pri_strPicDirNm & "\"
            End If


            ' A non-empty byte array is decoded. pri_img keeps a full-size copy for
            ' fncGetActivePic, while the box shows a copy scaled to its own size. The old
            ' background is disposed only after it has been replaced.
            If (IsNothing(bytImage(intMeisaiNo).bt) = False AndAlso bytImage(intMeisaiNo).bt.Length) Then

                Dim clsCom As New clsCommon
                Using tmpImg As Image = clsCom.ByteArrayToImage(bytImage(intMeisaiNo).bt)
                    pri_img = New Bitmap(tmpImg)
                    Dim oldBgImg As Image = picPicture.BackgroundImage
                    picPicture.BackgroundImage = New Bitmap(tmpImg, picPicture.Width, picPicture.Height)
                    If oldBgImg IsNot Nothing Then oldBgImg.Dispose()
                End Using

            Else
                Dim oldBgImg As Image = picPicture.BackgroundImage
                picPicture.BackgroundImage = Nothing
                If oldBgImg IsNot Nothing Then oldBgImg.Dispose()
                pri_img = Nothing
            End If

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the grid widths from pro_def_col_width minus the vertical scroll bar width. In
    ''' aggregate views the No column is hidden and its width added to the name column. For example,
    ''' with a 17-pixel bar the name gets 31 + 268 - 17 = 282 pixels, otherwise 268 - 17 = 251.
    ''' </summary>
    Private Sub subSetColWidth()

        Dim intWidth As Integer
        Dim intRyoName As Integer

        intWidth = spdListRyo.fncGetVclSrlBarWidth()

        '集計表示の場合はNo列を非表示にし、その幅を料理名に加える
        '並び替えスクロールバーを考慮
        intRyoName = 0
        If pri_tkt = "0" Then
            spdListRyo.subSetColVisible(e_col_no.no, e_col_no.no, False)
            spdListRyo.subSetColWidth(e_col_no.ryo_nm, e_col_no.ryo_nm, pro_def_col_width(e_col_no.no) + pro_def_col_width(e_col_no.ryo_nm) - intWidth)
        Else
            spdListRyo.subSetColVisible(e_col_no.no, e_col_no.no, True)
            spdListRyo.subSetColWidth(e_col_no.ryo_nm, e_col_no.ryo_nm, pro_def_col_width(e_col_no.ryo_nm) - intWidth)
        End If

        spdListRyo.subSetColWidth(e_col_no.ryo_nm_kana, e_col_no.ryo_nm_kana, pro_def_col_width(e_col_no.ryo_nm_kana))
        spdListRyo.subSetColWidth(e_col_no.memo, e_col_no.memo, pro_def_col_width(e_col_no.memo))

    End Sub

#End Region

    ''' <summary>
    ''' Searches dishes by name or kana across all forms. In next mode (prm_blnAllMatch False) it
    ''' steps to the first hit after the current row in tree order, wrapping to the first hit and
    ''' changing the tree node when the hit lies elsewhere. In all-match mode it looks for an exact
    ''' name in the given form. The chosen dish is activated at row 料理番号 - 1, the fixed registration
    ''' layout.
    ''' </summary>
    Private Sub subRyoNameSearch(ByVal prm_intChouri_Dai As Integer, ByVal prm_intChouri_Sho As Integer, Optional ByVal prm_blnAllMatch As Boolean = False)

        Try

            Dim blnIncludeFlg As Boolean = False

            Dim objDb As New clsDbMain                                                              'データベース関連オブジェクト

            '検索キーの作成
            Dim strSKey As String = objDb.fncStzSql(txtRyoNameSearch.Text.Trim).Replace("%", "％").Replace("_", "＿")  '検索キー
            ' % and _ in the key were replaced by full-width forms above, so they match literally
            ' in the SQL LIKE. A blank key returns at once, and the Finally still runs.
            Dim strWkWhere As String = "WHERE (RM.料理名 + ' ' LIKE '%{0}%' OR RM.料理名かな + ' ' LIKE '%{0}%') "
            Dim strSqlOrder As String = "ORDER BY TSM.表示順, RM.料理番号 "
            Dim strSql As String = ""

            Dim intSelDaiDispNo As Integer = 0
            Dim intSelShoDispNo As Integer = 0
            Dim intSelKaisou_dai As Integer = 0

            spdListRyo.subSetExecFlg(True)

            If strSKey = "" Then Exit Sub
            If prm_blnAllMatch = False AndAlso pri_ryoname_bk = strSKey Then
                '前回と同じ検索内容であれば再取得の必要なし
            Else
                pri_RyoriInfo = Nothing
                ' Element 0 stays empty so that hits are numbered from 1.
                ReDim pri_RyoriInfo(0)
                pri_RyoriCnt = 0

                '検索キー
                strWkWhere = String.Format(strWkWhere, strSKey)

                '料理名検索
                strSql = _
                "SELECT RM.調理形態大分類, RM.調理形態小分類, RM.料理番号, RM.料理名, TDM.表示順 [大分類表示順], TSM.表示順 [小分類表示順] " & vbNewLine & _
                "FROM M_料理 RM " & vbNewLine & _
                "INNER JOIN M_調理形態 TDM ON TDM.調理形態大分類=RM.調理形態大分類 AND TDM.調理形態小分類=0 " & vbNewLine & _
                "INNER JOIN M_調理形態 TSM ON TSM.調理形態大分類=RM.調理形態大分類 AND TSM.調理形態小分類=RM.調理形態小分類 " & vbNewLine & _
                strWkWhere & vbNewLine
                strSql = strSql & strSqlOrder

                Using dtRyoName As DataTable = objDb.fncGetQueryData(strSql)


                    pri_RyoriCnt = dtRyoName.Rows.Count
                    For i As Integer = 0 To dtRyoName.Rows.Count - 1
                        With dtRyoName.Rows(i)
                            ReDim Preserve pri_RyoriInfo(i + 1)
                            pri_RyoriInfo(i + 1).intChouriDai = Integer.Parse(.Item("調理形態大分類"))
                            pri_RyoriInfo(i + 1).intChouriSho = Integer.Parse(.Item("調理形態小分類"))
                            pri_RyoriInfo(i + 1).intRyoriNo = Integer.Parse(.Item("料理番号"))
                            pri_RyoriInfo(i + 1).strRyoriNm = .Item("料理名").ToString.Trim
                            pri_RyoriInfo(i + 1).intChouriDaiDispNo = Integer.Parse(.Item("大分類表示順"))
                            pri_RyoriInfo(i + 1).intChouriShoDispNo = Integer.Parse(.Item("小分類表示順"))
                        End With
                    Next

                End Using

            End If

            If prm_blnAllMatch Then
                pri_index_seach = 0
                For intItem As Integer = 1 To pri_RyoriCnt
                    ' The exact match compares the stored, trimmed name with the escaped key,
                    ' within the given form only.
                    If pri_RyoriInfo(intItem).intChouriDai = prm_intChouri_Dai _
                        And pri_RyoriInfo(intItem).intChouriSho = prm_intChouri_Sho _
                        And pri_RyoriInfo(intItem).strRyoriNm = strSKey Then
                        pri_index_seach = intItem
                        blnIncludeFlg = True
                        Exit For
                    End If
                Next
            Else
                ' After the last hit, the search wraps to the first.
                If pri_RyoriCnt = pri_index_seach Then
                    pri_index_seach = 1
                Else
                    ' Start position: the display orders of the active node and the No of the
                    ' active row.
                    intSelDaiDispNo = pri_active_node.Tag.ToString.Split(vbTab)(2)
                    intSelShoDispNo = pri_active_node.Tag.ToString.Split(vbTab)(3)

                    intSelKaisou_dai = CInt(spdListRyo.fncGetCellText(spdListRyo.fncGetActiveRowIndex(), e_col_no.no, True))

                    For intItem As Integer = 1 To pri_RyoriCnt
                        pri_index_seach = intItem + 1
                        ' Picks the first hit after the start in (major order, minor order, dish
                        ' number) order; And binds tighter than OrElse. For example, from orders
                        ' 2/3 and dish 5, hits 2/3/4, 2/3/8 and 2/4/1 stop at the second. With no
                        ' match the index ends at count + 1 and wraps to 1 below.
                        If pri_RyoriInfo(intItem).intChouriDaiDispNo >= intSelDaiDispNo And pri_RyoriInfo(intItem).intChouriShoDispNo >= intSelShoDispNo And pri_RyoriInfo(intItem).intRyoriNo > intSelKaisou_dai _
                            OrElse pri_RyoriInfo(intItem).intChouriDaiDispNo >= intSelDaiDispNo And pri_RyoriInfo(intItem).intChouriShoDispNo > intSelShoDispNo _
                            OrElse pri_RyoriInfo(intItem).intChouriDaiDispNo > intSelDaiDispNo Then
                            pri_index_seach = pri_index_seach - 1
                            Exit For
                        End If
                    Next

                    If pri_index_seach > pri_RyoriCnt Then
                        pri_index_seach = 1
                    End If
                End If
                blnIncludeFlg = True
            End If

            If pri_RyoriCnt > 0 Then
                With pri_RyoriInfo(pri_index_seach)
                    If blnIncludeFlg Then
                        If Not prm_blnAllMatch Then
                            ' The tree node is changed only when the hit lies in a different form
                            ' from the one shown.
                            If Not pri_chouri_dai = .intChouriDai OrElse Not pri_chouri_sho = .intChouriSho Then
                                ' Cleared while the tree changes, so the node select does not run
                                ' its own exact-name search; it is restored afterwards.
                                pri_flg_Serch = False
                                Dim intSel As Integer = 0
                                For i As Integer = 0 To trvTkt.Nodes.Count - 1
                                    ' Split() with no arguments also splits on the tab in the tag;
                                    ' field 0 is the major form.
                                    Dim strKey As String() = trvTkt.Nodes(i).Tag.ToString.Split()
                                    If strKey(0) = .intChouriDai Then
                                        intSel = i
                                        Exit For
                                    End If
                                Next
                                subTrvInitTenkai(intSel, .intChouriSho, .intRyoriNo)
                                pri_flg_Serch = True
                            End If
                        End If
                        ' Row = dish number - 1 matches the fixed registration grid built in
                        ' subOvrRead.
                        spdListRyo.subSetTopRow(.intRyoriNo - 1)
                        spdListRyo.subSetActiveRow(.intRyoriNo - 1)
                        subRyoriSelected(.intRyoriNo - 1)
                    End If
                End With
            Else
                Dim strPgName As String
                If Not prm_blnAllMatch Then
                    ' The message title is the parent form's text after its last hyphen; all-match
                    ' mode shows no message.
                    strPgName = Me.ParentForm.Text.Substring(Me.ParentForm.Text.LastIndexOf("-") + 1)
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, strPgName.Trim, "検索対象料理が存在しません。", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            pri_ryoname_bk = strSKey
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally
            spdListRyo.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' 料理再読込処理
    ''' </summary>
    ''' <param name="prm_active_row_change">アクティブ行位置を先頭に移動</param>
    ''' <remarks></remarks>
    Public Sub subRyoriReload(Optional ByVal prm_active_row_change As Boolean = True)
        Dim intPreRow As Integer

        Try

            ' Row to restore after the read: 0, or the current active row when
            ' prm_active_row_change is False.
            intPreRow = If(prm_active_row_change, 0, spdListRyo.fncGetActiveRowIndex)

            ' Registration modes drop the cached view so that subSetDataView reloads from the
            ' database; other modes re-filter the cached rows.
            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_nmchg _
                OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_move Then
                pri_ryo_dv = Nothing
            End If

            subOvrRead()

            If spdListRyo.Prp_RowCnt > 0 Then

                ' Re-selects the row and repeats the per-mode reaction: a simulated click in
                ' registration modes, a hover otherwise.
                spdListRyo.subSetActiveRow(intPreRow)
                If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_nmchg _
                    OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_move Then
                    '料理登録（管理）の場合
                    Me.spdListRyo_evtCellClick(intPreRow, 0, False, True)
                Else
                    spdListRyo_evtMouseMove(intPreRow)
                End If

            Else

                spdListShn.subSetListDataInit()

            End If

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' 料理再読込処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subRyoriReloadTkt(ByVal prm_tkt_dai As Integer, ByVal prm_tkt_sho As Integer)
        Dim intTrvIdx As Integer = 0

        Try

            ' Moves the view to one given form. It drops the cache in registration modes, clears
            ' the dish-category button, match choice and search text, then finds the top node of
            ' prm_tkt_dai and selects its child prm_tkt_sho.
            If _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_nmchg _
                OrElse _Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_move Then
                pri_ryo_dv = Nothing
            End If

            uscRdoRyoKbn.Prp_BtnSelectedIdx = 0
            uscRdoRyoShn.Prp_rdoSelectedIdx = 0
            txtSerchText.Text = ""

            chkSerchAll.Checked = False

            pri_tkt = prm_tkt_sho

            intTrvIdx = 0
            ' Tag field 0 of each top node is its major form; on a match the loop stops with
            ' intTrvIdx holding the node index.
            For intIdx As Integer = 0 To trvTkt.Nodes.Count - 1
                intTrvIdx = trvTkt.Nodes(intIdx).Tag.ToString.Split(vbTab)(0)
                If intTrvIdx = prm_tkt_dai Then
                    intTrvIdx = intIdx
                    Exit For
                End If
            Next

            subTrvInitTenkai(intTrvIdx, prm_tkt_sho, 0)
            ' Read explicitly, because selecting the node that is already selected raises no
            ' AfterSelect.
            subOvrRead()

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Returns the number of selected dishes and, through prm_strRyoInf, one string per dish of
    ''' key, name and image file, tab-separated. With a block selection every row of every area
    ''' counts; otherwise only the active row. Rows with a blank name are skipped, and prm_strRyoInf
    ''' is Nothing when no dish remains.
    ''' </summary>
    Public Function fncGetSelectRyoInfo(ByRef prm_strRyoInf As String()) As Integer

        Try

            Dim intRetCnt As Integer = 0
            Dim strRyoName As String = ""
            Dim aryRyoInf As String()
            Dim aryRyoData As clsShard.srtListSelection()
            Dim intRowIdx As Integer

            Dim int_row As Integer

            aryRyoInf = Nothing

            If spdListRyo.fncChkBlockSelected Then
                aryRyoData = spdListRyo.fncGetSelection()
                For intArea As Integer = LBound(aryRyoData) To UBound(aryRyoData)
                    For intIdx As Integer = 0 To aryRyoData(intArea).row_cnt - 1
                        int_row = aryRyoData(intArea).row_no + intIdx
                        If (spdListRyo.fncGetText(int_row, CInt(e_col_no.ryo_nm), True).Trim = "") = False Then
                            ReDim Preserve aryRyoInf(intRetCnt)
                            strRyoName = spdListRyo.fncGetText(int_row, CInt(e_col_no.ryo_nm))
                            '行識別キー,料理名,料理画像
                            aryRyoInf(intRetCnt) = spdListRyo.fncGetText(int_row, CInt(e_col_no.key), True) & vbTab & strRyoName & vbTab & spdListRyo.fncGetText(int_row, CInt(e_col_no.image), True)
                            intRetCnt += 1
                        End If
                    Next
                Next
            Else
                '選択範囲なし
                intRowIdx = spdListRyo.fncGetActiveRowIndex
                If intRowIdx > -1 AndAlso (spdListRyo.fncGetText(intRowIdx, CInt(e_col_no.ryo_nm), True).Trim = "") = False Then
                    ReDim aryRyoInf(0)
                    strRyoName = spdListRyo.fncGetText(intRowIdx, CInt(e_col_no.ryo_nm))
                    '行識別キー,料理名,料理画像
                    aryRyoInf(0) = spdListRyo.fncGetText(intRowIdx, CInt(e_col_no.key), True) & vbTab & strRyoName & vbTab & spdListRyo.fncGetText(intRowIdx, CInt(e_col_no.image), True)
                    intRetCnt = 1
                End If
            End If

            prm_strRyoInf = aryRyoInf

            Return intRetCnt

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try


    End Function

    ''' <summary>
    ''' Returns 1 and the key, name and image of one row, or 0 and an empty string when no row is
    ''' active. With a block selection the row is the end of the first area away from the active
    ''' row: an area from row 4 with 3 rows and active row 4 gives row 6. The selection is then
    ''' cleared and that row made active.
    ''' </summary>
    Public Function fncGetActiveRyoInfo(ByRef prm_strRyoInf As String) As Integer

        Dim strRyoName As String

        Try

            Dim intIdx As Integer = spdListRyo.fncGetActiveRowIndex()
            Dim strRyoInf As String = ""
            Dim intRet As Integer = 0
            Dim aryRyoData As clsShard.srtListSelection()

            If spdListRyo.fncChkBlockSelected Then

                aryRyoData = spdListRyo.fncGetSelection()

                With aryRyoData(0)

                    intIdx = If(.row_no = intIdx, .row_no + .row_cnt - 1, .row_no)

                End With

                spdListRyo.subClearSelection()

            End If

            If intIdx > -1 Then
                strRyoName = spdListRyo.fncGetText(intIdx, CInt(e_col_no.ryo_nm))
                '行識別キー,料理名,料理画像
                strRyoInf = spdListRyo.fncGetText(intIdx, CInt(e_col_no.key), True) & vbTab & strRyoName & vbTab & spdListRyo.fncGetText(intIdx, CInt(e_col_no.image), True)
                spdListRyo.subSetActiveRow(intIdx)

                intRet = 1
            End If

            prm_strRyoInf = strRyoInf
            Return intRet
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try


    End Function

    ''' <summary>
    ''' 選択された料理の写真を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetActivePic() As Image
        Return pri_img
    End Function

    ''' <summary>
    ''' Acts as a click on the active cell, with the same events and mode rules.
    ''' </summary>
    Public Sub subRyoSel()
        Call spdListRyo_evtCellClick(spdListRyo.fncGetActiveRowIndex, spdListRyo.fncGetActiveColIndex, False)
    End Sub

    ''' <summary>
    ''' Creates or drops the two work tables. Creating builds the cooking-form table and the
    ''' substitution table with primary keys, ignoring errors such as a table that already exists.
    ''' It then fills the substitution table with each distinct form and dish from M_料理代替.
    ''' subSetDataView fills the cooking-form table later.
    ''' </summary>
    Private Sub subSetWkTbl(ByVal prm_drop As Boolean)

        Dim intIdx As Integer = -1
        Dim strSql() As String = Nothing

        If prm_drop = True Then
            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) = String.Format("DROP TABLE [{0}]", pri_tbl_name_ckt)
            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) = String.Format("DROP TABLE [{0}]", pri_tbl_name_daigae)
        Else
            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            ' += on a string that is still Nothing starts from an empty string.
            strSql(intIdx) += "CREATE TABLE [{0}] (" & vbNewLine
            strSql(intIdx) += vbTab & "[調理形態大分類] [smallint] NOT NULL," & vbNewLine
            strSql(intIdx) += vbTab & "[調理形態小分類] [smallint] NOT NULL" & vbNewLine
            strSql(intIdx) += ") "
            strSql(intIdx) = String.Format(strSql(intIdx), pri_tbl_name_ckt)

            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) += "ALTER TABLE [{0}]" & vbNewLine
            strSql(intIdx) += "ADD CONSTRAINT [PK_{0}] " & vbNewLine
            strSql(intIdx) += "PRIMARY KEY ([調理形態大分類] ,[調理形態小分類] ) "
            strSql(intIdx) = String.Format(strSql(intIdx), pri_tbl_name_ckt)

            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) += "CREATE TABLE [{0}] (" & vbNewLine
            strSql(intIdx) += vbTab & "[調理形態大分類] [smallint] NOT NULL," & vbNewLine
            strSql(intIdx) += vbTab & "[調理形態小分類] [smallint] NOT NULL," & vbNewLine
            strSql(intIdx) += vbTab & "[料理番号] [smallint] NOT NULL" & vbNewLine
            strSql(intIdx) += ") "
            strSql(intIdx) = String.Format(strSql(intIdx), pri_tbl_name_daigae)

            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) += "ALTER TABLE [{0}]" & vbNewLine
            strSql(intIdx) += "ADD CONSTRAINT [PK_{0}] " & vbNewLine
            strSql(intIdx) += "PRIMARY KEY ([調理形態大分類] ,[調理形態小分類] ,[料理番号]) "
            strSql(intIdx) = String.Format(strSql(intIdx), pri_tbl_name_daigae)

            Try
                pri_clsDb.fncDbExec(strSql)
            Catch ex As Exception
            End Try

            pri_clsCom.subSetWkAlr()

            intIdx = -1
            strSql = Nothing
            intIdx = intIdx + 1
            ReDim Preserve strSql(intIdx)
            strSql(intIdx) = "INSERT INTO [{0}] " & vbNewLine
            strSql(intIdx) += "SELECT DISTINCT 調理形態大分類, 調理形態小分類, 料理番号 " & vbNewLine
            strSql(intIdx) += "FROM M_料理代替 "
            strSql(intIdx) = String.Format(strSql(intIdx), pri_tbl_name_daigae)
        End If

        ' Errors from the drop or the insert are ignored as well.
        Try
            pri_clsDb.fncDbExec(strSql)
        Catch ex As Exception
        End Try

        If prm_drop = False Then
            pri_wk_tbl_make_flg = True
        End If


    End Sub

    ''' <summary>
    ''' Loads detail rows for a scope into the cache; (0, 0) means all forms. The cooking-form work
    ''' table lists the forms not loaded yet. The first call fills it with every displayable minor
    ''' form and queries; later calls query and merge only when forms of the scope remain, and each
    ''' load deletes its forms from the table.
    ''' </summary>
    Private Sub subSetDataView(ByVal prm_ckt_dai As Integer, ByVal prm_ckt_sho As Integer)

        Dim blnFlg As Boolean = True
        Dim strSql As String = ""
        Dim strSqlCkt As String = ""

        Try

            ' One row per food of each dish, carrying dish and form columns, food reading, allergy
            ' flags, the substitution flag, BRAKE_KEY and the nutrient columns. The inner join
            ' with the cooking-form work table limits the rows to forms not yet loaded.
            strSql = _
                "SELECT TK.表示順, RI.調理形態大分類, RI.調理形態小分類, RI.料理番号, RI.明細番号 " & vbNewLine & _
                "    , RM.料理区分, RM.材料区分, RM.料理名, RM.料理名かな, RM.メモ, RM.イメージファイル名, TK.調理形態表示名, TKD.調理形態表示名 [大分類名] " & vbNewLine & _
                "    , CASE WHEN SH.呼び名 IS NULL THEN '' ELSE SH.呼び名 END [呼び名] " & vbNewLine & _
                "    , CASE WHEN SH.ひらがな IS NULL THEN '' ELSE SH.ひらがな END [ひらがな] " & vbNewLine & _
                "    , CASE WHEN AL1.食品群 IS NULL THEN '0' ELSE '1' END [アレルギーフラグ] " & vbNewLine & _
                "    , CASE WHEN AL2.食品群 IS NULL THEN '0' ELSE '1' END [複合食品アレルギーフラグ] " & vbNewLine & _
                "    , CASE WHEN RD.調理形態大分類 IS NULL THEN 0 ELSE 1 END [代替設定フラグ] " & vbNewLine & _
                            "    , SUBSTRING(CAST(1000 + RI.調理形態大分類 AS NVARCHAR),2,3)  " & _
                                        "     +SUBSTRING(CAST(1000 + RI.調理形態小分類 AS NVARCHAR),2,3)  " & _
                                        "     +SUBSTRING(CAST(10000+ RI.料理番号 AS NVARCHAR),2,4) AS [BRAKE_KEY] " & vbNewLine & _
                "    " & pro_EiyoSelectSql & _
                "FROM M_料理明細 AS RI " & vbNewLine & _
                   "INNER JOIN M_料理 AS RM " & _
                    "ON  RM.調理形態大分類 = RI.調理形態大分類 " & _
                    "AND RM.調理形態小分類 = RI.調理形態小分類 " & _
                    "AND RM.食種区分 = RI.食種区分 " & _
                    "AND RM.代替番号 = RI.代替番号 " & _
                    "AND RM.料理番号 = RI.料理番号 " & _
                "INNER JOIN [{0}] AS CW ON  CW.調理形態大分類 = RI.調理形態大分類 AND CW.調理形態小分類 = RI.調理形態小分類 " & vbNewLine & _
                "INNER JOIN M_調理形態 TK ON TK.調理形態大分類=RM.調理形態大分類 AND TK.調理形態小分類=RM.調理形態小分類 " & vbNewLine & _
                "INNER JOIN M_調理形態 TKD ON TK.調理形態大分類=TKD.調理形態大分類 AND TKD.調理形態小分類=0 " & vbNewLine & _
                "LEFT JOIN [{1}] AS RD ON  RD.調理形態大分類 = RI.調理形態大分類 AND RD.調理形態小分類 = RI.調理形態小分類 AND RD.料理番号 = RI.料理番号 " & vbNewLine & _
                "LEFT JOIN M_食品 SH ON  RI.食品群 = SH.食品群 AND RI.食品コード = SH.食品コード AND RI.食品枝番 = SH.食品枝番 " & vbNewLine & _
                "LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " & vbNewLine & _
                String.Format("LEFT JOIN [{0}W_食品アレルギー] AL1 ", clsShard.pub_strWkPlace) & vbNewLine & _
                "  ON  RI.食品群 = AL1.食品群 AND RI.食品コード = AL1.食品コード AND RI.食品枝番 = AL1.食品枝番 " & vbNewLine & _
                String.Format("LEFT JOIN [{0}W_複合食品アレルギー] AL2 ", clsShard.pub_strWkPlace) & vbNewLine & _
                "  ON  RI.食品群 = AL2.食品群 AND RI.食品コード = AL2.食品コード AND RI.食品枝番 = AL2.食品枝番 " & vbNewLine

            ' Scope limits are appended as Integer text, so only numbers reach the SQL here.
            If prm_ckt_dai > 0 Then
                strSql = strSql & "WHERE RI.調理形態大分類=" & prm_ckt_dai.ToString & vbNewLine
                If prm_ckt_sho > 0 Then
                    strSql = strSql & "AND RI.調理形態小分類=" & prm_ckt_sho.ToString & vbNewLine
                End If
            End If

            strSql = String.Format(strSql, pri_tbl_name_ckt, pri_tbl_name_daigae)

            strSqlCkt = "SELECT CW.調理形態大分類, CW.調理形態小分類 " & vbNewLine & _
                        "FROM [{0}] AS CW " & vbNewLine

            If prm_ckt_dai > 0 Then
                strSqlCkt = strSqlCkt & "WHERE CW.調理形態大分類=" & prm_ckt_dai.ToString & vbNewLine
                If prm_ckt_sho > 0 Then
                    strSqlCkt = strSqlCkt & "AND CW.調理形態小分類=" & prm_ckt_sho.ToString & vbNewLine
                End If
            End If

            strSqlCkt = String.Format(strSqlCkt, pri_tbl_name_ckt)

            ' First load: the work table is reset to all forms with a minor above 0 and a display
            ' name, then the scope is queried.
            If IsNothing(pri_ryo_dv) Then

                pri_clsDb.fncDbExec(New String() {String.Format("DELETE FROM [{0}] ", pri_tbl_name_ckt)})
                pri_clsDb.fncDbExec(New String() {String.Format("INSERT INTO [{0}] SELECT DISTINCT 調理形態大分類, 調理形態小分類 FROM M_調理形態 WHERE 調理形態小分類>0 AND 調理形態表示名<>''", pri_tbl_name_ckt)})

                pri_ryo_dt = pri_clsDb.fncGetQueryData(strSql)

            Else

                Using dtCkt As DataTable = pri_clsDb.fncGetQueryData(strSqlCkt)

                    ' No unloaded form in scope means the cache already holds it; blnFlg stays
                    ' False and the current view is kept.
                    If dtCkt.Rows.Count > 0 Then

                        Using dtRyori As DataTable = pri_clsDb.fncGetQueryData(strSql)

                            If dtRyori.Rows.Count > 0 Then

                                ' Merge appends the rows of the newly loaded forms to the cached
                                ' table.
                                pri_ryo_dt.Merge(dtRyori)

                            End If

                        End Using

                    Else
                        '再表示前
                        blnFlg = False
                    End If

                End Using

            End If

            If blnFlg = True Then

                ' A new view over the grown table; subOvrRead sets its filter and sort next.
                pri_ryo_dv = New DataView(pri_ryo_dt)

                ' Removes the loaded forms from the work table so later reads of them use the
                ' cache. For example, after (3, 0) every minor form of major 3 is removed.
                strSql = "DELETE FROM [{0}] " & vbNewLine

                If prm_ckt_dai > 0 Then
                    strSql = strSql & "WHERE 調理形態大分類=" & prm_ckt_dai.ToString & vbNewLine
                    If prm_ckt_sho > 0 Then
                        strSql = strSql & "AND 調理形態小分類=" & prm_ckt_sho.ToString & vbNewLine
                    End If
                End If

                strSql = String.Format(strSql, pri_tbl_name_ckt)

                pri_clsDb.fncDbExec(New String() {strSql})

            End If

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

    ''' <summary>
    ''' Re-reads for the current search text unless loading or inside a node select, then refreshes
    ''' the food list of the active row. The font is set again on every call.
    ''' </summary>
    Private Sub subSerchTextChange()


        Try
            '初期セット中の場合当該処理をしないようにする
            If pri_load_flg = False AndAlso pri_node_sel_flg = False Then
                subOvrRead()
                subSetListShn(spdListRyo.fncGetActiveRowIndex())
            End If

            txtSerchText.Font = New Drawing.Font("ＭＳ ゴシック", 11)

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Culture-aware containment test that ignores kana type and width, so katakana or half-width
    ''' input matches the hiragana and names in the text; for example, ニンジン finds にんじん.
    ''' </summary>
    Private Function fncSerchChk(ByVal prm_serch_text As String, ByVal prm_serch_char As String) As Boolean
        Dim blnFlg As Boolean = False
        Try
            Dim ci As System.Globalization.CompareInfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo
            Dim intIndex As Integer = ci.IndexOf(prm_serch_text, prm_serch_char, Globalization.CompareOptions.IgnoreKanaType Or Globalization.CompareOptions.IgnoreWidth)
            If Not intIndex < 0 Then
                blnFlg = True
            End If

            Return blnFlg
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

End Class
