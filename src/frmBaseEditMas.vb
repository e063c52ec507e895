''' <summary>
''' Shows several small master tables, one per screen number, each as a single editable grid in
''' which a record's row position comes from its code. subOvrInitSet picks the columns, target
''' table, window size and data kind from pro_srtPrmkey.gmn_prt_no and stores the layout in
''' srtSetForm. subOvrInitBefore then reads srtSetForm to size the form, grid and buttons, and calls
''' subOvrRead to fill the grid. On save, fncOvrUpdErrChk checks rows for the screens that need it,
''' and subOvrUpdate replaces the table contents with one DELETE followed by an INSERT for each
''' named row. fncOvrGetWhere supplies the one filter shared by the read and the DELETE, so both
''' touch the same set of rows.
''' </summary>
Public Class frmBaseEditMas
    Inherits frmBaseEditOrg

    '------------------------------------------------------------------------------------------------------------------------
    '  モジュール概要 : 標準編集画面（マスタ系画面操作基底クラス）
    '------------------------------------------------------------------------------------------------------------------------

    Protected Structure srtForm
        ''' <summary>
        ''' Layout record filled by subSetGmnInf inside each subOvrInitSet branch and read by
        ''' subOvrInitBefore and subOvrUpdate; name is the window title, which subOvrInitBefore
        ''' applies only when it is not blank.
        ''' </summary>
        Public name As String
        Public gmn_height As Integer
        Public gmn_width As Integer
        Public lst_height As Integer
        ''' <summary>
        ''' Table named directly in the DELETE and INSERT text built by subOvrUpdate, so it must be
        ''' the database table of the screen.
        ''' </summary>
        Public tbl_name As String
        Public btn_size As clsEnum.e_btn_size
        ''' <summary>
        ''' True right-aligns the two buttons against the form's right edge; False lines them up
        ''' from the grid's left edge (see subOvrInitBefore).
        ''' </summary>
        Public btn_pos_back As Boolean

        ''' <summary>
        ''' Defaults give a 734 by 248 window with a 584 pixel list, left-placed buttons and w100h40
        ''' size. Height is passed before width, so ("産地マスタ", "M_産地", 734, 287, ...) gives height
        ''' 734 and width 287. Because srtSetForm is a field, calling this on it changes the stored
        ''' structure in place rather than a copy.
        ''' </summary>
        Public Sub subSetGmnInf(Optional ByVal prm_name As String = "", Optional ByVal prm_tbl_name As String = "", Optional ByVal prm_height As Integer = 734, Optional ByVal prm_width As Integer = 248, Optional ByVal prm_lst_height As Integer = 584, Optional ByVal prm_btn_pos_back As Boolean = False, Optional ByVal prm_btn_size As clsEnum.e_btn_size = clsEnum.e_btn_size.w100h40)
            Me.name = prm_name
            Me.tbl_name = prm_tbl_name
            Me.gmn_height = prm_height
            Me.gmn_width = prm_width
            Me.lst_height = prm_lst_height
            Me.btn_pos_back = prm_btn_pos_back
            Me.btn_size = prm_btn_size
        End Sub

    End Structure

#Region "定数"

    '標準の編集サイズ
    Protected Const priWidth_Screen As Integer = 1022

    '共通マスタ項目数
    Protected Enum e_colno_com
        ''' <summary>
        ''' Column indexes shared by the common layouts: 0 is the key column, 1 the code column and
        ''' 2 the name column, matching the order in which the column_add calls build them;
        ''' subOvrUpdate tests column 2 to decide whether a row is saved.
        ''' </summary>
        key
        code
        name
    End Enum

    '検食項目列名
    Private Enum e_colno_kenshoku
        ''' <summary>
        ''' Column indexes of the 検食項目 layout: 2 is the 料理区分 combo and 3 the item text, matching the
        ''' column_add order in the g_kenshokukomoku branch.
        ''' </summary>
        key
        code
        kbn
        name
        naiyo
    End Enum

#End Region

#Region "変数"

    ''' <summary>
    ''' Empty until subOvrInitSet runs a branch for the current screen number, which is why
    ''' subOvrInitBefore calls that first.
    ''' </summary>
    Protected srtSetForm As srtForm

    '画面上保持 料理区分
    Private strItems_RyoKbn() As String = {"　　", "主食", "副食"}
    ''' <summary>
    ''' Paired index by index with strItems_RyoKbn, so the blank entry stores 0, 主食 1 and 副食 2;
    ''' subOvrUpdate also writes an empty combo as 0.
    ''' </summary>
    Private strItemData_RyoKbn() As String = {0, 1, 2}

