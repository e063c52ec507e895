''   <summary>
''   マスタ選択一覧ベース
''   </summary>
''   <remarks></remarks>
''   
Public Class frmBaseListSelMas : Inherits frmBaseListSelOrg

#Region "変数定義"

    ''' <summary>
    ''' Set by subSetGamenInfo for the chosen screen pattern and copied into pro_strGmnNm by
    ''' subOvrInitSet. If gmn_prt_no matches no case, it keeps its previous value.
    ''' </summary>
    Protected pri_strGmnNm As String = "" '画面の名称
    ''' <summary>
    ''' Receives sel with the chosen code and name-2 text, and close when the form is closing. It
    ''' stays Nothing when the parameterless constructor is used, so every invocation is guarded by
    ''' an IsNot Nothing check and the form still works without a caller.
    ''' </summary>
    Protected CallBack As dgtBack '呼び元へ渡すコールバック
#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="blnChkVisible"></param>
    Public Sub New(ByVal CallBack As dgtBack, Optional ByVal blnChkVisible As Boolean = True)
        ' The callback and the checkbox flag are stored only after InitializeComponent.
        ' pri_blnVisible is not applied to chkContinue here; subSetGamenInfo applies it later, per
        ' screen pattern. subOvrInitSet calls subGmnNmSet again once the pattern's name is known,
        ' so this early call uses whatever pro_strGmnNm holds at this point.
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.CallBack = CallBack

        ' The field's initializer has already run by this point, so this assignment replaces its
        ' False default with the caller's choice (True when the argument is omitted).
        Me.pri_blnVisible = blnChkVisible
        Me.subGmnNmSet(Me.pro_strGmnNm, False)
    End Sub
    ''' <summary>
    ''' This constructor leaves CallBack as Nothing and pri_blnVisible as False. Selections then
    ''' raise no callbacks, and the patterns that set chkContinue.Visible hide the checkbox.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub
#End Region

