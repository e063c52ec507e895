' Maintains a fixed 50-row grid of holidays for one fiscal year, running from April 1 to March 31
' of the next calendar year, read from and written back to the M_休日 table. The date control
' uscDate picks the year. Its change handler limits the date columns to that year's range and
' reloads the grid through subOvrReadMain, while pro_blnSerchListFlg and pro_blnExecFlg let
' programmatic changes skip those handlers. subOvrRead places records on rows by 休日コード; when
' pri_ZennenFlg is set by the copy button, it loads the previous year with dates moved one year
' later. On save, fncOvrUpdErrChk validates each named row, and subOvrUpdate deletes the year's
' rows and re-inserts one per named grid line.
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
''' <summary>
''' マスタメンテナンス画面の休日設定
''' </summary>
''' <remarks></remarks>
Public Class frmBaseEditHoliday

#Region "列挙"
    ''' <summary>
    ''' Column indexes of spdList. The values 0 to 4 must match the order in which subOvrInitBefore
    ''' adds the columns. cnt_max_row is not a column but the fixed row count used to size the grid
    ''' in subOvrRead.
    ''' </summary>
    Protected Enum e_col_no As Integer
        key = 0                                 'ｷｰ項目
        code                                    'ｺｰﾄﾞ
        name                                    '休日名
        from_date                               '日付(開始)
        to_date                                 '日付(終了)

        ''' <summary>
        ''' The update and validation loops use the literal range 0 To 49, so changing this count
        ''' also means changing those loops.
        ''' </summary>
        cnt_max_row = 50
    End Enum

#End Region

#Region "変数"
    ''' <summary>
    ''' Handed to the base class as the screen title in the constructor, and used as the caption of
    ''' the unsaved-edit prompts.
    ''' </summary>
    Protected pri_strGmnNm As String = "休日設定" '画面名称
    ''' <summary>
    ''' Format string filled with a four-digit year. Both subOvrRead and subOvrUpdate use it, so the
    ''' read filter and the delete condition select the same year's rows; for 2024 it yields 休日年度 =
    ''' '2024'.
    ''' </summary>
    Protected pri_strWhere As String = "休日年度 = '{0}'" 'デフォルトのWhere条件
    Protected pri_dt_cmb As New DataTable 'コンボボックスのデータテーブル

    ''' <summary>
    ''' Set only by btnZennenCopy_Click around one read. While it is True, subOvrRead queries the
    ''' previous year and moves dates one year later. subOvrRead clears it when there is nothing to
    ''' copy or the user declines, and the button handler reads it back to decide whether copied
    ''' rows count as unsaved edits.
    ''' </summary>
    Protected pri_ZennenFlg As Boolean = False 'ボタンで前年複写かフラグ
#End Region

#Region "動作定数"
    ''' <summary>
    ''' Shown by fncOvrUpdErrChk when a named row lacks a start or an end date.
    ''' </summary>
    Protected Const strMesNoSetDate As String = "「日付」が入力されていません。"                       'エラーメッセージ
    ''' <summary>
    ''' Shown when the start date sorts after the end date.
    ''' </summary>
    Protected Const strMesReverseDate As String = "「日付(終了)」を「日付(開始)」より前の日付にはできません。"       'エラーメッセージ
    ''' <summary>
    ''' Shown when a start in January to March is paired with an end in April to December, so the
    ''' range runs from the later calendar year of the fiscal year back into the earlier one.
    ''' </summary>
    Protected Const strMesNextYearDate As String = "次年度の日付が設定されています。"                   'エラーメッセージ
    ''' <summary>
    ''' Shown when either date falls outside April 1 of the selected year through March 31 of the
    ''' next.
    ''' </summary>
    Protected Const strMesOutoftermDate As String = "指定された年度の期間外の日付が設定されています。"                   'エラーメッセージ
#End Region

