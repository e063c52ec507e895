' Shows a filterable list of individuals (個人一覧) in a spread grid and lets the user pick one, by
' overriding the hooks of frmBaseListSelOrg. subOvrInitSet fills the filter combos and adds the
' grid columns in the same order as e_col_no. Combo, text, date and checkbox change events then
' call subOvrRead whenever pro_blnExecFlg is False. subOvrRead fills the grid from fncGetKojinDt
' using every filter, then appends rows from a second table that is filtered only by facility and
' marked 入所未. Facility and ward changes write their keys into the shared pro_srtPrmkey and
' reinitialise the dependent combos before reading, and the sort and selection hooks set sort keys
' and return the chosen row through pro_srtPrmkey.
Option Explicit On
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports ComCalLib.clsEnum

Public Class frmHListSelKojin
    Inherits frmBaseListSelOrg

    Private pri_strGmnNm As String = "個人一覧"                               '画面名称
    ''' <summary>
    ''' Width of the 部屋 column. It is used when the column is created and again after every read,
    ''' when the vertical scroll bar width is subtracted from it.
    ''' </summary>
    Private pri_intBaseLastColWidth As Integer = 126

    ''' <summary>
    ''' スプレッドの列挙
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum e_col_no As Integer
        ''' <summary>
        ''' Member order must match the order in which subOvrInitSet adds the columns, because these
        ''' values are used directly as spread column indexes. For example, age = 4 is the fifth
        ''' column added, 年齢.
        ''' </summary>
        key
        id
        name
        furigana
        age
        sex
        shokusyu
        byoutou
        room
        nyusyo
    End Enum

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()

        ' Hands the screen name to the base class, where it is used as the title in error
        ' messages.
        pro_strGmnNm = pri_strGmnNm
    End Sub
    ''' <summary>
    ''' 施設コンボ変更時のイベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscSisetuCmb_evtSelectedIndexChanged() Handles uscSisetuCmb.evtSelectedIndexChanged
        ' Changing the facility resets the 食種 and 入所者 combos for that facility. Because
        ' uscSerch_Changed also handles this event, the list is reloaded as well.
        Try
            ' Writes the selected facility into the second argument position of the shared key.
            ' The combos initialised next read that key.
            pro_srtPrmkey.subSetKey(, uscSisetuCmb.Prp_SelectedValue)
            uscShokusyu.subSetInit(pro_srtPrmkey, 0, "全ての食種")
            uscNyushosyaKbn.subSetInit(pro_srtPrmkey, 0, "全ての入所者")
        Catch ex As clsShard.ThrowException
            ' Event handlers are the top level, so errors are shown to the user here rather than
            ' rethrown. The override methods below add their route and rethrow instead.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, _
                             ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            ' Any other exception is wrapped with the current class and method names so that it is
            ' displayed the same way.
            Dim ex_eh As New clsShard.ThrowException(ex.Message, ex _
            , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            ex_eh.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm _
            , ex.Message, MessageBoxIcon.Error)
        Finally
            ' Resets the cursor even when an error is shown.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub uscShokusyu_evtSelectedIndexChanged() Handles uscShokusyu.evtSelectedIndexChanged
        '    ========================================================================================
        '   【機能】コンボ選択時に発生するイベントです。
        '   【注意】
        '   【機能説明】
        '   【備考】
        '    ========================================================================================
        Try
            ' Only stores the selected 食種 in the fifth key position. The reload comes from
            ' uscSerch_Changed, which handles the same event.
            pro_srtPrmkey.subSetKey(, , , , uscShokusyu.Prp_SelectedValue)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, _
                             ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim ex_eh As New clsShard.ThrowException(ex.Message, ex _
            , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            ex_eh.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm _
            , ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' コンボ(uscByoutou)選択時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscByoutou_evtSelectedIndexChanged() Handles uscByoutou.evtSelectedIndexChanged
        '    ========================================================================================
        '   【機能】コンボ選択時に発生するイベントです。
        '   【注意】
        '   【機能説明】
        '   【備考】
        '    ========================================================================================
        Try
            ' Stores the ward in the shared key before the room combo is initialised, so the room
            ' list matches the chosen ward.
            pro_srtPrmkey.subSetPrmKey( _
            uscByoutou.Prp_SelectedValue)

            Call uscHeya.subSetInit(pro_srtPrmkey, 0, "全ての部屋")

            ' pro_blnExecFlg being True suppresses the reload. This handler is not listed on
            ' uscSerch_Changed, so it reloads by itself.
            If pro_blnExecFlg = False Then
                Me.Cursor = Cursors.WaitCursor
                subOvrRead()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, _
                             ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim ex_eh As New clsShard.ThrowException(ex.Message, ex _
            , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            ex_eh.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm _
            , ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 検索項目変更時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged _
                                                                , uscHeya.evtSelectedIndexChanged _
                                                                , uscShokusyu.evtSelectedIndexChanged _
                                                                , txtSerchText.TextChanged _
                                                                , uscDate.evtYmdChanged _
                                                                , chkTaisyo.evtCheckedChanged _
                                                                , uscNyushosyaKbn.evtSelectedIndexChanged _
                                                                , uscCmbTime.evtSelectedIndexChanged
        '    ========================================================================================
        '   【機能】コンボ選択時に発生するイベントです。
        '   【注意】
        '   【機能説明】
        '   【備考】
        '    ========================================================================================
        If pro_blnExecFlg = False Then
            ' Shared reload for every filter control. Each text change, date change, check change
            ' or combo change triggers a full subOvrRead.
            Me.Cursor = Cursors.WaitCursor
            subOvrRead()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' 処理 初期設定部分 オーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitSet()
        Try
            ' The facility combo is initialised first, with the facility already held in
            ' pro_srtPrmkey. The combos below then read the same key.
            Call uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu) '施設
            Call uscNyushosyaKbn.subSetInit(pro_srtPrmkey, 0, "全ての入所者")   '入所区分コンボ
            Call uscShokusyu.subSetInit(pro_srtPrmkey, 0, "全ての食種")         '食種
            ' The ward combo must be filled before its selected value is copied into the key on
            ' the next line. The room combo then uses that key.
            Call uscByoutou.subSetInit(pro_srtPrmkey, 0, "全ての棟")
            pro_srtPrmkey.subSetPrmKey( _
                uscByoutou.Prp_SelectedValue)
            Call uscHeya.subSetInit(pro_srtPrmkey, 0, "全ての部屋")            ' 部屋
            ' The date filter starts at today, passed as a yyyyMMdd string.
            Call uscDate.subSetInit(pro_srtPrmkey, Date.Today.ToString("yyyyMMdd"))
            ' Index 0 selects ID search. Index 1 selects name search, as read in subOvrRead.
            uscSerchOpt.Prp_BtnSelectedIdx = 0
            txtSerchText.Text = ""                         '検索項目初期化

            'スプレッド
            Call spdList.subSetInit(e_spd_op_mode.row_single_row, False, 0, True, False _
                                    , -1, -1, -1, -1, 20, True, True, True)
            ' The first column holds the 個人コード key and matches e_col_no.key. Columns are appended,
            ' so each call's position equals its enum value.
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                     , "ｷｰ項目", 25, True, False, Color.Empty, e_alm_hzn.left, e_alm_vcl.center)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "ＩＤ", 80, True, True _
                                        , Color.Empty, e_alm_hzn.left, e_alm_vcl.center, , , , , , Color.Black)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "氏名", 190, True, True _
                                        , Color.Empty, e_alm_hzn.left, e_alm_vcl.center, , , , , , Color.Black)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "フリガナ", 190, True, True _
                                        , Color.Empty, e_alm_hzn.left, e_alm_vcl.center, , , , , , Color.Black)
            ' 年齢 is a numeric column limited to the range 0 to 200.
            Call spdList.subSetInfNumber(-1, -1, e_spd_inf_act.column_add _
                                        , "年齢", 45, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black _
                                        , 0, 200, 0, False, 1)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                                  , "性別", 45, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "食種", 160, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "棟", 80, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)
            ' The room column starts at the base width and is narrowed after each read in
            ' subOvrRead's Finally block.
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "部屋", pri_intBaseLastColWidth, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)
            Call spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add _
                                        , "入所区分", 70, True, True _
                                        , Color.Empty, e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)


            ' The time combo is initialised last, after the grid is set up.
            uscCmbTime.subSetInit(pro_srtPrmkey) '時間コンボ

        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows, so the calling handler can
            ' display the full path.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Non-ThrowException errors are wrapped with this class and method name before they
            ' leave the method.
            Throw New clsShard.ThrowException(ex.Message, ex _
             , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
             , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 一覧データ読込処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()
        ' Reads in two passes into one grid. The filtered result goes first, then the second
        ' table's rows are appended after it, and intRowCnt tracks the next free row across both
        ' passes.
        Try
            Dim intRowCnt As Integer = 0    '取得したカウント
            Dim strDtTmp As String = String.Empty '生年月日
            Dim datBirth As Date        '生年月日

            Dim strID As String = "" 'ID
            Dim strName As String = "" '氏名


            'ID検索か名前検索であればＩＤもしくは名前をセットする
            If Not (txtSerchText.Text = "") Then
                ' Empty search text leaves both ID and name empty. A selected index other than 0
                ' or 1 also sets neither.
                Select Case uscSerchOpt.Prp_BtnSelectedIdx
                    Case 0 'ID
                        strID = txtSerchText.Text     'ID
                    Case 1
                        strName = txtSerchText.Text '氏名
                End Select
            End If

            ' Every visible filter is passed. The date goes as yyyyMMdd, and the ID or name is set
            ' by the search option above.
            Using dsData As DataTable = pro_clsCom.fncGetKojinDt( _
                                            uscSisetuCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd") _
                                            , chkTaisyo.Prp_Checked _
                                            , , True, , , _
                                            strID, strName, _
                                            uscByoutou.Prp_SelectedValue, uscHeya.Prp_SelectedValue _
                                           , uscShokusyu.Prp_SelectedValue,
                                            uscNyushosyaKbn.Prp_SelectedValue _
                                            , uscCmbTime.Prp_SelectedValue)
                ' Sizes the grid to the first result's row count before the cells are filled.
                spdList.subSetListDataInit(dsData.Rows.Count)
                For i As Integer = 0 To dsData.Rows.Count - 1
                    With dsData.Rows(i)
                        ' Column 0 is the key column, so the 個人コード is written there.
                        spdList.subSetText(i, 0, .Item("個人情報_個人コード").ToString)
                        spdList.subSetText(i, e_col_no.id, fncGetDispData(CStr(.Item("個人情報_個人ID"))))
                        spdList.subSetText(i, e_col_no.name, CStr(.Item("氏名")))
                        spdList.subSetText(i, e_col_no.furigana, (fncGetDispData(CStr(.Item("フリガナ")))))
                        ' Birth dates are read as 8-character yyyyMMdd strings. For example,
                        ' "19450312" becomes "1945/03/12" before parsing, and a shorter value
                        ' makes Substring throw.
                        strDtTmp = .Item("生年月日").Substring(0, 4) & "/" & .Item("生年月日").Substring(4, 2) & "/" & .Item("生年月日").Substring(6, 2)
                        datBirth = Date.Parse(strDtTmp)
                        ' The age is computed against today's date, not against the date chosen in
                        ' uscDate.
                        spdList.subSetValue(i, e_col_no.age, pro_clsCom.fncGetAge(datBirth, Date.Today))
                        ' A 性別 value of 1 shows 男, and any other value shows 女.
                        spdList.subSetText(i, e_col_no.sex, CStr(IIf(.Item("性別") = 1, "男", "女")))
                        spdList.subSetText(i, e_col_no.nyusyo, CStr(.Item("入所区分名")))
                        spdList.subSetText(i, e_col_no.shokusyu, (fncGetDispData(CStr(.Item("食種名")))))
                        spdList.subSetText(i, e_col_no.byoutou, fncGetDispData(CStr(.Item("棟名"))))
                        spdList.subSetText(i, e_col_no.room, fncGetDispData(CStr(.Item("部屋名"))))
                        ' After the loop this equals the number of rows written, for example 3
                        ' rows leave intRowCnt = 3. It is the first row index for the second pass.
                        intRowCnt = i + 1
                    End With 'dsData
                Next
            End Using

            Dim strWhere As String 'Where句
            ' The second query is filtered only by facility number. The date, ID, name, ward,
            ' room, 食種 and other filters do not apply to it.
            strWhere = String.Format("M_個人情報.施設番号={0} ", _
                                     uscSisetuCmb.Prp_SelectedValue)

            Using dsData As DataTable = pro_clsDb.fncGetTblData(e_data_kind.j_kjn27 _
                        , , strWhere)
                Dim intCnt As Integer = 0
                For i As Integer = 0 To dsData.Rows.Count - 1
                    ' Grows the grid by one row before each write. For example, with 3 rows
                    ' already filled, the first appended row becomes index 3 and the row count
                    ' becomes 4.
                    spdList.subSetRowCnt(intRowCnt + 1)
                    With dsData.Rows(i)
                        spdList.subSetText(intRowCnt, 0, .Item("個人情報_個人コード").ToString)
                        spdList.subSetText(intRowCnt, e_col_no.id, fncGetDispData(CStr(.Item("個人情報_個人ID"))))
                        spdList.subSetText(intRowCnt, e_col_no.name, CStr(.Item("氏名")))
                        spdList.subSetText(intRowCnt, e_col_no.furigana, fncGetDispData(CStr(.Item("フリガナ"))))
                        strDtTmp = .Item("生年月日").Substring(0, 4) & "/" & .Item("生年月日").Substring(4, 2) & "/" & .Item("生年月日").Substring(6, 2)
                        datBirth = Date.Parse(strDtTmp)
                        spdList.subSetValue(intRowCnt, e_col_no.age, pro_clsCom.fncGetAge(datBirth, Date.Today))
                        spdList.subSetText(intRowCnt, e_col_no.sex, CStr(IIf(.Item("性別") = 1, "男", "女")))
                        ' Appended rows are labelled 入所未 and get a single space for 食種, 棟 and 部屋.
                        ' No admission data is read for them.
                        spdList.subSetText(intRowCnt, e_col_no.nyusyo, "入所未")
                        spdList.subSetText(intRowCnt, e_col_no.shokusyu, " ")
                        spdList.subSetText(intRowCnt, e_col_no.byoutou, " ")
                        spdList.subSetText(intRowCnt, e_col_no.room, " ")
                        ' Incrementing per row keeps the total correct. For example, 3 filtered
                        ' rows plus 2 appended rows give the label "5件".
                        intRowCnt += 1
                    End With
                Next
            End Using
            '件数表示
            lblCnt.Text = intRowCnt.ToString & "件"

            'ソート(ascend)
            pro_sort_asc = True

        Catch ex As clsShard.ThrowException
            ' Adds this method to the route and rethrows, so the calling event handler displays
            ' the error.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
             , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
             , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            'フラグの操作
            spdList.subSetExecFlg(False)
            '後から列の幅を変更
            spdList.subSetColWidth(e_col_no.room, e_col_no.room, pri_intBaseLastColWidth - spdList.fncGetVclSrlBarWidth)
        End Try
    End Sub
    ''' <summary>
    ''' 表示データの取得(nullの場合空白にする)
    ''' </summary>
    ''' <param name="prm_strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetDispData(ByVal prm_strData As String) As String

        ' An empty string becomes a single space, and every other value is returned unchanged. Any
        ' exception is wrapped with this method's name.
        Dim strData As String

        Try
            strData = prm_strData
            If strData.Length = 0 Then
                strData = " "
            End If

            Return strData
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                              , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally

        End Try


    End Function

    ''' <summary>
    ''' 一覧選択押下
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrListSel()
        Try
            ' Passes the 氏名 text of the selected row back to the caller through the shared key.
            ' Because the row argument is omitted, fncGetText decides which row is read.
            pro_srtPrmkey.subSetPrmKey(spdList.fncGetText(, e_col_no.name))
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
            , Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
             , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
             , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' ソート処理
    ''' </summary>
    ''' <param name="prm_intCol">クリックされた列番号(0オリジン)</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrSortMain(ByVal prm_intCol As Integer)
        Try

            ' Only the listed columns are sorted. A click on the key column (0), or on any index
            ' outside the enum, does nothing.
            Select Case prm_intCol
                Case e_col_no.id,
                e_col_no.name,
                e_col_no.furigana,
                e_col_no.age,
                e_col_no.sex,
                e_col_no.shokusyu,
                e_col_no.byoutou,
                e_col_no.nyusyo,
                e_col_no.room
                    Call subSort(prm_intCol)
            End Select

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
             , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
             , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' ソートキーセット
    ''' </summary>
    ''' <param name="prm_intCol">クリックされた列数(0オリジン)</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrSetSortKey _
        (ByVal prm_intCol As Integer, ByVal prm_intCol2 As Integer,
         ByVal prm_blnSortAsc As Boolean, ByVal prm_blnSortAsc2 As Boolean,
         ByRef prm_intSortKeyList As Integer(),
         ByRef prm_blnAscList As Boolean())
        Try
            '第１ソートキー .. 引数のカラムをキーとする。ソート条件は前回のソート条件の逆(クリックされた列を記憶することで前回のソート条件を記録)
            prm_intSortKeyList = New Integer() {prm_intCol, CInt(e_col_no.furigana)}
            prm_blnAscList = New Boolean() {prm_blnSortAsc, True}
        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            ' Errors are wrapped with this class and method name, matching the other overrides.
            Throw New clsShard.ThrowException(ex.Message, ex _
             , Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
             , Reflection.MethodBase.GetCurrentMethod().Name)
        Finally

        End Try
    End Sub

End Class