#Region " クリックイベント "

    ''' <summary>
    ''' Opens the edit form named by fncGetNextForm, passing this form and pro_srtPrmkey to
    ''' subShowNextForm. It then calls subOvrRead so that the list is re-queried and any rows added
    ''' or changed through that form are shown.
    ''' </summary>
    Private Sub btnFormDsp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFormDsp.Click

        ' A clsShard.ThrowException is rethrown unchanged; unlike the other handlers in this
        ' class, this one does not call subAddKeiro first. Any other exception is wrapped with
        ' this method's declaring type and name.
        Try
            '画面を開く(未作成画面)
            Dim strNextFormName As String = Me.fncGetNextForm()
            Me.pro_clsCom.subShowNextForm(Me, strNextFormName, Me.pro_srtPrmkey, True, True, True, True)

            '一覧再表示
            Me.subOvrRead()

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            ' The current method is captured once so the wrapper gets the type and method name of
            ' this handler.
            Dim MtdBase As Reflection.MethodBase = Reflection.MethodBase.GetCurrentMethod()
            Throw New clsShard.ThrowException(ex.Message, ex, MtdBase.DeclaringType.ToString(), MtdBase.Name, "")
        End Try
    End Sub
#End Region

#Region " フォームイベント "

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub frmBaseEditOrg_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '呼び元へ閉じることを返す
        If Me.CallBack IsNot Nothing Then
            ' Sends close with empty code and name-2 strings. Me.Close raises FormClosing, so when
            ' subOvrFormClose runs this handler fires after that method has already sent close
            ' itself. After a normal (non-continuous) selection, a caller can receive close three
            ' times in a row.
            Call Me.CallBack.Invoke(clsEnum.e_callback.close, "", "")
        End If

    End Sub
#End Region


#Region " SpreadList編集関連 "
    ''' <summary>
    ''' Spreadの列及び画面項目を設定する
    ''' </summary>
    ''' <remarks>[アクティブなrowインデックス]</remarks>
    Protected Overrides Sub subOvrInitSet()
        ' The order of steps matters. The selection state is reset, then the grid is initialised,
        ' then subSetGamenInfo adds columns and fills pri_FormInfo, and only then are the title
        ' and size applied. subSetSize reads list_w and form_w, which exist only after
        ' subSetGamenInfo has run.
        Try
            '選択されていない
            Me.pro_srtPrmkey.selected = False
            ' A one-element array marks "nothing chosen" together with selected = False.
            ' subOvrListSelMain replaces it with the three-element array {code, name, name 2} and
            ' sets selected to True.
            Me.pro_srtPrmkey.select_inf = {""}

            ' The grid is set to the row_single_row operation mode, and the remaining positional
            ' arguments are passed through unchanged. This must happen before subSetGamenInfo,
            ' whose column_add calls append columns to this initialised grid.
            With Me.spdList
                .subSetInit(clsEnum.e_spd_op_mode.row_single_row, _
                            True, 0, True, False, -1, -1, -1, -1, 20, True, True, True, _
                            System.Drawing.Color.Empty, False, False, -1, False, False, True, True, False, 0, True, False, False, False, False)
            End With

            'ｸﾞﾘｯﾄﾞ項目情報の設定
            Me.subSetGamenInfo()
            ' Takes the name chosen by the Select Case in subSetGamenInfo, so the subtitle set
            ' next matches the screen pattern.
            Me.pro_strGmnNm = Me.pri_strGmnNm
            'サブタイトルを設定する
            Call Me.subGmnNmSet(Me.pro_strGmnNm, False)

            'サイズを調整する
            Call Me.subSetSize()

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            '   throwException
            Dim MtdBase As Reflection.MethodBase = Reflection.MethodBase.GetCurrentMethod()
            Throw New clsShard.ThrowException(ex.Message, ex, MtdBase.DeclaringType.ToString(), MtdBase.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' サイズ調整
    ''' </summary>
    Private Sub subSetSize()
        ' The grid is made 4 wider than list_w. For example, 業者一覧 has list_w 272 and form_w 322,
        ' so the grid is 276 wide. The centring offset is (322 - 276) / 2 = 23, and that resulting
        ' X position becomes the margin for the checkbox and buttons.
        Dim W_GRID_MARGIN As Double = 4

        Try
            Dim cmp As uscComList = Me.spdList
            ' pri_FormInfo widths are Double. They are converted to Integer when Size is built, so
            ' fractional values would be rounded.
            cmp.Size = New System.Drawing.Size(Me.pri_FormInfo.list_w + W_GRID_MARGIN, cmp.Height)
            Me.Size = New System.Drawing.Size(Me.pri_FormInfo.form_w, Me.Height)

            '移動の基準
            cmp.subMoveCtlHzn((Me.Width - cmp.Width) / 2)  '中央

            '基準位置以起点
            Dim intKijpos_x As Integer = cmp.Location.X
            Dim intKijpos_y As Integer = cmp.Location.Y

            '項目
            Me.chkContinue.subMoveCtlHzn(intKijpos_x)

            '右詰め
            Me.btnEnd.subMoveCtlHzn(Me.Width - (Me.btnEnd.Width + intKijpos_x))

            ' The buttons are right-aligned using the same margin as the grid's left edge, with
            ' btnFormDsp placed 10 to the left of btnEnd. For example, with form width 322, margin
            ' 23 and both buttons 75 wide, btnEnd goes to 322 - (75 + 23) = 224 and btnFormDsp to
            ' 322 - (75 + 10 + 75 + 23) = 139.
            Me.btnFormDsp.subMoveCtlHzn(Me.Width - (Me.btnFormDsp.Width + 10 + Me.btnEnd.Width + intKijpos_x))

            ' The count label's width follows the grid width so they line up.
            Me.lblCnt.Width = Me.spdList.Width

            ' Clearing this local variable only drops the reference; the grid itself stays on the
            ' form.
            cmp = Nothing

        Catch ex As clsShard.ThrowException
            ' A clsShard.ThrowException from deeper calls gets this type and method added through
            ' subAddKeiro and is rethrown. Any other exception is wrapped into a new
            ' clsShard.ThrowException, so callers only ever see that type.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Spreadに表示するデータを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()

        ' The grid's exec flag is True for the whole load. It and the last-column width are reset
        ' in Finally, so they are restored even if the query or a row conversion throws.
        Try
            Call Me.spdList.subSetExecFlg(True)

            '一覧を検索
            If Me.pri_FormInfo.sqlwhere Is Nothing Then
                ' Only the 食品構成一覧 pattern ever puts a filter into sqlwhere. Replacing Nothing here
                ' means fncGetTblData always receives a string. Because pri_FormInfo persists, a
                ' filter set once stays in force for every later reload.
                Me.pri_FormInfo.sqlwhere = ""
            End If

            ' Rows of the table kind chosen in subSetGamenInfo are fetched from the main database
            ' with the stored filter. The DataTable is disposed when the Using block ends.
            Using dt As DataTable = Me.pro_clsDb.fncGetTblData(Me.pri_FormInfo.data_kind, "", Me.pri_FormInfo.sqlwhere, "", "", "", clsEnum.e_db_kind.main)

                ' The grid is sized to the number of fetched rows before any row is filled, so the
                ' row indexes passed to subSetData are always within range. With zero rows the
                ' grid is emptied and the label reads "0件".
                Me.spdList.subSetListDataInit(dt.Rows.Count, -1, 0, 0, Me.pri_FormInfo.lastcol_no)
                ''※選択解除
                Me.spdList.subClearSelection()

                'データを表示
                If dt.Rows.Count > 0 Then
                    ' intSpdRow advances on every pass, so it always equals intRow. A record whose
                    ' code is not positive leaves its grid row blank instead of being skipped.
                    Dim intSpdRow As Integer = 0
                    For intRow As Integer = 0 To dt.Rows.Count - 1
                        Me.subSetData(dt, intRow, intSpdRow)
                        intSpdRow += 1
                    Next
                End If

                ' The count is the number of fetched records, including any rows that subSetData
                ' left blank.
                Me.lblCnt.Text = dt.Rows.Count.ToString() & "件"
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Runs on both success and failure, so the grid never stays flagged as executing after
            ' an exception.
            Call Me.spdList.subSetExecFlg(False)
            ' Applied after the rows are filled, using the lastcol_no of the current pattern (2 or
            ' 3).
            Me.spdList.subSetLastColWidth(pri_FormInfo.lastcol_no)
        End Try

        ' Runs only when the read finished without throwing. The first row is made active only if
        ' the grid actually has rows, since an empty grid has no row 0.
        If Me.spdList.Prp_RowCnt > 0 Then
            '先頭行へ
            Me.spdList.subSetActiveRow(0)
        End If

    End Sub

    ''' <summary>
    ''' 各画面項目情報の設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetGamenInfo()

        ' Columns must be added in the order key, code, name, and then name 2 where present,
        ' because subSetData and subOvrListSelMain address them by the c_col indexes 0 to 3.
        ' lastcol_no is set to the index of the last column added: 3 for the four-column patterns
        ' and 2 for the three-column ones.
        Try

            With Me.spdList
                ' A gmn_prt_no with no matching case adds no columns and leaves pri_FormInfo and
                ' the name unchanged, so the later sizing and reading use whatever values they
                ' already hold.
                Select Case Me.pro_srtPrmkey.gmn_prt_no
                    Case clsEnum.e_gmn_prt_no.m_gyousha '業者一覧
                        Me.pri_strGmnNm = "業者一覧"

                        ' This pattern is the only one whose form is list width plus 50; every
                        ' other pattern uses plus 40 (240 + 40 = 280).
                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_gyousha
                        Me.pri_FormInfo.list_w = 272
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 50
                        Me.pri_FormInfo.lastcol_no = 3
                        ' data_cnt is passed to the key and code column definitions below. It is
                        ' 200 here, 100 for most patterns and 50 for アレルギー項目一覧.
                        Me.pri_FormInfo.data_cnt = 200

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")

                        '業者名称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "業者名称", 160, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
                        '業者略称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                            "略称", 72, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                            False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        ' The continuous-selection checkbox is shown or hidden according to the
                        ' constructor argument.
                        Me.chkContinue.Visible = Me.pri_blnVisible

                    ' This pattern has three columns (lastcol_no 2). It does not assign
                    ' chkContinue.Visible, so the checkbox keeps whatever visibility it already
                    ' has.
                    Case clsEnum.e_gmn_prt_no.m_kirikata '切り方一覧
                        Me.pri_strGmnNm = "切り方一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_kirikata
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 2
                        Me.pri_FormInfo.data_cnt = 100

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")

                        '切り方名称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "切り方名称", 200, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                    ' This pattern has four columns like 業者一覧, so lastcol_no is 3 and subSetData
                    ' fills the 略称 column.
                    Case clsEnum.e_gmn_prt_no.m_sanchi '産地一覧
                        Me.pri_strGmnNm = "産地一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_sanchi
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 3
                        Me.pri_FormInfo.data_cnt = 100

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")

                        '産地名
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "産地名", 140, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        '略称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "略称", 60, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        Me.chkContinue.Visible = Me.pri_blnVisible

                    ' The screen pattern m_kjkbo reads the table kind m_shnksi, and fncGetNextForm
                    ' sends new entries to frmEditKsiKijunti rather than frmEditMas.
                    Case clsEnum.e_gmn_prt_no.m_kjkbo '食品構成一覧
                        Me.pri_strGmnNm = "食品構成一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_shnksi
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 2
                        Me.pri_FormInfo.data_cnt = 100
                        '食品構成指定があればそのグループ
                        If Me.pro_srtPrmkey.shnksi_grp > 0 Then
                            ' The filter is built by appending the group number, so a group of 5
                            ' gives "食品構成グループコード=5". If the group is not positive, sqlwhere is
                            ' left as it was, not cleared.
                            Me.pri_FormInfo.sqlwhere = "食品構成グループコード=" & Me.pro_srtPrmkey.shnksi_grp
                        End If

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        '食品構成名称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "食品構成名", 200, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        Me.chkContinue.Visible = Me.pri_blnVisible

                    ' This pattern has three columns (lastcol_no 2), so the name column is also
                    ' returned as name 2 on selection.
                    Case clsEnum.e_gmn_prt_no.m_shiharai '支払分類一覧
                        Me.pri_strGmnNm = "支払分類一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_shiharai
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 2
                        Me.pri_FormInfo.data_cnt = 100

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        '支払分類名名称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "支払分類名", 200, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        Me.chkContinue.Visible = Me.pri_blnVisible

                    ' This pattern is a three-column list whose new-entry form is
                    ' frmEditShuuhouBun.
                    Case clsEnum.e_gmn_prt_no.m_shuuhouBun '週報分類一覧
                        Me.pri_strGmnNm = "週報分類一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_shuuhouBun
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 2
                        Me.pri_FormInfo.data_cnt = 100

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        '週報分類名称
                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "週報分類名", 200, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        Me.chkContinue.Visible = Me.pri_blnVisible
                    ' This pattern is the same three-column layout as the others, but with
                    ' data_cnt 50.
                    Case clsEnum.e_gmn_prt_no.m_arlkmk 'アレルギー項目一覧
                        Me.pri_strGmnNm = "アレルギー項目一覧"

                        Me.pri_FormInfo.data_kind = clsEnum.e_data_kind.m_arlkmk
                        Me.pri_FormInfo.list_w = 240
                        Me.pri_FormInfo.form_w = Me.pri_FormInfo.list_w + 40
                        Me.pri_FormInfo.lastcol_no = 2
                        Me.pri_FormInfo.data_cnt = 50

                        'キー
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Empty, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'コード
                        .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "ｺｰﾄﾞ", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, _
                          False, System.Drawing.Color.Black, 0, pri_FormInfo.data_cnt, 0, False, 1D, "0")
                        'アレルギー項目名称

                        .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                          "アレルギー項目名", 200, True, True, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, _
                          False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)

                        Me.chkContinue.Visible = Me.pri_blnVisible

                End Select
            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            '   throwException
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Spreadに表示するデータを設定
    ''' </summary>
    ''' <param name="prm_intRecCnt">レコード行数</param>
    ''' <param name="prm_intRowIdx">Row位置</param>
    ''' <remarks>サブクラスでオーバーライド(共通Readの中なので必ず定義すること)</remarks>
    Protected Overridable Sub subSetData(ByRef prm_dt As DataTable, _
                                         ByVal prm_intRecCnt As Integer, _
                                         ByVal prm_intRowIdx As Integer)

        ' intCode starts at 0. If gmn_prt_no matches no case, nothing is written to the row.
        Dim intCode As Integer
        Dim strName As String = ""
        ' Only 業者一覧 and 産地一覧 assign strKj. For the other patterns it stays as initialised, and the
        ' column-count check below skips writing it anyway.
        Dim strKj As String = ""

        ' A DBNull or non-numeric code column makes Integer.Parse fail. That failure is wrapped
        ' and aborts the whole subOvrRead load, not just this row.
        Try
            Select Case Me.pro_srtPrmkey.gmn_prt_no
                ' The 業者 table supplies the code, the name and a 略称 that goes into the fourth
                ' column.
                Case clsEnum.e_gmn_prt_no.m_gyousha  '業者一覧

                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("業者コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("業者名").ToString().Trim()
                    '略称
                    strKj = prm_dt.Rows(prm_intRecCnt)("業者略称").ToString().Trim()
                ' The 切り方 table supplies only a code and a name.
                Case clsEnum.e_gmn_prt_no.m_kirikata  '切り方一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("切り方コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("切り方名").ToString().Trim()

                ' The code and name columns read here come from the m_shnksi table kind chosen in
                ' subSetGamenInfo.
                Case clsEnum.e_gmn_prt_no.m_kjkbo ' 食品構成一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("食品構成コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("食品構成名").ToString().Trim()

                Case clsEnum.e_gmn_prt_no.m_shiharai ' 支払分類一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("支払分類コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("支払分類名").ToString().Trim()

                Case clsEnum.e_gmn_prt_no.m_shuuhouBun '週報分類一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("週報分類コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("週報分類名").ToString().Trim()

                ' 産地 is the only pattern besides 業者 that reads a 略称, and it matches the
                ' four-column layout set for it.
                Case clsEnum.e_gmn_prt_no.m_sanchi '産地一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("産地コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("産地名").ToString().Trim()
                    '略称
                    strKj = prm_dt.Rows(prm_intRecCnt)("産地略称").ToString().Trim()
                ' The アレルギー項目 table supplies only a code and a name.
                Case clsEnum.e_gmn_prt_no.m_arlkmk 'アレルギー項目一覧
                    'コード
                    intCode = Integer.Parse(prm_dt.Rows(prm_intRecCnt)("アレルギー項目コード"))
                    '名称
                    strName = prm_dt.Rows(prm_intRecCnt)("アレルギー項目名").ToString().Trim()

            End Select

            'コードありならば
            If intCode > 0 Then
                'キー
                Me.spdList.subSetValue(prm_intRowIdx, CType(c_col.key, Integer), intCode)
                'CODE
                Me.spdList.subSetValue(prm_intRowIdx, CType(c_col.code, Integer), intCode)
                '名称
                Me.spdList.subSetText(prm_intRowIdx, CType(c_col.name, Integer), strName)

                'フォーム情報で指定された最終列数よりも大きければ・・
                If Me.pri_FormInfo.lastcol_no > CType(c_col.name, Integer) Then
                    '項目（略称）
                    Me.spdList.subSetText(prm_intRowIdx, CType(c_col.etc, Integer), strKj)
                End If

            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 新規作成時に遷移する画面名を取得
    ''' </summary>
    Protected Overridable Function fncGetNextForm() As String
        ' Several patterns share frmEditMas. A gmn_prt_no that matches no case returns the initial
        ' value unchanged, which is then passed to subShowNextForm.
        Dim strNextFormName As String = ""

        ' The mapped name is passed as a string to subShowNextForm, so it has to match an edit
        ' form name exactly.
        Select Case Me.pro_srtPrmkey.gmn_prt_no
            Case clsEnum.e_gmn_prt_no.m_gyousha '業者一覧
                strNextFormName = "frmEditMas"

            Case clsEnum.e_gmn_prt_no.m_kirikata '切り方一覧
                strNextFormName = "frmEditMas"
            Case clsEnum.e_gmn_prt_no.m_kjkbo '食品構成一覧
                strNextFormName = "frmEditKsiKijunti"

            Case clsEnum.e_gmn_prt_no.m_sanchi '産地一覧
                strNextFormName = "frmEditMas"

            Case clsEnum.e_gmn_prt_no.m_shuuhouBun '週報分類一覧
                strNextFormName = "frmEditShuuhouBun"

            Case clsEnum.e_gmn_prt_no.m_shiharai '支払分類一覧
                strNextFormName = "frmEditMas"
            Case clsEnum.e_gmn_prt_no.m_arlkmk 'アレルギー項目
                strNextFormName = "frmEditMas"
        End Select

        Return strNextFormName

    End Function


    ''' <summary>
    ''' 一覧ダブルクリック時の処理
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrListSelMain(ByVal prm_intRow As Integer)

        ' A row is treated as selectable only if its key column has a value. Rows left blank by
        ' subSetData (code not positive) are ignored.
        Try
            'データの選択がない場合抜ける
            If Me.spdList.fncGetValue(prm_intRow, CType(c_col.key, Integer), True) = Nothing Then
                Exit Sub
            End If

            Me.pro_srtPrmkey.selected = True
            ' The code is taken from the key column, which subSetData fills with the same value as
            ' the code column. strKj holds the name column.
            Dim strCode As String = Me.spdList.fncGetValue(prm_intRow, CType(c_col.key, Integer), True).ToString()
            Dim strKj As String = Me.spdList.fncGetValue(prm_intRow, CType(c_col.name, Integer), True).ToString()
            Dim strEtc As String = ""

            '列数で取得される列が違う
            If Me.spdList.Prp_ColCnt > CType(c_col.etc, Integer) Then
                strEtc = Me.spdList.fncGetText(prm_intRow, CType(c_col.etc, Integer), True).ToString()
            Else
                strEtc = Me.spdList.fncGetText(prm_intRow, CType(c_col.name, Integer), True).ToString()
            End If

            ' These three values replace the one-element "nothing chosen" array, and selected is
            ' already True.
            Me.pro_srtPrmkey.select_inf = {strCode, strKj, strEtc}

            '連続指定
            If Me.chkContinue.Checked Then
                '呼び元へ連続指定を返す
                If Me.CallBack IsNot Nothing Then
                    ' In continuous mode the form stays open after notifying the caller, so
                    ' several rows can be chosen one after another. Each pick overwrites
                    ' select_inf.
                    Call Me.CallBack.Invoke(clsEnum.e_callback.sel, strCode, strEtc)
                End If

            Else '通常
                '呼び元へ閉じる指定を返して画面終了
                If Me.CallBack IsNot Nothing Then
                    ' The caller receives the code and name 2, not strKj. Close is sent right
                    ' after sel, and subOvrFormClose sends it again.
                    Call Me.CallBack.Invoke(clsEnum.e_callback.sel, strCode, strEtc)
                    Call Me.CallBack.Invoke(clsEnum.e_callback.close, "", "")
                End If
                ' The form is closed even when no callback was supplied; the selection is then
                ' available only through pro_srtPrmkey.
                Call Me.subOvrFormClose()
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' 画面を閉じる時に実行処理
    ''' </summary>
    ''' <remarks>（独自に行う処理を記述）</remarks>
    Protected Overrides Sub subOvrFormClose()
        ' The caller is notified before the form is closed. Me.Close raises FormClosing, whose
        ' handler sends close once more.
        Try
            '呼び元へ閉じることを返す
            If Me.CallBack IsNot Nothing Then
                Call Me.CallBack.Invoke(clsEnum.e_callback.close, "", "")
            End If

            'フォームを閉じる
            Me.Close()
            ' The form is disposed immediately after closing, so nothing on it may be used after
            ' this method returns.
            Me.Dispose()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' フォーカスのある行の背景色を設定
    ''' </summary>
    ''' <remarks>なし</remarks>
    Protected Overrides Sub subOvrDispFocusLine()
    End Sub

#End Region

#Region "Enum"
    ''' <summary>
    ''' 列
    ''' </summary>
    Protected Enum c_col
        '----------------------------
        'キー項目
        '----------------------------
        'キー
        key = 0

        '----------------------------
        'その他抜粋項目
        '----------------------------
        'CODE
        code = 1
        '名称
        name = 2
        '名称2
        etc = 3
    End Enum
#End Region

#Region "プロパティ"
    ''' <summary>連続指定チェックの表示有無</summary>
    Protected pri_blnVisible As Boolean = False

    ''' <summary>
    ''' Filled per screen pattern by subSetGamenInfo. subSetSize reads the two widths, subOvrRead
    ''' reads the table kind, filter and last column, and subSetData reads lastcol_no to decide
    ''' whether the fourth column is written.
    ''' </summary>
    Protected Structure srtForm
        '画面幅(サイズ調整に使用)
        Dim form_w As Double
        '一覧の幅(サイズ調整に使用)
        Dim list_w As Double

        'グリッドの最終列(画面に合わせて可変)
        Dim lastcol_no As Integer
        'データの種類
        Dim data_kind As clsEnum.e_data_kind
        'データ件数
        Dim data_cnt As Integer

        '検索条件
        Dim sqlwhere As String
    End Structure
    ''' <summary>画面情報</summary>
    Protected pri_FormInfo As srtForm
#End Region

#Region "デリゲート"
    ''' <summary>
    ''' デリゲート宣言
    ''' </summary>
    ''' <param name="prmCallBack">処理区分</param>
    ''' <param name="strCode">選択されたコード</param>
    ''' <param name="strEtc">選択された名称2</param>
    ''' <remarks></remarks>
    Public Delegate Sub dgtBack(ByVal prmCallBack As clsEnum.e_callback, _
                                ByVal strCode As String, _
                                ByVal strEtc As String)

#End Region

End Class
