' Screen for entering actual meal records, built on the shared adjustment edit base form. Changing
' the facility, meal-type or date selector first asks whether to discard unsaved edits, then
' builds the search key in pro_srtPrmkey, loads the meal title info and reloads the grid through
' subOvrReadMain. Picking a date from the list sets pro_blnSerchListFlg so the selector events it
' fires stay quiet, then reloads once. The meal-count and image buttons open other screens through
' pro_clsCom, passing pro_srtPrmkey. Grid cell edits are screened so that only nutrient columns
' mark their row as changed.
Imports System.Reflection

Partial Public Class frmBaseEditKonAdjJsk
    Inherits ComCalLib.frmBaseEditKonAdjOrg

    ''' <summary>
    ''' Designer-created controls; WithEvents lets the Handles clauses below bind to them and to the
    ''' inherited selectors.
    ''' </summary>
    Protected WithEvents GrpGroupBox1 As ComCalLib.grpGroupBox
    Protected WithEvents uscSisetuCmb As ComCalLib.uscComCmb
    Protected WithEvents uscKonKbn As ComCalLib.uscComCmb
    Protected WithEvents btnShokusuu As ComCalLib.btnButton
    Protected WithEvents btnPicSet As ComCalLib.btnButton

    Protected WithEvents pnlTtlTanka As ComCalLib.pnlPanel
    Protected WithEvents lblTtlPliceTax As ComCalLib.lblLabel
    Protected WithEvents lblTtl3 As ComCalLib.lblLabel
    Protected WithEvents lblTtl2 As ComCalLib.lblLabel
    Protected WithEvents lblTtlPlice As ComCalLib.lblLabel
    Protected WithEvents lblHitoriTanka As ComCalLib.lblLabel
    Protected WithEvents LblLabel6 As ComCalLib.lblLabel

    Protected WithEvents grpKankyo As ComCalLib.grpGroupBox
    Protected WithEvents LblLabel3 As ComCalLib.lblLabel
    Protected WithEvents uscEnvSagyoPM2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvSagyoPM1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvSagyoAM2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvSagyoAM1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknShokuHokan2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknGyunyuHokan2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknHorei2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknEnso2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknEnso1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknShokuHokan1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknGyunyuHokan1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknHorei1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknReitou2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknReizou2 As ComCalLib.uscComNum
    Protected WithEvents LblLabel4 As ComCalLib.lblLabel
    Protected WithEvents uscEnvZanFukusyoku As ComCalLib.uscComNum
    Protected WithEvents uscEnvZanGyunyu As ComCalLib.uscComNum
    Protected WithEvents uscEnvZanShusyoku As ComCalLib.uscComNum
    Protected WithEvents LblLabel2 As ComCalLib.lblLabel
    Protected WithEvents uscEnvTenShitudo2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvTenShitudo1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvTenKion2 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknReitou1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvHknReizou1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvTenKion1 As ComCalLib.uscComNum
    Protected WithEvents uscEnvTenTenki As ComCalLib.uscComText
    Protected WithEvents lblLabel1 As ComCalLib.lblLabel
    Protected WithEvents tabPageJsk As System.Windows.Forms.TabPage
    Protected WithEvents tabPageZan As System.Windows.Forms.TabPage
    Protected WithEvents tabPageEnv As System.Windows.Forms.TabPage

    ''' <summary>
    ''' InitializeComponent builds the controls first, and only then is the screen name copied into
    ''' the base field used in error dialogs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Field initializers run before this constructor body, so pri_strGmnNm already holds the
        ' screen name here.
        pro_strGmnNm = pri_strGmnNm
    End Sub

#Region "メンバー変数"
    ''' <summary>
    ''' Screen name shown in the discard-edits question and copied into pro_strGmnNm for error
    ''' dialogs.
    ''' </summary>
    Private pri_strGmnNm As String = "給食実績入力"   '画面名

    ''' <summary>
    ''' Declared with upper bound 4, so the array has five elements, 0 through 4.
    ''' </summary>
    Protected pro_intJskUseColStart(4) As Integer
    Protected pri_ImgId As String = ""     '給食の多言語画像ID
    Protected pri_ImgIdInit As String = "" '給食の多言語画像ID(初期) 
    Protected pri_blnPicSetFirst As Boolean = False '多言語初回
    ''' <summary>
    ''' Default width for the name column, kept as a field so derived screens can read or change it.
    ''' </summary>
    Protected pri_name_col_witdh As Integer = 238
    Protected pri_sgy_tais_col_witdh As Integer

#End Region


#Region "イベント処理関数"


    '-------------------------------------------------------------------------------
    '　処理概要：Searchチェンジング
    '　引数　　：prm_Cancel   キャンセル
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub uscSerch_BeforeChanged(ByRef prm_Cancel As Boolean) Handles uscSisetuCmb.evtBeforeSelectedIndexChanged, uscEdaCmb.evtBeforeSelectedIndexChanged, uscDate.evtBeforeYmdChanged
        ' Each handler catches ThrowException and other exceptions separately so both reach the
        ' shared error dialog; the Finally block resets the cursor whether or not an error
        ' occurred.
        Try
            ' Skips the question while a save is running or while uscDate_evtSelected is setting
            ' the selectors in code, so programmatic changes never prompt.
            If pro_blnExecFlg = False AndAlso pro_blnSerchListFlg = False Then

                'TAB-ORDERの変更に伴い、値リスト内で処理を行うよう変更
                If spdList.fncGetEditMode = True Then
                    ' Focuses the grid and ends any cell edit before fncOvrGetEditFlg is read.
                    spdList.Focus()
                    spdList.subSetCellEditing(False, True)
                End If

                'TAB-ORDERの変更に伴い、編集中でない場合確認をスキップ
                If fncOvrGetEditFlg() Then
                    ' Answering No sets the ByRef prm_Cancel, which tells the selector to refuse
                    ' the change; with no pending edits the change goes ahead without asking.
                    If fncShowMessage(e_msg_no.q_edit_change, pri_strGmnNm) = DialogResult.No Then
                        prm_Cancel = True
                    End If
                End If
            End If
        Catch ex As ThrowException
            '例外catch:共通クラスでMessageBox表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外catch:共通クラスでMessageBox表示
            Dim shdTe As New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                            MethodBase.GetCurrentMethod.Name)
            Call shdTe.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, _
                                     pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　処理概要：Searchチェンジング
    '　引数　　：なし
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged, uscEdaCmb.evtSelectedIndexChanged, uscDate.evtYmdChanged
        ' Runs after the facility, meal type or date has changed, and is also called directly to
        ' reload the grid.
        Try
            If pro_blnExecFlg = False AndAlso pro_blnSerchListFlg = False Then
                'キーセット
                With pro_srtPrmkey
                    ' Only the facility, the date and the meal-type slots are filled; the date
                    ' goes in as yyyyMMdd, so 11 Nov 2011 becomes "20111111".
                    .subSetKey(Nothing, uscSisetuCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd"), _
                               Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, Nothing, Nothing, Nothing, Nothing, Nothing, False)
                End With

                '給食タイトル情報取得と給食データ作成
                pro_clsCom.subGetShsKbn(pro_srtPrmkey.sisetu, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, pro_srtPrmkey.kon_day, _
                                         pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, e_kon_kind.jisseki)
                ' The key must reach pro_clsKonEditJsk before subOvrReadMain(True) reloads the
                ' grid.
                pro_clsKonEditJsk.subSetParamKey(pro_srtPrmkey)

                '給食項目の読込
                subOvrReadMain(True)

            End If
        Catch ex As ThrowException
            '例外catch:共通クラスでMessageBox表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外catch:共通クラスでMessageBox表示
            Dim shdTe As New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                            MethodBase.GetCurrentMethod.Name)
            Call shdTe.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, _
                                     pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　処理概要：前ページボタンクリック処理
    '　引数　　：fromTo      日付区分
    '　　　　　：prmkey      キー
    '　　　　　：prm_Cancel  キャンセル
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub uscDate_evtBtnClick(ByVal fromTo As e_from_to, ByRef prmkey As srtPrmKey, ByRef prm_Cancel As Boolean) Handles uscDate.evtBtnClick
        ' Raised by the previous/next buttons on the date control; a No answer cancels the move
        ' and leaves prmkey untouched.
        Try
            '変更ありメッセージ表示
            If fncOvrGetEditFlg() = True Then
                If fncShowMessage(e_msg_no.q_edit_change, pri_strGmnNm) = DialogResult.No Then
                    prm_Cancel = True
                    Exit Sub
                End If
            End If

            'キーセット
            With prmkey
                ' Fills the ByRef prmkey that the date control uses, from the current facility,
                ' meal type and the date shown before the move.
                .subSetKey(Nothing, uscSisetuCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd"), _
                           Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, Nothing, Nothing, Nothing, Nothing, Nothing, False)
            End With

        Catch ex As ThrowException
            '例外catch:共通クラスでMessageBox表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外catch:共通クラスでMessageBox表示
            Dim shdTe As New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                            MethodBase.GetCurrentMethod.Name)
            Call shdTe.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, _
                                     pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    '-------------------------------------------------------------------------------
    '　処理概要：ラベル（前ページ、次ページリンク）クリック処理
    '　引数　　：fromTo  日付区分
    '　　　　　：prmkey  選択されたキー
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub uscDate_evtSelected(ByVal fromTo As e_from_to, ByVal prmkey As srtPrmKey) Handles uscDate.evtSelected
        ' Handles a choice from the date control's previous/next link list; prmkey.select_inf
        ' carries the facility at 0, the meal type at 3 and the date as yyyyMMdd at 4.
        Dim strDate As String
        Try
            ' Invalidate plus Refresh repaints at once, clearing the highlight left on the clicked
            ' link label.
            Me.Invalidate()
            '画面Refresh()を行わないとラベルのbackcolorが残ったままになる
            Me.Refresh()

            ' Raised before the selectors are set, so their change events neither ask the question
            ' nor reload once per control.
            pro_blnSerchListFlg = True

            'キーをセット
            pro_srtPrmkey.subSetKey(Nothing, _
                                    prmkey.select_inf(0), _
                                    prmkey.select_inf(4), _
                                    Nothing, _
                                    prmkey.select_inf(2), _
                                    prmkey.select_inf(3), _
                                    Nothing, Nothing, Nothing, Nothing, Nothing, False)

            ' Each assignment can raise a selector change event, which the flag above silences.
            uscSisetuCmb.Prp_SelectedValue = prmkey.select_inf(0)       '施設
            uscEdaCmb.Prp_SelectedValue = prmkey.select_inf(3)          '食事区分
            ' The list supplies the date as yyyyMMdd; fncSetYmdSlash converts it before it is
            ' given to Prp_FromDate.
            strDate = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4)) '日付
            uscDate.Prp_FromDate = strDate

            '一覧の再表示
            pro_blnSerchListFlg = False
            uscSerch_Changed()

        Catch ex As ThrowException
            '例外catch:共通クラスでMessageBox表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外catch:共通クラスでMessageBox表示
            Dim shdTe As New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                            MethodBase.GetCurrentMethod.Name)
            Call shdTe.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, _
                                     pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Clears the flag again even if an exception stopped the method part way, so later
            ' selector changes are handled normally.
            pro_blnSerchListFlg = False
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　処理概要：食数確定ボタンのクリック
    '　引数　　：sender このイベントを発生させた object 変数 
    '　　　　　：e      イベント データの格納元となる EventArgs オブジェクト 
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub btnShokusuu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShokusuu.Click
        ' With pending edits a No answer cancels the move; with none the edit flag is reset to
        ' False before leaving.
        If fncOvrGetEditFlg() = True Then
            If fncShowMessage(e_msg_no.q_edit_change, pri_strGmnNm) = DialogResult.No Then
                Exit Sub
            End If
        Else
            subOvrSetEditFlg(False)
        End If


        '給食食数確定へ遷移
        pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                e_gmn_prt_no.g_kon_tyosei_jsk, Nothing, Nothing, False)

        ' Opens the meal-count confirmation screen with the shared key; the grid is reloaded
        ' through uscSerch_Changed once the call returns.
        pro_clsCom.subShowNextForm(Me, "frmEditShs", pro_srtPrmkey, True, True, True, True)

        '一覧の再表示
        uscSerch_Changed()
    End Sub

    '-------------------------------------------------------------------------------
    '　処理概要：画像設定ボタンのクリック（選んだ画像は更新時に M_画像管理 へ登録）
    '　引数　　：sender このイベントを発生させた object 変数 
    '　　　　　：e      イベント データの格納元となる EventArgs オブジェクト 
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub btnPicSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPicSet.Click
        ' Sends the image kind "K", the date as yyyy/MM/dd and the current image to the image
        ' screen; pri_blnPicSetFirst is passed but never changed here.
        Try
            '添付ファイル連携用のパラメータ設定（種別、表示名、初回、現在の画像）
            pro_srtPrmkey.subSetPrmKey("K", uscDate.Prp_FromDate.ToString("yyyy/MM/dd"), pri_blnPicSetFirst, pri_img)
            '画面遷移
            pro_clsCom.subShowNextForm(Me, "frmPicSet", pro_srtPrmkey, False, True, True, True)
            '選ばれた画像と新しい画像IDを保持（画像なしはIDも空）
            If pro_srtPrmkey.selected = True Then
                ' A chosen image also sets the edit flag, so the discard-edits question covers it;
                ' when the returned image is Nothing the ID becomes an empty string, not a new ID.
                pri_img = pro_srtPrmkey.prm_ary_key(0)
                pri_ImgId = If(IsNothing(pri_img), "", pro_clsCom.fncGetImageId("K"))
                subOvrSetEditFlg(True)
            End If
        Catch ex As ThrowException
            ' Errors go to the same shared dialog as the other handlers.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim shdTe As New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                            MethodBase.GetCurrentMethod.Name)
            Call shdTe.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, _
                                     pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs whether or not the image screen succeeded.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　処理概要：編集モート終了イベント処理
    '　引数　　：prm_intRow      行
    '　　　　　：prm_intCol      列
    '　　　　　：prm_edit_value  編集値
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        ''編集されたフラグをセット--------------------------->>>>>
        Select Case prm_intCol
            ' Name, short name and seibun_more are text columns, and the leftover is typed on
            ' the dish row, which has no conversion. They skip both the blank-conversion
            ' clearing and the edit mark.
            Case e_col_no_new.name, e_col_no_new.simple_name, e_col_no_new.seibun_more, e_col_no.zan_ryo_no
                '数値入力以外編集除外

            Case Else
                '単位換算がクリアされていたら、食品重量もクリア：20111111
                If spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Trim.Length = 0 Then
                    ' With an empty unit conversion cell (spaces only count as empty), a value
                    ' typed into any other numeric column is erased, e.g. entering 50 on such a
                    ' row leaves the cell blank.
                    spdList.subSetText(prm_intRow, prm_intCol, "")
                Else
                    '編集されたフラグをセット--------------------------------->>>>>
                    Select Case prm_intCol
                        ' Only these ten nutrient columns mark the row; other numeric columns keep
                        ' their value but set no mark.
                        Case e_col_no.energy, e_col_no.p, e_col_no.kz, e_col_no.nensyou, e_col_no.ff, e_col_no.shokuen, e_col_no.ten, _
                             e_col_no.k, e_col_no.vc, e_col_no.siokari
                            ' The change mark is the tag "1" on the row's e_col_no.no cell, not on
                            ' the edited cell.
                            Call spdList.subSetTag(prm_intRow, CInt(e_col_no.no), "1")  'Tag変更フラグをセット
                    End Select

                    '編集されたフラグをセット<<<<<---------------------------------
                End If
        End Select
        '編集されたフラグをセット<<<<<<------------------------------

    End Sub

#End Region

End Class