#End Region

#Region "プロパティー"

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Only creates the designer controls; grid columns, window size and data are set later by
    ''' subOvrInitBefore and subOvrInitSet.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
#End Region

#Region "イベント"

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: イベント追加時処理
    '   戻値:  
    '   機能説明: 
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrAddHandler()

        ' Cell edits, pastes and button clicks in the grid all go to the same subEditChanged
        ' handler, so any of the three counts as an edit.
        Try
            '共通項目設定
            AddHandler spdList.evtChange, AddressOf subEditChanged
            AddHandler spdList.evtPasteChange, AddressOf subEditChanged
            AddHandler spdList.evtButtonClicked, AddressOf subEditChanged


        Catch ex As clsShard.ThrowException
            ' An exception that is already a ThrowException gets this class and method appended to
            ' its path and is rethrown as is; any other exception is wrapped once with the same
            ' names. The methods below repeat this pattern, so callers only see
            ' clsShard.ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: 初期表示処理
    '   戻値:  
    '   機能説明: ・画面項目設定後〜データ表示までの間
    '   備考: ・全画面共通処理のみ記述
    '         ・リサイズ対応の場合
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitBefore()

        ' Sizes the form from the layout that subOvrInitSet chose, loads the data, then places the
        ' buttons. The order matters: srtSetForm and pro_srtPrmkey.data_kind exist only after
        ' subOvrInitSet, and the button top depends on the panel height computed here.
        Dim intBtnTop As Integer

        Dim dblScale As Double = 4

        Try
            '共通項目設定
            subOvrInitSet()

            '画面情報設定
            If srtSetForm.name.Length > 0 Then
                ' A blank name leaves the title to the branch itself; the 業者 layout passes "" and
                ' sets pro_strGmnNm on its own.
                subGmnNmSet(srtSetForm.name, False)
                pro_strGmnNm = srtSetForm.name
            End If
            Me.Height = srtSetForm.gmn_height
            Me.Width = srtSetForm.gmn_width

            ' The edit panel is 6 pixels narrower and 124 shorter than the form; for the default
            ' 734 by 248 window it is 242 by 610.
            pnlEdit.Size = New Size(Me.Width - 6, Me.Height - 124)

            spdList.Height = srtSetForm.lst_height
            ' The grid is 40 pixels narrower than the window, e.g. 248 − 40 = 208, and its height
            ' comes straight from lst_height.
            spdList.Width = srtSetForm.gmn_width - 40

            'データ再表示
            subOvrRead()

            'ボタンサイズ設定
            btnUpdate.Prp_ButtonSize = srtSetForm.btn_size
            btnEnd.Prp_ButtonSize = srtSetForm.btn_size

            ' Lines up the count label's right edge with the grid's right edge and moves it 5
            ' pixels below its current position.
            lblCnt.Location = New Point(spdList.Location.X + spdList.Width - lblCnt.Width, lblCnt.Location.Y + 5)

            'ボタン表示位置設定
            intBtnTop = pnlEdit.Height + 35
            ' The buttons sit 35 pixels below the panel height, e.g. 610 + 35 = 645 for the
            ' default size. Right placement puts btnEnd 42 pixels in from the form's right edge
            ' and btnUpdate 10 pixels to its left; in the 1022 wide 業者 form, a 120 wide btnEnd
            ' starts at 1022 − 120 − 42 = 860.
            If srtSetForm.btn_pos_back = True Then
                Dim intHpos As Integer = 42
                Dim intSpace As Integer = 10
                btnEnd.Location = New Point(Me.Width - btnEnd.Width - intHpos, intBtnTop)
                btnUpdate.Location = New Point(btnEnd.Location.X - btnUpdate.Width - intSpace, intBtnTop)
            Else
                ' Left placement starts btnUpdate at the grid's left edge and puts btnEnd 10
                ' pixels to its right.
                btnUpdate.Location = New Point(spdList.Location.X, intBtnTop)
                btnEnd.Location = New Point(btnUpdate.Location.X + btnUpdate.Width + 10, intBtnTop)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: 初期表示時セット処理
    '   戻値:  
    '   機能説明: 
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub subOvrInitSet()

        ' Rebuilds the grid for pro_srtPrmkey.gmn_prt_no. Each branch initialises spdList and adds
        ' its columns in order. It records title, table and size in srtSetForm, sizes the row
        ' list, places the cursor and sets data_kind for subOvrRead. Column order is a contract: 0
        ' is a key, 1 the code that gives the row position, and later columns are read and written
        ' by tag, so tags must be the table's column names.
        Dim intHeadLine As Integer = 28
        Dim gbcHead As Color

        Try
            'リスト設定
            With spdList


                ' A screen number without a branch leaves the grid and srtSetForm as they are.
                Select Case pro_srtPrmkey.gmn_prt_no
                    Case clsEnum.e_gmn_prt_no.g_gyousha
                        'リスト設定
                        subInitSetGyousya()

                    ' Unlike the other inline branches, this one adds a 表示 check column (index 3),
                    ' and the cursor starts on it.
                    Case clsEnum.e_gmn_prt_no.m_arlkmk
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "アレルギー項目コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "アレルギー項目コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 154, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "アレルギー項目名", False, 0, False, gbcHead, 16, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "表示", 45, False, True, gbcHead, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "表示フラグ", False, 0, False, gbcHead, False)
                        '色設定画面で設定する項目（非表示で保持し、登録で消さない）
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "表示色", 0, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "表示色", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.Disable)
                        ' These two zero-width columns carry values set on another screen through
                        ' a save. subOvrRead fills them from the table, and subOvrUpdate writes
                        ' every column from 1 on. Without them, the DELETE and INSERT would lose
                        ' 表示色 and 表示記号.
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "表示記号", 0, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "表示記号", False, 0, False, gbcHead, 2, False, False, System.Windows.Forms.ImeMode.Disable)

                        ' Wider window (300) and larger buttons than the default.
                        srtSetForm.subSetGmnInf("アレルギー項目マスタ", "M_アレルギー項目", 734, 300, 584, False, clsEnum.e_btn_size.w120h40)

                        ' The list is sized before any data is read; subOvrRead puts each record
                        ' on row code − 1, so a record needs a row at that index to be shown.
                        spdList.subSetListDataInit(50, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 3, clsEnum.e_focus_set.fcs_none)

                        ' subOvrRead passes data_kind to fncGetTblData, so every branch has to set
                        ' it.
                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_arlkmk

                    Case clsEnum.e_gmn_prt_no.m_kirikata
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "切り方コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "切り方コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 147, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "切り方名", False, 0, False, gbcHead, 16, False, False, System.Windows.Forms.ImeMode.On)

                        ' No size arguments, so the default 734 by 248 window and w100h40 buttons
                        ' apply.
                        srtSetForm.subSetGmnInf("切り方マスタ", "M_切り方")

                        spdList.subSetListDataInit(100, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_kirikata

                    Case clsEnum.e_gmn_prt_no.g_tokki
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "特記事項番号", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "特記事項番号", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 147, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "特記事項名", False, 0, False, gbcHead, 36, False, False, System.Windows.Forms.ImeMode.On)

                        ' Also uses the default window and button size.
                        srtSetForm.subSetGmnInf("特記事項マスタ", "M_特記事項")

                        spdList.subSetListDataInit(100, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_tokki

                    Case clsEnum.e_gmn_prt_no.m_kozuke
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "個付単位コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "個付単位コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "個付単位", 147, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "個付単位名", False, 0, False, gbcHead, 2, False, False, System.Windows.Forms.ImeMode.On)

                        ' Default window and buttons, like 切り方 and 特記事項.
                        srtSetForm.subSetGmnInf("個付単位マスタ", "M_個付単位")

                        spdList.subSetListDataInit(50, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_kozuke

                    Case clsEnum.e_gmn_prt_no.m_sanchi
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, False, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "産地コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "産地コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 134, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "産地名", False, 0, False, gbcHead, 16, False, False, System.Windows.Forms.ImeMode.On)
                        ' The fourth column (index 3) is the abbreviation that fncOvrUpdErrChk
                        ' requires whenever a name is filled in.
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "略称", 52, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "産地略称", False, 0, False, gbcHead, 4, False, False, System.Windows.Forms.ImeMode.On)

                        ' A width of 287 leaves room for the extra column; the grid becomes 287 −
                        ' 40 = 247 wide.
                        srtSetForm.subSetGmnInf("産地マスタ", "M_産地", 734, 287, 584, False, clsEnum.e_btn_size.w120h40)

                        spdList.subSetListDataInit(100, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_sanchi

                    ' Column indexes here follow e_colno_kenshoku; the combo shows strItems_RyoKbn
                    ' and stores strItemData_RyoKbn.
                    Case clsEnum.e_gmn_prt_no.g_kenshokukomoku
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, False, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "行番号", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "行番号", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfCombo(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理区分", 90, False, True, gbcHead, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "料理区分", False, 0, False, gbcHead, strItems_RyoKbn, strItemData_RyoKbn)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "検食項目", 150, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "検食項目", False, 0, False, gbcHead, 16, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "内    容", 100, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "検食内容1", False, 0, False, gbcHead, 10, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", 100, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "検食内容2", False, 0, False, gbcHead, 10, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", 100, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "検食内容3", False, 0, False, gbcHead, 10, False, False, System.Windows.Forms.ImeMode.On)

                        '列結合
                        Dim intNo As Integer
                        ' Finds the first 内容 column by its tag rather than a fixed index, so the
                        ' span below follows that column if columns are added before it.
                        For intNo = 0 To spdList.Prp_ColCnt - 1
                            If spdList.fncGetColTag(intNo) = "検食内容1" Then
                                Exit For
                            End If
                        Next
                        ' Joins that column with the two untitled columns to its right in row 0,
                        ' so a single 内容 heading covers all three.
                        spdList.subAddColumnSpanCell(0, intNo, 1, 3, True, "", 0)

                        ' Short (371) and wide (624) window with right-aligned buttons, and only
                        ' 10 rows.
                        srtSetForm.subSetGmnInf("検食項目設定", "M_検食項目", 371, 624, 584, True, clsEnum.e_btn_size.w120h40)

                        spdList.subSetListDataInit(10, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_kenshokukomoku

                    Case clsEnum.e_gmn_prt_no.m_shokuhingun
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "食品群", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "食品群", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 191, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "食品群名", True, 0, False, gbcHead, 20, False, False, System.Windows.Forms.ImeMode.On)

                        srtSetForm.subSetGmnInf("食品群マスタ", "M_食品群", 734, 292, 584, False, clsEnum.e_btn_size.w120h40)

                        spdList.subSetListDataInit(99, -1, 0, 0, 0)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_shokuhingun

                        ' The arguments 0, 2, 17 and the last column index lock the block from the
                        ' name column rightward on rows 0 to 17. The cursor then starts on row 18,
                        ' the first row left editable.
                        spdList.subSetLock(0, 2, 17, spdList.Prp_ColCnt - 1, True, gbcHead, gbcHead)
                        spdList.subSetActiveCell(18, 2, clsEnum.e_focus_set.fcs_none)

                    Case clsEnum.e_gmn_prt_no.m_shiharai
                        'リスト設定
                        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, -1, 20.0F, True, True, True, gbcHead, True, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "支払分類コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "支払分類コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名　称", 147, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "支払分類名", False, 0, False, gbcHead, 10, False, False, System.Windows.Forms.ImeMode.On)

                        ' Default window and buttons; same three-column pattern as 切り方.
                        srtSetForm.subSetGmnInf("支払分類マスタ", "M_支払分類")

                        spdList.subSetListDataInit(100, -1, 0, 0, 0)

                        spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

                        pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_shiharai

                End Select

            End With


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: データ表示処理
    '   戻値:  
    '   機能説明: データ表示
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrRead()

        ' Fetches the rows of data_kind filtered by fncOvrGetWhere and places each on the grid row
        ' given by its code. The code column (tag of column 1) is parsed as an integer and the
        ' record goes to row code − 1, so code 1 lands on row 0 and code 7 on row 6. Columns 2 and
        ' up are copied by matching each column tag to a DataTable column, so every tag must exist
        ' in the result.
        Try

            '行番号設定
            spdList.subSetAutoNo(1, 0)

            Using tbDbData As DataTable = pro_clsDb.fncGetTblData(pro_srtPrmkey.data_kind, "", fncOvrGetWhere(), "", "", "")
                Dim intRowNo As Integer = 0
                Dim intRow As Integer
                Dim intCol As Integer
                For intRow = 0 To tbDbData.Rows.Count - 1
                    Dim tbrCurr As DataRow = tbDbData.Rows(intRow)
                    ' Integer.Parse throws on a blank or non-numeric code; the catch below wraps
                    ' that into a ThrowException.
                    intRowNo = Integer.Parse(CType(tbrCurr(spdList.fncGetColTag(1)), String))
                    For intCol = 2 To spdList.Prp_ColCnt - 1

                        ' Rows are placed by code rather than read order, so gaps between codes
                        ' leave empty grid rows.
                        spdList.subSetValue(intRowNo - 1, intCol, tbrCurr(spdList.fncGetColTag(intCol)))
                    Next
                    tbrCurr = Nothing

                Next

                spdList.subSetFocus()

                ' Shows the record count, e.g. 12 rows give "12件"; it counts fetched rows, not
                ' grid rows.
                lblCnt.Text = tbDbData.Rows.Count.ToString & "件"

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Runs whether the read succeeds or throws, so the grid's execution flag is cleared
            ' either way.
            spdList.subSetExecFlg(False)
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: 登録時処理
    '   戻値: True:問題なし False:更新せず 
    '   機能説明: 登録Check
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        ' Returns False at the first bad row, after showing a message and moving the cursor to the
        ' offending cell; booChk becomes True only when every check passes. Screens with no
        ' branch, and the allergy screen with its empty branch, pass without checks.
        Dim booChk As Boolean = False
        ' Column index of the abbreviation in the 業者 and 産地 layouts.
        Dim intCnDel As Integer = 3


        Try

            '最終行へ
            '****CTRL+ENTER時に追加行が有り、最終行でEnterを押した時
            spdList.subSetCellEditing(False, True)

            Select Case CInt(pro_srtPrmkey.gmn_prt_no)
                Case clsEnum.e_gmn_prt_no.m_arlkmk

                Case clsEnum.e_gmn_prt_no.g_gyousha, clsEnum.e_gmn_prt_no.m_sanchi


                    '略称チェック
                    For nRow As Integer = 0 To spdList.Prp_RowCnt - 1
                        ' Name and abbreviation must be both filled or both blank: a name without
                        ' an abbreviation reports 略称, and an abbreviation without a name reports
                        ' 名称. Trim also strips full-width spaces, so a cell holding only those
                        ' counts as blank.
                        If spdList.fncGetText(nRow, e_colno_com.name, True).Trim.Length > 0 Then

                            If spdList.fncGetText(nRow, intCnDel, True).Trim.Length = 0 Then
                                clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "略称", False)
                                spdList.subSetActiveCell(nRow, intCnDel, clsEnum.e_focus_set.fcs_none)
                                Return booChk

                            End If
                        Else
                            If spdList.fncGetText(nRow, intCnDel, True).Trim.Length > 0 Then

                                clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "名称", False)
                                spdList.subSetActiveCell(nRow, e_colno_com.name, clsEnum.e_focus_set.fcs_none)
                                Return booChk

                            End If
                        End If

                        '定休日チェック
                        If pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_gyousha Then
                            ' Columns 4 to 10 are 月 to 日, and a checked box reads "-1"; the row
                            ' fails only when all seven are checked, and column 11 (休) is not
                            ' counted. This runs for every row, named or not. Blank rows pass as
                            ' long as the weekdays stay unchecked, since subInitSetGyousya
                            ' pre-checks only 土, 日 and 休.
                            Dim blnOpenDay As Boolean = False
                            For intCol As Integer = 4 To 10
                                If Not (spdList.fncGetValue(nRow, intCol, True) = "-1") Then
                                    blnOpenDay = True
                                    Exit For
                                End If
                            Next
                            If Not blnOpenDay Then
                                clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "全曜日を定休日にすることはできません。", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                                spdList.subSetActiveCell(nRow, 4, clsEnum.e_focus_set.fcs_none)
                                Return booChk
                            End If
                        End If

                    Next

                Case clsEnum.e_gmn_prt_no.g_kenshokukomoku

                    '項目名チェック
                    For nRow As Integer = 0 To spdList.Prp_RowCnt - 1

                        ' A 料理区分 without a 検食項目 is rejected. The blank combo text is two
                        ' full-width spaces, which Trim removes, so rows left at that entry are
                        ' not checked. A row with an item but no 料理区分 passes.
                        If spdList.fncGetText(nRow, e_colno_kenshoku.kbn, True).Trim.Length > 0 Then

                            If spdList.fncGetText(nRow, e_colno_kenshoku.name, True).Trim.Length = 0 Then
                                clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "検食項目", False)
                                spdList.subSetActiveCell(nRow, e_colno_kenshoku.name, clsEnum.e_focus_set.fcs_none)
                                Return booChk

                            End If
                        End If

                    Next
            End Select

            ' Reached only when no branch returned early.
            booChk = True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
        Return booChk

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: 登録処理
    '   戻値：True：更新済 False：未更新
    '   機能説明:  
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrUpdate()

        ' Builds one batch of SQL text and runs it through fncDbExec. Each INSERT lists columns 1
        ' to the last by tag, skipping key column 0, and appends 更新ユーザー名 and 更新日付. intLen holds
        ' the last used index; it starts at −1 so that the first ReDim creates index 0.
        Dim intLen As Integer = -1
        Dim strSql() As String
        Dim strColNm As String
        Dim strVal As String = ""
        Dim strVl2 As String = ""
        Dim strBk As String = ""
        Dim objList As Object = Nothing
        ' Fetched once, so the DELETE covers exactly the rows that subOvrRead shows.
        Dim strWhere As String = fncOvrGetWhere()

        Try

            '既存データを削除
            intLen += 1
            ReDim Preserve strSql(intLen)
            ' Index 0 of the batch is always this DELETE, so saving a grid with no named rows
            ' still empties the table (or the part chosen by fncOvrGetWhere). Where the base
            ' fncOvrGetWhere returns "" (every kind but the allergy items), no WHERE is added and
            ' every row of tbl_name is deleted before the inserts.
            strSql(intLen) = "DELETE FROM " & srtSetForm.tbl_name & IIf(strWhere.Length = 0, "", " WHERE ") & strWhere

            For intRow As Integer = 0 To spdList.Prp_RowCnt - 1

                If pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_kenshokukomoku Then
                    '検食項目がないものは保存しない
                    If spdList.fncGetValue(intRow, e_colno_kenshoku.name, True) Is Nothing OrElse spdList.fncGetValue(intRow, e_colno_kenshoku.name, True).ToString.Trim = "" Then
                        Continue For
                    End If

                    intLen += 1

                    ReDim Preserve strSql(intLen)

                    strVal = " ("
                    strVl2 = " Values("

                    For intCol As Integer = 1 To spdList.Prp_ColCnt - 1

                        '文字列の場合囲み文字付与
                        strBk = If(spdList.fncGetCellType(0, intCol) = clsEnum.e_spd_cell_typ.text, "'", "")

                        ' The column list and value list grow in step, with a comma before every
                        ' entry except the first (column 1).
                        strVal &= If(intCol = 1, "", ",") & spdList.fncGetColTag(intCol)
                        objList = spdList.fncGetValue(intRow, intCol, True)

                        strVl2 &= If(intCol = 1, "", ",") & strBk

                        If spdList.fncGetCellType(0, intCol) = clsEnum.e_spd_cell_typ.cmb Then
                            ' An empty combo is written as 0, the value of the blank item; other
                            ' values pass through fncStzSql.
                            strVl2 &= If(IsNothing(objList), "0", pro_clsDb.fncStzSql(objList.ToString))
                        Else
                            strVl2 &= If(IsNothing(objList), "", pro_clsDb.fncStzSql(objList.ToString))
                        End If

                        '文字列の場合囲み文字付与
                        strVl2 &= strBk

                    Next

                    '更新ユーザー・日付項目追加
                    strVal &= ",更新ユーザー名,更新日付)"
                    ' The user name passes through fncStzSql; the time from fncGetUpdTime is
                    ' quoted as it comes.
                    strVl2 &= ",'" & pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) & "', '" & pro_clsDb.fncGetUpdTime & "')"

                    ' Example: a row with 3 in the No column, 料理区分 1 and item X gives INSERT INTO
                    ' M_検食項目 (行番号,料理区分,検食項目,検食内容1,検食内容2,検食内容3,更新ユーザー名,更新日付)
                    ' Values('3',1,'X','','','','user', 'time').
                    strSql(intLen) = "INSERT INTO " & srtSetForm.tbl_name & System.Environment.NewLine & strVal & System.Environment.NewLine & strVl2

                Else
                    '名称がないものは保存しない
                    If spdList.fncGetValue(intRow, e_colno_com.name, True) Is Nothing OrElse spdList.fncGetValue(intRow, e_colno_com.name, True).ToString.Trim = "" Then
                        Continue For
                    End If

                    intLen += 1

                    ReDim Preserve strSql(intLen)

                    strVal = " ("
                    strVl2 = " Values("

                    For intCol As Integer = 1 To spdList.Prp_ColCnt - 1

                        '文字列の場合囲み文字付与
                        strBk = If(spdList.fncGetCellType(0, intCol) = clsEnum.e_spd_cell_typ.text, "'", "")

                        strVal &= If(intCol = 1, "", ",") & spdList.fncGetColTag(intCol)
                        objList = spdList.fncGetValue(intRow, intCol, True)

                        strVl2 &= If(intCol = 1, "", ",") & strBk

                        ' Check cells are written unquoted: 1 when the value is "-1" and 0
                        ' otherwise.
                        If spdList.fncGetCellType(0, intCol) = clsEnum.e_spd_cell_typ.chk Then
                            strVl2 &= CStr(If(spdList.fncGetValue(intRow, intCol, True) = "-1", 1, 0))
                        Else
                            strVl2 &= If(IsNothing(objList), "", pro_clsDb.fncStzSql(objList.ToString))
                        End If

                        '文字列の場合囲み文字付与
                        strVl2 &= strBk

                    Next

                    '更新ユーザー・日付項目追加
                    strVal &= ",更新ユーザー名,更新日付)"
                    strVl2 &= ",'" & pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) & "', '" & pro_clsDb.fncGetUpdTime & "')"

                    ' Example for 産地: code 3, name A and abbreviation B give INSERT INTO M_産地
                    ' (産地コード,産地名,産地略称,更新ユーザー名,更新日付) Values('3','A','B','user', 'time').
                    strSql(intLen) = "INSERT INTO " & srtSetForm.tbl_name & System.Environment.NewLine & strVal & System.Environment.NewLine & strVl2

                End If

            Next

            ' The DELETE and every INSERT are passed together in one array, DELETE first.
            pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10)

            ' For screen number g_arlkmk, clsCommon.subGetArlDelSql builds a second batch that
            ' runs as a separate call after the first.
            If pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_arlkmk Then

                '予約していた場合、所属項目を削除
                Dim clsDb As New clsCommon
                ' strSql and intLen are reset, so subGetArlDelSql starts from an empty array and
                ' index −1.
                intLen = -1
                strSql = Nothing
                clsDb.subGetArlDelSql(strSql, intLen)
                pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10)

            End If

            '再表示
            subOvrInitSet()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: メニュー選択時処理
    '   戻値 
    '   機能説明:  
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrMenuSelect(ByVal toolkind As clsEnum.e_tool_menu_kind, ByVal blnMsg As Boolean, ByVal strMenuId As String)

        ' Ends cell editing first, so the value being typed is in the grid when the save or close
        ' code reads it. Then it dispatches: update goes to subOvrUpdateMain with blnMsg, form_end
        ' goes to subOvrFormCloseMain, and any other kind goes to subOvrMenuOther with the menu
        ' id.
        Try

            'リスト編集中の場合、編集を抜ける
            If spdList.fncGetEditMode Then
                ' Focus moves to the grid before editing is ended.
                spdList.Focus()
                spdList.subSetCellEditing(False, True)
            End If

            Select Case toolkind

                Case clsEnum.e_tool_menu_kind.update
                    subOvrUpdateMain(blnMsg)

                Case clsEnum.e_tool_menu_kind.form_end
                    subOvrFormCloseMain()

                Case Else
                    subOvrMenuOther(strMenuId)

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: リスト編集中フラグ解除
    '   戻値: 
    '   機能説明: 
    '               
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrListEditModeOff()

        ' The same call that fncOvrUpdErrChk and subOvrMenuSelect make to end a cell edit in the
        ' grid.
        Try

            spdList.subSetCellEditing(False, True)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

#Region "関数"

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: マスタ初期処理
    '   戻値:  
    '   機能説明: 項目初期設定
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub subInitSetGyousya()

        ' Builds the 業者 layout: key, code, name and abbreviation at indexes 0 to 3, eight check
        ' columns 月 to 日 plus 休 at 4 to 11, then contact columns from 12 on. It uses the 1022 wide
        ' screen with right-aligned buttons and calls subSetFrozonCol(2). Every row starts with 土,
        ' 日 and 休 checked.
        Dim gbcHead As Color

        Try

            'データ設定
            Dim strWeek() As String = {"月", "火", "水", "木", "金", "土", "日", "休"}

            'リスト設定
            spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1.0F, 2, 20.0F, True, True, True, gbcHead, False, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "業者コード", False, 0, False, gbcHead, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "業者コード", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "業者名", 162, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "業者名", False, 0, False, gbcHead, 20, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "業者略称", 76, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "業者略称", False, 0, False, gbcHead, 6, False, False, System.Windows.Forms.ImeMode.On)
            ' Each day column gets a header text starting with a tab, and the first one (月) also
            ' has 定休日 before the tab. The tag is the day name, which must match the table's column
            ' name.
            For Each stDay As String In strWeek

                Dim strHead As String = ControlChars.Tab & stDay
                If stDay = strWeek(0) Then
                    strHead = "定休日" & strHead
                End If
                spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, strHead, 20, False, True, gbcHead, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, stDay, False, 0, False, gbcHead, False)
            Next

            '土曜、日曜の項目色
            spdList.subSetColHeadInf(1, 9, "土", Color.Blue, gbcHead, 0, 0.0F, Nothing, False)
            ' Columns 9, 10 and 11 are 土, 日 and 休 (4 plus their positions 5, 6 and 7 in strWeek);
            ' their headers are recoloured blue, red and red.
            spdList.subSetColHeadInf(1, 10, "日", Color.Red, gbcHead, 0, 0.0F, Nothing, False)
            spdList.subSetColHeadInf(1, 11, "休", Color.Red, gbcHead, 0, 0.0F, Nothing, False)

            ' Joins the eight day columns from column 4 in row 0, so the 定休日 heading spans them.
            spdList.subAddColumnSpanCell(0, 4, 1, strWeek.Length, True, "", 0)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "電話番号", 130, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "電話番号", False, 0, False, gbcHead, 15, False, False, System.Windows.Forms.ImeMode.Disable)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "FAX番号", 130, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "FAX番号", False, 0, False, gbcHead, 15, False, False, System.Windows.Forms.ImeMode.Disable)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "郵便番号", 80, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "郵便番号", False, 0, False, gbcHead, 8, False, False, System.Windows.Forms.ImeMode.Disable)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "住所", 410, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "住所", False, 0, False, gbcHead, 50, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "担当者名", 170, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "担当者名", False, 0, False, gbcHead, 20, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "メールアドレス", 410, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "メールアドレス", False, 0, False, gbcHead, 50, False, False, System.Windows.Forms.ImeMode.Disable)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "備考", 170, False, True, gbcHead, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "備考", False, 0, False, gbcHead, 20, False, False, System.Windows.Forms.ImeMode.On)

            ' The title is blank here and pro_strGmnNm is set at the end instead, so
            ' subOvrInitBefore skips subGmnNmSet for this screen.
            srtSetForm.subSetGmnInf("", "M_業者", 734, priWidth_Screen, 581, True, clsEnum.e_btn_size.w120h40)

            spdList.subSetListDataInit(200, -1, 0, 0, 0)
            spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)

            spdList.subSetFrozonCol(2)

            pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_gyousha

            ' Pre-checks 土, 日 and 休 on every row; subOvrRead later overwrites these for rows that
            ' have a record.
            For intRow As Integer = 0 To spdList.Prp_RowCnt - 1
                spdList.subSetValue(intRow, 9, True)
                spdList.subSetValue(intRow, 10, True)
                spdList.subSetValue(intRow, 11, True)
            Next

            pro_strGmnNm = "業者マスタ"


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   機能: Where文作成処理
    '   戻値: 
    '   機能説明: Where文生成
    '   備考: 
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function fncOvrGetWhere() As Object
        ' Returns the filter used both by subOvrRead's fetch and by subOvrUpdate's DELETE, and it
        ' is blank for every screen except m_arlkmk. For that screen, the row whose code equals
        ' clsShard.pub_AlrFukusuCd is left out of both. So it never reaches the grid and no save
        ' deletes or rewrites it; e.g. a value of 90 gives "アレルギー項目コード<>90".
        Dim strWhere As String = ""

        Try
            'アレルギー重複色の行は一覧に出さず、登録でも削除しない
            If pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_arlkmk Then strWhere = "アレルギー項目コード<>" & clsShard.pub_AlrFukusuCd.ToString

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strWhere
    End Function

#End Region

#Region "イベント"


#End Region

End Class