#Region "コンストラクタ"
   
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '------------------------------------------------------------------------------
        ' 機能：コンストラクタ
        ' 引数：なし
        ' 戻値：なし
        ' 備考：主にコンポーネットの初期化必要項目（引数）がある場合はコーディング
        '------------------------------------------------------------------------------
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ' 画面タイトルを初期化
        Me.pro_strGmnNm = pri_strGmnNm
    End Sub
#End Region

#Region "コントロールイベント"

    ''' <summary>
    ''' ユーザーコントロールの値変更前イベント
    ''' </summary>
    ''' <param name="prm_Cancel">キャンセルフラグ</param>
    ''' <remarks></remarks>
    Private Sub uscSerch_BeforeChanged(ByRef prm_Cancel As Boolean) Handles uscDate.evtBeforeYmdChanged

        Try
            ' Skipped while data is loading or while uscDate_evtSelected sets the date itself, so
            ' only a user's change can lead to the prompt.
            If pro_blnExecFlg = False And pro_blnSerchListFlg = False Then
                '編集終了
                If Me.spdList.fncGetEditMode() = True Then
                    ' Focus moves to the grid before editing is ended, so a value still being
                    ' typed is committed first and can count as an edit in the check below.
                    Me.spdList.Focus()
                    Me.spdList.subSetCellEditing(False, True)
                End If

                If Me.pro_blnEditFlg = True Then
                    ' Answering No sets the ByRef prm_Cancel, handing the cancel back to uscDate
                    ' so the unsaved grid rows are not replaced by the reload a date change
                    ' brings.
                    If clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_change, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                        prm_Cancel = True
                    End If
                End If
            End If
        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Each event handler here restores the default cursor in Finally, whether or not an
            ' error was shown.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' ユーザーコントロールの値変更後イベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscSerch_Changed() Handles uscDate.evtYmdChanged

        Dim strFromDate As String 'Fromスペース
        Dim strToDate As String 'Toスペース

        Try

            If pro_blnExecFlg = False And pro_blnSerchListFlg = False Then

                '日付フロム限定
                strFromDate = uscDate.Prp_FromDate.ToString.Substring(0, 4) & "/04/01"
                ' The fiscal range runs from April 1 of the selected date's year to March 31 of
                ' the following year. Both years are taken from the first four characters of the
                ' date's default string; for a selected date of 2024/06/15 the range is 2024/04/01
                ' to 2025/03/31.
                strToDate = uscDate.Prp_FromDate.AddYears(1).ToString.Substring(0, 4) & "/03/31"
                ' Every row's start and end date cells get the same bounds, limiting the grid's
                ' date cells to the newly selected year.
                For xRow As Integer = 1 To spdList.Prp_RowCnt
                    '日付　フロム、トゥ
                    spdList.subSetDateMinMax(xRow - 1, e_col_no.from_date, strFromDate, strToDate)
                    spdList.subSetDateMinMax(xRow - 1, e_col_no.to_date, strFromDate, strToDate)
                Next
                ' Reloads the grid for the new year once the bounds are in place.
                subOvrReadMain(True)

                ' The grid's IME state is reset only when the grid had focus during the change.
                If Me.ActiveControl.Name = "spdList" Then
                    spdList.subResetImeMode()
                End If
            End If

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' ユーザーコントロールのボタン押下イベント
    ''' </summary>
    ''' <param name="fromTo">種別判定</param>
    ''' <param name="prmkey">キー情報をセットする</param>
    ''' <param name="prm_Cancel">キャンセルフラグ</param>
    ''' <remarks></remarks>
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey, ByRef prm_Cancel As Boolean) Handles uscDate.evtBtnClick

        Try
            '編集中の場合
            If Me.pro_blnEditFlg = True Then
                ' Same unsaved-edit prompt as before a date change. No cancels the button action
                ' through prm_Cancel and leaves the method at once.
                If clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_change, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                    prm_Cancel = True
                    Exit Sub
                End If
            End If

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' ユーザーコントロールの選択イベント
    ''' </summary>
    ''' <param name="fromTo">種別判定</param>
    ''' <param name="prmkey">キー情報をセットする</param>
    ''' <remarks></remarks>
    Private Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected

        Dim strFromDate As String '画面値

        Try

            ' Raising this flag makes uscSerch_BeforeChanged and uscSerch_Changed skip their work
            ' while the date is set below, so a selection from the list neither prompts nor
            ' reloads through them.
            pro_blnSerchListFlg = True

            '日付セット
            strFromDate = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(e_col_no.to_date), True)
            ' The date comes from the selected record's field at index e_col_no.to_date (4), is
            ' put into slash form by fncSetYmdSlash and is then converted by CDate. A value CDate
            ' cannot parse raises an error that the catch blocks report.
            uscDate.Prp_FromDate = CDate(strFromDate)

            pro_blnSerchListFlg = False

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Cleared again in Finally, so an exception while setting the date cannot leave the
            ' change handlers switched off.
            pro_blnSerchListFlg = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 前年複写ボタンのイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub btnZennenCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZennenCopy.Click

        Try
            ' Tells subOvrRead to read the previous year and move its dates forward.
            pri_ZennenFlg = True '前年複写を選択
            subOvrReadMain(True)
            ' If the read left the flag True, the grid now holds copied rows. subOvrRead clears
            ' pro_blnEditFlg after loading, so the flag is set again here to treat the copies as
            ' unsaved edits, then the copy flag is reset.
            If pri_ZennenFlg = True Then
                pro_blnEditFlg = True
                pri_ZennenFlg = False
            End If


        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            pro_blnSerchListFlg = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' グリッド(一覧)の編集モードが解除 (ユーザーコントロールのイベント)
    ''' </summary>
    ''' <param name="prm_intRow">行</param>
    ''' <param name="prm_intCol">列</param>
    ''' <param name="prm_edit_value">値</param>
    ''' <remarks></remarks>
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Dim strFromDate As String ' 日付開始システム

        Try

            ' Only the start date column is completed; edits to other columns pass through
            ' untouched.
            If prm_intCol = e_col_no.from_date Then
                If IsNothing(prm_edit_value) = False Then
                    ' A start date shorter than eight characters is taken as lacking a year and is
                    ' prefixed with the current calendar year, so typing 12/25 during 2024 gives
                    ' 2024/12/25. The prefix uses today's year, not the selected fiscal year.
                    If prm_edit_value.ToString.Trim.Length < 8 Then
                        strFromDate = Date.Today.ToString("yyyy") & "/"
                        prm_edit_value = strFromDate & prm_edit_value
                        spdList.subSetValue(prm_intRow, e_col_no.from_date, prm_edit_value)
                    End If
                End If

                ' An empty end date is filled with the start date, making a one-day holiday the
                ' default. An end date already entered is left alone.
                If IsNothing(spdList.fncGetValue(prm_intRow, e_col_no.to_date, True)) Then
                    spdList.subSetValue(prm_intRow, e_col_no.to_date, prm_edit_value)
                End If

            End If

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Dim pex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            pex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub
#End Region

#Region "オーバーライドメソッド"

    ''' <summary>
    ''' コントロールイベント追加時に使用(subOvrInitBefore,fncOvrInitの前)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrAddHandler()

        Try

            ' Typed changes and pasted changes both go to the same handler, subEditChanged.
            AddHandler spdList.evtChange, AddressOf subEditChanged
            AddHandler spdList.evtPasteChange, AddressOf subEditChanged

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>初期処理（オーバーライド・primキーの値の初期化等以外の処理に使う）</summary>
    Protected Overrides Sub subOvrInitBefore()
        Dim strToDate As String '最後の日時
        Dim strFromDate As String '最初の日時
        Dim strNendoMin As String 'スタート年度

        Try
            'ボタンイメージセット==============================================================================================
            Call pro_clsCom.subSetIconBtn(Me.btnZennenCopy, My.Resources.recycle, 3)

            ' Works out the fiscal year containing today from its year and month through
            ' fncNenToNendo, then starts uscDate at April 1 of that year. As a result, the year of
            ' Prp_FromDate is the fiscal year used by the read, update and check filters.
            strFromDate = Date.Today.ToString("yyyyMMdd")    '現在日付取得'年度 =======================================================================================================
            strNendoMin = pro_clsDate.fncNenToNendo(strFromDate.Substring(0, 4), CInt(strFromDate.Substring(4, 2)))
            uscDate.subSetInit(pro_srtPrmkey, strNendoMin & "0401")

            '日付の範囲を初期化
            strFromDate = String.Empty '最初の日時
            ' The date columns are created with empty bounds; per-row bounds are applied in
            ' uscSerch_Changed.
            strToDate = String.Empty '最後の日時

            'グリッド (一覧) 初期化
            spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, _
                                -1, -1, -1, -1, 20, True, True, True, Nothing, False, False, 2, True, False, True, True, False, 0, True, False, False, False, False)

            'グリッド情報 設定
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "休日コード", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")  'キー項目(0)
            ' Columns are added in e_col_no order: key, code, name, start date, end date.
            ' Inserting or reordering a call shifts every index used elsewhere in the form. Both
            ' numeric columns allow 0 to 99.
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｺｰﾄﾞ", 38, True, True, Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "休日コード", False, 0, False, Drawing.Color.Black, 0, 99, 0, False, 1D, "0")  'コード 
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "休日名", 176, False, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "休日名", False, 0, False, Nothing, 20, False, False, ImeMode.On)            '休日名
            spdList.subSetInfDate(-1, -1, clsEnum.e_spd_inf_act.column_add, "日付(開始)", 100, False, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "休日開始年月日", False, 0, False, Nothing, "", "yyyy/MM/dd", False, False, strFromDate, strToDate) '日付(開始)'from_date(3)
            spdList.subSetInfDate(-1, -1, clsEnum.e_spd_inf_act.column_add, "日付(終了)", 100, False, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "休日終了年月日", True, 0, False, Nothing, "", "yyyy/MM/dd", False, False, strFromDate, strToDate) '日付(終了)'to_date(4)

            '一覧再表示
            subOvrReadMain(True)
            '初期フォーカスの設定
            spdList.subSetActiveCell(0, e_col_no.name, clsEnum.e_focus_set.fcs_first)

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>ツールメニュークリック</summary>
    ''' <param name="toolkind">クリックされたメニューアイテム</param>
    ''' <param name="blnMsg">メッセージ表示実施フラグ</param>
    ''' <param name="strMenuId">メニューID.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrMenuSelect(ByVal toolkind As clsEnum.e_tool_menu_kind, ByVal blnMsg As Boolean, ByVal strMenuId As String)

        Try
            '編集終了
            If Me.spdList.fncGetEditMode() = True Then
                ' Leaves cell edit mode first, so the value being typed is in the grid before the
                ' base class acts on the menu command.
                Me.spdList.Focus()
                Me.spdList.subSetCellEditing(False, True)
            End If

            MyBase.subOvrMenuSelect(toolkind, blnMsg, strMenuId)
        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>一覧の再表示</summary>
    Protected Overrides Sub subOvrRead()

        Dim strWhereLin As String '抽出条件(行用)
        Dim strNendo As String '年度
        Dim dataNendo As New DateTime '年度(日付)
        Dim dta As DataTable

        Try

            strWhereLin = ""
            strNendo = ""
            dataNendo = Nothing

            ' The normal read filters on the selected year; copy mode uses the year minus one, so
            ' copying while 2024 is selected reads 休日年度 = '2023'.
            If Me.pri_ZennenFlg = False Then
                '前年複写がFALSE
                strWhereLin = String.Format(pri_strWhere, Me.uscDate.Prp_FromDate.ToString("yyyy")) 'グリッド（一覧）行抽出条件セット
            Else
                '前年複写がTRUE
                strWhereLin = String.Format(pri_strWhere, (Integer.Parse(Me.uscDate.Prp_FromDate.ToString("yyyy")) - 1).ToString) 'グリッド（一覧）行抽出条件セット
            End If
            '休日マスタのデータテーブルを取得する
            dta = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_holiday, "", strWhereLin, "", "", "")
            Try

                '前年複写時
                If Me.pri_ZennenFlg = True AndAlso dta.Rows.Count = 0 Then
                    ' With nothing to copy, the grid keeps its current rows. This exit skips the
                    ' clearing of pro_blnEditFlg at the end, and the Finally blocks still dispose
                    ' the table and end the loading state.
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "前年度の休日が登録されていません。", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                    Me.pri_ZennenFlg = False
                    Exit Sub
                End If
                '処理の確認を行う
                If Me.pri_ZennenFlg = True AndAlso clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "一覧に前年度の休日を複写します。" + Environment.NewLine + "よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                    ' Declining also leaves the grid as it was and clears the flag, so the button
                    ' handler does not mark edits.
                    Me.pri_ZennenFlg = False
                    Exit Sub
                End If

                'グリッド(一覧)の初期化
                spdList.subSetListDataInit(e_col_no.cnt_max_row, -1, 0, 0, 0)
                ' Marks the grid as loading for the whole fill; the outer Finally turns this off
                ' even on failure.
                spdList.subSetExecFlg(True) 'DB読込中
                Dim i As Integer '取得行
                Dim m_i As Integer '休日コード
                Dim strFromNendo As String '日付(開始)
                i = 0
                m_i = 0
                ' Walks the 50 grid rows while i walks the result rows, placing a record only on
                ' the row whose number equals its 休日コード. This relies on records arriving in
                ' ascending code order within 1 to 50. For example, codes 1 and 3 fill rows 1 and
                ' 3 and leave row 2 with only its code, and a record whose code is never reached
                ' holds back every record after it.
                For xRow As Integer = 1 To e_col_no.cnt_max_row
                    'シリアル№をセットする
                    spdList.subSetValue(xRow - 1, e_col_no.code, xRow.ToString)
                    If i < dta.Rows.Count Then
                        m_i = CInt(dta.Rows(i)("休日コード"))
                        If xRow = m_i Then
                            spdList.subSetValue(xRow - 1, e_col_no.name, dta.Rows(i)("休日名").ToString.Trim) '休日名
                            If Me.pri_ZennenFlg = False Then
                                '開始日のセット
                                strNendo = pro_clsDate.fncSetYmdSlash(dta.Rows(i)("休日開始年月日").ToString.Trim, True) '日付(開始)
                                strFromNendo = strNendo
                                '終了日の設定
                                strNendo = pro_clsDate.fncSetYmdSlash(dta.Rows(i)("休日終了年月日").ToString.Trim, True) '日付(終了)
                            Else
                                '開始日のセット
                                strNendo = pro_clsDate.fncSetYmdSlash(dta.Rows(i)("休日開始年月日").ToString.Trim, True) '日付(開始)

                                ' Copy mode moves both dates one calendar year later, so
                                ' 2023/05/03 becomes 2024/05/03. DateTime.AddYears turns February
                                ' 29 into February 28 when the target year has no leap day.
                                dataNendo = CDate(strNendo) '日付の型に変更して設定

                                '１年加算
                                strNendo = dataNendo.AddYears(+1).ToString("yyyy/MM/dd")
                                strFromNendo = strNendo

                                '終了日の設定
                                strNendo = pro_clsDate.fncSetYmdSlash(dta.Rows(i)("休日終了年月日").ToString.Trim, True) '日付(終了)
                                '日付の型に変更して設定
                                dataNendo = CDate(strNendo)
                                '１年加算
                                strNendo = dataNendo.AddYears(+1).ToString("yyyy/MM/dd")
                            End If
                            spdList.subSetValue(xRow - 1, e_col_no.from_date, strFromNendo) '日付(開始) 
                            spdList.subSetValue(xRow - 1, e_col_no.to_date, strNendo) '日付(終了) 
                            ' Moves to the next record only after a match.
                            i = i + 1
                            '-----------------------------------------------------
                        End If
                    End If
                Next

            Finally
                ' Disposed in its own Finally, so the table is released on the early copy-mode
                ' exits too.
                If Not (dta Is Nothing) Then dta.Dispose()
            End Try
            ' A fresh load counts as having no unsaved edits; btnZennenCopy_Click sets the flag
            ' again afterwards for copies.
            pro_blnEditFlg = False

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdList.subSetExecFlg(False) '※この後エラーチェックが入る為、Finally部を使用する
        End Try

    End Sub

    ''' <summary>の更新クエリー</summary>
    Protected Overrides Sub subOvrUpdate()

        Dim maxcnt As Integer = -1 '更新クエリ 数
        Dim strUpdQuery(-1) As String '更新クエリ

        Dim strSysYear As String 'システム年度
        Dim strWhere As String '削除条件

        Dim strFromDate As String '開始年月日
        Dim strToDate As String '終了年月日
        Dim strNengetsu As String '年月日

        Dim name_value As Object '休日名
        Dim from_date_value As Object
        Dim to_date_value As Object

        Dim strDate() As String

        Try
            '年度の削除条件を作成
            strSysYear = Me.uscDate.Prp_FromDate.ToString("yyyy")
            ' The year string from uscDate drives both the delete condition and the 休日年度 value of
            ' each insert, so a save replaces exactly the rows the normal read shows.
            strWhere = String.Format(pri_strWhere, strSysYear)
            '現在年年の該当データを物理削除 =============================================================================================================
            Dim strUpddt As String = pro_clsDb.fncGetUpdTime()

            'delete文を取得する
            strFromDate = ""
            strToDate = ""
            strNengetsu = ""
            name_value = Nothing
            from_date_value = Nothing
            to_date_value = Nothing
            maxcnt += 1
            ReDim Preserve strUpdQuery(maxcnt)
            ' The delete is the first statement of the batch. All of the year's old rows are
            ' removed before the grid rows are inserted, so a row whose name was cleared in the
            ' grid disappears from the table.
            strUpdQuery(maxcnt) = "DELETE FROM M_休日 WHERE " & strWhere

            ' Rows 0 To 49 match cnt_max_row, and a row is saved only when its name value is
            ' non-empty. Dates are converted here without checks of their own; the range and order
            ' rules live in fncOvrUpdErrChk.
            For i As Integer = 0 To 49
                name_value = spdList.fncGetValue(i, e_col_no.name, True)
                from_date_value = spdList.fncGetValue(i, e_col_no.from_date, True)
                to_date_value = spdList.fncGetValue(i, e_col_no.to_date, True)
                '休日名が Nothing でなく、且つ空白でない
                If IsNothing(name_value) = False Then
                    If name_value.ToString <> "" Then
                        'データを追加する
                        maxcnt += 1
                        ReDim Preserve strUpdQuery(maxcnt)

                        ' Formats the start date as yyyy/MM/dd, splits on the slash and pads month
                        ' and day to two digits, then joins the parts into yyyyMMdd, so parts
                        ' 2024, 5 and 3 become 20240503.
                        strDate = CDate(from_date_value).ToString("yyyy/MM/dd").Split("/"c)
                        For xx As Integer = 1 To strDate.Length - 1
                            If strDate(xx).Length <> 2 Then
                                strDate(xx) = "0" & strDate(xx)
                            End If
                        Next
                        strFromDate = strDate(1) & strDate(2)
                        strNengetsu = strDate(0)
                        strFromDate = strNengetsu & strFromDate

                        ' A missing or empty end date is stored as the start date.
                        If IsNothing(to_date_value) = True OrElse to_date_value.ToString = "" Then
                            strToDate = CDate(from_date_value).ToString("yyyy/MM/dd")
                        Else
                            strToDate = CDate(to_date_value).ToString("yyyy/MM/dd")
                        End If

                        strDate = strToDate.Split("/"c)
                        For xx As Integer = 1 To strDate.Length - 1
                            If strDate(xx).Length <> 2 Then
                                strDate(xx) = "0" & strDate(xx)
                            End If
                        Next
                        strToDate = strDate(1) & strDate(2)
                        strNengetsu = strDate(0)
                        strToDate = strNengetsu & strToDate

                        strUpdQuery(maxcnt) = "INSERT INTO  M_休日 "
                        strUpdQuery(maxcnt) &= "( 休日年度"
                        strUpdQuery(maxcnt) &= ", 休日コード"
                        strUpdQuery(maxcnt) &= ", 休日開始年月日"
                        strUpdQuery(maxcnt) &= ", 休日終了年月日"
                        strUpdQuery(maxcnt) &= ", 休日名"
                        strUpdQuery(maxcnt) &= ", 更新ユーザー名"
                        strUpdQuery(maxcnt) &= ", 更新日付) " & Environment.NewLine
                        ' The placeholders are: 0 the year; 1 the code, which is the row index
                        ' plus one so row 0 saves as code 1; 2 and 3 the yyyyMMdd dates; 4 the
                        ' name; 5 the user name; 6 the update time, read once before the loop so
                        ' every row shares it.
                        strUpdQuery(maxcnt) &= "SELECT '{0}', {1}, '{2}', '{3}', '{4}', '{5}', '{6}'" & Environment.NewLine
                        ' The name and the user name pass through fncStzSql before being placed
                        ' inside quotes. The name is taken from the cell's text rather than its
                        ' value.
                        strUpdQuery(maxcnt) = String.Format(strUpdQuery(maxcnt), strSysYear, i + 1, strFromDate, strToDate, pro_clsDb.fncStzSql(spdList.fncGetText(i, e_col_no.name, True)), pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strUpddt)
                    End If
                End If
            Next

            'データベース更新 ===========================================================================================================================
            pro_clsDb.fncDbExec(strUpdQuery, "", Nothing, 1, 10)

            '一覧の再表示
            subOvrReadMain(True)

        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch except As Exception
            Throw New clsShard.ThrowException(except.Message, except, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>更新時の入力エラーチェック</summary>
    ''' <returns>エラーデータがある場合False.エラーがない場合Trueを戻します.</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrUpdErrChk() As Boolean

        Dim name_value As Object '休日名
        Dim from_date_value As Object
        Dim to_date_value As Object

        Dim strFromDate As String '開始年月日
        Dim strToDate As String '終了年月日
        Dim strNengetsu As String '年月日
        Dim strDate() As String '開始日付
        Dim strDateTo() As String '終了日付
        Dim strEndNyi As String '期限
        Dim strEnyi As String '特定年度の日付


        ' The selected fiscal year, the same one subOvrUpdate writes.
        Dim strSysYear As String = Me.uscDate.Prp_FromDate.ToString("yyyy") 'タイトルを表す為のシステム年度
        strFromDate = ""
        strToDate = ""
        strNengetsu = ""
        name_value = Nothing
        from_date_value = Nothing
        to_date_value = Nothing

        fncOvrUpdErrChk = True

        '期限 年月日フロム
        strEndNyi = Me.uscDate.Prp_FromDate.ToString("yyyy") & "0401"
        ' Inclusive yyyyMMdd bounds of the fiscal year, compared as strings. Because both sides
        ' are eight digits, string order equals date order; for 2024 the bounds are 20240401 and
        ' 20250331.
        strEnyi = Me.uscDate.Prp_FromDate.AddYears(1).ToString("yyyy") & "0331"

        '一覧の日付チェック
        For i As Integer = 0 To 49
            name_value = spdList.fncGetValue(i, e_col_no.name, True)
            from_date_value = spdList.fncGetValue(i, e_col_no.from_date, True)
            to_date_value = spdList.fncGetValue(i, e_col_no.to_date, True)
            '名前が　Nothing でなく、且つ空白でない
            If IsNothing(name_value) = False Then
                If name_value.ToString <> "" Then
                    ' Rows without a name are skipped entirely. The first failing row shows its
                    ' message, moves focus to the offending cell and ends the check with False.
                    If IsNothing(from_date_value) = True Then
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesNoSetDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.from_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    End If
                    If IsNothing(to_date_value) = True Then
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesNoSetDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.to_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    End If
                    ' Same yyyyMMdd conversion as subOvrUpdate. The month parts stay in strDate(1)
                    ' and strDateTo(1) for the month test below.
                    strDate = CDate(from_date_value).ToString("yyyy/MM/dd").Split("/"c)
                    For xx As Integer = 1 To strDate.Length - 1
                        If strDate(xx).Length <> 2 Then
                            strDate(xx) = "0" & strDate(xx)
                        End If
                    Next
                    strFromDate = strDate(1) & strDate(2)
                    strNengetsu = strDate(0)
                    strFromDate = strNengetsu & strFromDate
                    If IsNothing(to_date_value) = True OrElse to_date_value.ToString = "" Then
                        strToDate = CDate(from_date_value).ToString("yyyy/MM/dd")
                    Else
                        strToDate = CDate(to_date_value).ToString("yyyy/MM/dd")
                    End If
                    strDateTo = strToDate.Split("/"c)
                    For xx As Integer = 1 To strDateTo.Length - 1
                        If strDateTo(xx).Length <> 2 Then
                            strDateTo(xx) = "0" & strDateTo(xx)
                        End If
                    Next
                    strToDate = strDateTo(1) & strDateTo(2)
                    strNengetsu = strDateTo(0)
                    strToDate = strNengetsu & strToDate

                    '期限エラー
                    If (strEndNyi <= strFromDate AndAlso strEnyi >= strFromDate) = False Then
                        ' The start date is tested first, then the end date. With 2024 selected, a
                        ' start of 20250401 lands here and focus goes to the start cell.
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesOutoftermDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.from_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    ElseIf (strEndNyi <= strToDate AndAlso strEnyi >= strToDate) = False Then
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesOutoftermDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.to_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    End If

                    ' Catches a range that starts in January to March and ends in April to
                    ' December. Once both dates lie inside the fiscal year, this means the end is
                    ' in the earlier calendar year: for 2024, 2025/01/10 to 2024/12/30 gets the
                    ' next-year message before the reversal test can see it.
                    If CInt(strDate(1)) < 4 And CInt(strDateTo(1)) > 3 Then
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesNextYearDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.to_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    End If
                    ' Any other reversed pair is caught by comparing the eight-digit strings, as
                    ' with a start of 20240510 and an end of 20240505.
                    If strFromDate > strToDate Then
                        clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMesReverseDate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                        spdList.subSetActiveCell(i, e_col_no.to_date, clsEnum.e_focus_set.fcs_next)
                        Return False
                    End If
                End If
            End If
        Next

        '正常時にTrueへ
        Return True

    End Function

    ''' <summary>グリッド編集モード解除 (オーバーライド用)</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrListEditModeOff()

        Try
            ' The override only leaves cell edit mode, with the same arguments used before menu
            ' handling and date changes.
            spdList.subSetCellEditing(False, True)
        Catch ex As clsShard.ThrowException
            '例外を処理／ログ出力／メッセージボックス表示
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外を処理／ログ出力／メッセージボックス表示
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub
#End Region

End Class
