' Binds the menu-edit form's main grid, unit list grid, total grid and nutrient control to the
' subEvt* handling methods of this partial class, and holds the row, column and mode settings
' those methods share. The constructor stores the mode and derives pro_koduke_all, then looks up
' pro_koduke_base through subSetParamKey, attaches the controls and calls subUpdEiyokaMain before
' the caller's row and column counts are stored. Most grid and callback handlers wrap their
' subEvt* call in the same two-level Try/Catch, which shows an error dialog titled with the owner
' form's caption instead of letting the exception reach the control. Several grid events
' (scrolling, key release, column resize, validation) hide the unit list spdTani. The
' constructor's order of steps matters, because later steps read fields set by earlier ones.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Partial Public Class clsKonEdit

    ''' <summary>
    ''' Form used as the caption source for every error dialog and whose cursor is reset after click
    ''' and callback handling.
    ''' </summary>
    Protected pro_owner_form As System.Windows.Forms.Form
    ''' <summary>
    ''' Created with the instance, so it is available before the constructor body runs.
    ''' </summary>
    Protected pro_clsCom As New clsCommon '//ComCalDll.clsCommonを生成
    ''' <summary>
    ''' Database helper created at field initialization; subSetParamKey uses it during construction.
    ''' </summary>
    Protected pro_clsDb As New clsDbMain
    ''' <summary>
    ''' Assigned only by subSetParamKey.
    ''' </summary>
    Protected pro_srtPrmkey As clsShard.srtPrmKey
    ''' <summary>
    ''' Dynamic array with no bounds until something ReDims or assigns it.
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka

    '//2020/05/29 クラス内変数化
    Protected WithEvents spdList As uscComList
    ''' <summary>
    ''' WithEvents fields: the Handles clauses below only receive events once the constructor has
    ''' assigned a control to each field.
    ''' </summary>
    Protected WithEvents spdTani As uscComList
    Protected WithEvents spdListTotal As uscComList
    Protected WithEvents pro_uscEiyokaMain As uscEiyokaMain

    ''' <summary>
    ''' Display labels passed in by the caller; the last three are optional parameters and may be
    ''' Nothing.
    ''' </summary>
    Protected lblTtlHitori_g As lblLabel
    Protected lblHitoriTanka As lblLabel
    Protected lblTtlPlice As lblLabel
    Protected lblTtlPliceTax As lblLabel
    Protected e_col_no As New cls_col_no

    '（本体用　200→0）
    Protected pro_kon_edit_mode As clsEnum.e_kon_edit_mode     '//モード
    ''' <summary>
    ''' Decimal literal with 12 integer digits and 2 decimal places.
    ''' </summary>
    Protected Const pro_conDisp_Max = 999999999999.99D         '//一人一食単価の最大桁数
    ''' <summary>
    ''' True only for the genan and ryo edit modes; subSetParamKey reads it to decide whether to
    ''' filter by facility.
    ''' </summary>
    Protected pro_koduke_all As Boolean = False
    ''' <summary>
    ''' VB upper bound 5, so this array has six elements, indices 0 to 5.
    ''' </summary>
    Protected pro_main_eiyoka(5) As clsShard.srtEiyoka

    Protected pro_out_eiyoka() As Integer

    Protected pro_DefRowCnt As Integer = 0
    Protected pro_TtlRowNo As Integer = 0               '//合計行が追加されている行
    Protected pro_EiyokaCnt As Integer = 0              '//栄養価マスタ参照時の栄養価の行数
    ''' <summary>
    ''' Default of 5 is replaced by prm_tani_cnt in the constructor.
    ''' </summary>
    Protected pro_TaniCnt As Integer = 5                '//単位数

    Protected pro_HitoribunColCnt As Integer = 0        '//一人分の1回当りの列数（単位数+1　（推奨量)）
    Protected pro_UseColCnt As Integer = 0              '//使用量の合計列数

    Protected pro_EiyoSelectSql As String = ""
    Protected pro_koduke_base As Integer = 0            '//個付番号
    ''' <summary>
    ''' Late-bound object (Option Strict Off); spdList_Validating calls Close on it if set, then
    ''' clears it.
    ''' </summary>
    Protected pro_list As Object = Nothing

    ''' <summary>
    ''' Stays True unless the constructor receives prm_blnUseRyoCalc = False.
    ''' </summary>
    Protected pro_blnUseRyoCalc As Boolean = True

    ''' <summary>
    ''' Instance fields initialize in declaration order, so this bound uses the default pro_TaniCnt
    ''' of 5, giving indices 0 to 4; the constructor does not resize this array or the next when it
    ''' changes pro_TaniCnt.
    ''' </summary>
    Protected pro_intHitoriColStart(pro_TaniCnt - 1) As Integer '//食種別の一人分の1回あたりの列頭
    Protected pro_intUseColStart(pro_TaniCnt - 1) As Integer    '//食種別の使用量の列頭
    Protected pro_intCalcUseColNo As Integer                    '//使用量計算対象の列NO
    ''' <summary>
    ''' Public flag; nothing in this file reads or writes it.
    ''' </summary>
    Public pub_blnEditFlg As Boolean = False

    '************************************************************
    '*　機能：ｺﾝｽﾄﾗｸﾀ
    '*　戻値：
    '*　備考：
    '************************************************************
    Public Sub New(ByRef prm_owner_form As System.Windows.Forms.Form,
                   ByRef prm_spdMain As uscComList,
                   ByRef prm_spdTani As uscComList,
                   ByRef prm_spdTtl As uscComList,
                   ByRef prm_uscEiyokaMain As uscEiyokaMain, '複写マスター栄養価検索用 2020/05/18
                   ByRef prm_key As clsShard.srtPrmKey,
                   ByVal prm_kon_edit_mode As clsEnum.e_kon_edit_mode,
                   ByVal prm_def_row_cnt As Integer,
                   ByVal prm_tani_cnt As Integer,
                   ByVal prm_hitori_col_cnt As Integer,
                   ByVal prm_use_col_cnt As Integer,
                   ByVal prm_lblHitori_g As lblLabel,
                   Optional ByRef prm_lblHitoriTanka As lblLabel = Nothing,
                   Optional ByRef prm_lblTtlPlice As lblLabel = Nothing,
                   Optional ByRef prm_lblTtlPliceTax As lblLabel = Nothing,
                   Optional prm_blnUseRyoCalc As Boolean = True)

        '------------------------------------------------------------------------------
        'パラメ−タの保管
        'prm_owner_form  :オーナーフォーム
        'prm_key         : 処理に必要なキー
        'prm_kon_edit_mode : 献立編集モード
        '★補足
        '　個付献立作成でない場合の個付マスターを全対象とするのか選択した施設に対してのかを処理
        '　するためフラグを使いまわす
        '------------------------------------------------------------------------------

        pro_owner_form = prm_owner_form
        ' The mode must be stored before pro_koduke_all is derived, and pro_koduke_all before
        ' subSetParamKey, which builds its query filter from it.
        pro_kon_edit_mode = prm_kon_edit_mode

        ' Or evaluates both enum comparisons; the result is True for genan or ryo and False for
        ' every other mode.
        pro_koduke_all = If(pro_kon_edit_mode = clsEnum.e_kon_edit_mode.genan Or pro_kon_edit_mode = clsEnum.e_kon_edit_mode.ryo, True, False)

        ' subSetParamKey is Overridable; an override called here runs from the base constructor,
        ' before a derived class's own field initializers and constructor body.
        subSetParamKey(prm_key)

        ' The grids are attached only after the key lookup, so no grid event can reach a handler
        ' during subSetParamKey.
        spdList = prm_spdMain
        spdTani = prm_spdTani
        spdListTotal = prm_spdTtl
        pro_uscEiyokaMain = prm_uscEiyokaMain '複写マスタ時に使用 2020/05/18

        ' Runs while pro_DefRowCnt, pro_HitoribunColCnt and pro_UseColCnt are still 0 and
        ' pro_TaniCnt is still 5, because those fields are assigned below.
        subUpdEiyokaMain()

        pro_DefRowCnt = prm_def_row_cnt
        pro_TaniCnt = prm_tani_cnt
        pro_HitoribunColCnt = prm_hitori_col_cnt
        pro_UseColCnt = prm_use_col_cnt
        ' Only switches the flag off; passing True leaves the default True unchanged.
        If prm_blnUseRyoCalc = False Then
            pro_blnUseRyoCalc = False
        End If

        ' Stored as received, so lblHitoriTanka, lblTtlPlice and lblTtlPliceTax are Nothing when
        ' the caller omits them.
        lblTtlHitori_g = prm_lblHitori_g
        lblHitoriTanka = prm_lblHitoriTanka
        lblTtlPlice = prm_lblTtlPlice
        lblTtlPliceTax = prm_lblTtlPliceTax
    End Sub

    '************************************************************
    '*　機能：セルクリック時イベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Protected Sub spdList_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        ' Every exception is handled here. A clsShard.ThrowException is shown with its own
        ' recorded class and method names, and any other exception is wrapped first.
        Try
            subEvtCellClick(prm_intRow, prm_intCol, prm_cancel)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            ' GetCurrentMethod here reports this handler (spdList_evtCellClick), not the subEvt
            ' method where the error arose.
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Finally
            ' Restores the cursor whether the click handling succeeded or failed.
            pro_owner_form.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Same handling pattern as the left-click handler, but Private, so a derived class cannot call
    ''' or shadow it by name.
    ''' </summary>
    Private Sub spdList_evtCellRightClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtCellRightClick
        Try
            subEvtRightCellClick(prm_intRow, prm_intCol)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Finally
            ' Cursor is reset on both success and failure.
            pro_owner_form.Cursor = Cursors.Default
        End Try
    End Sub

    '************************************************************
    '*　機能：ボタンクリック時イベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Protected Sub spdList_ButtonClicked(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        ' Passes the button kind and on/off state through unchanged.
        Try
            subEvtButtonClicked(prm_intRow, prm_intCol, prm_btn_kind, prm_on)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Finally
            ' Instead of resetting the cursor, this Finally clears the grid's exec flag on every
            ' path. spdList_evtEditModeOff skips its processing while fncGetExecFlg returns True.
            spdList.subSetExecFlg(False)

        End Try
    End Sub

    '************************************************************
    '*　機能：編集モード開始時イベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Protected Sub spdList_evtEditModeStarting(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtEditModeStarting
        ' No Finally block, so the cursor is left as the handling set it.
        Try
            subEvtEditModeStarting(prm_intRow, prm_intCol)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        End Try
    End Sub

    '************************************************************
    '*　機能：編集モード解除時イベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Protected Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Try
            ' Edit-end processing is skipped entirely while the grid's exec flag is set.
            If spdList.fncGetExecFlg = False Then
                ' The fourth argument is always an empty string from this handler.
                subEvtEditModeOff(prm_intRow, prm_intCol, prm_edit_value, "")
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")
        End Try
    End Sub

    '************************************************************
    '*　機能：ペーストイベント
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Sub spdList_evtPasteChange(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtPasteChange
        '//ロックされていなければ主処理を行います
        If spdList.fncGetCellLock(prm_intRow, prm_intCol) = False Then
            '//入力時処理
            subEvtEditModeStarting(prm_intRow, prm_intCol)
            '//値設定
            spdList.subSetValue(prm_intRow, prm_intCol, prm_edit_value)
            '//主処理(入力変更時)
            subEvtEditModeOff(prm_intRow, prm_intCol, spdList.fncGetValue(prm_intRow, prm_intCol, True), "")

        End If
    End Sub

    '************************************************************
    '*　機能：単位リスト_セルクリック時イベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Protected Sub spdTani_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdTani.evtCellClick
        ' The prm_cancel flag is not passed on, so clicks in the unit list cannot be cancelled by
        ' subEvtTaniListCellClick.
        Try
            subEvtTaniListCellClick(prm_intRow, prm_intCol)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")
        End Try
    End Sub

    '************************************************************
    '*　機能：合計リスト_Left変更時イベント
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Overridable Sub spdListTotal_LeftChange(ByVal prm_intCol As Integer) Handles spdListTotal.evtLeftChange
        ' Overridable, so a derived class can replace the total-list scroll handling along with
        ' its error handling.
        Try
            subEvtTtlListLeftChange(prm_intCol)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")
        End Try
    End Sub

    '************************************************************
    '*　機能：スプレッドのレフトボーダの移動をスプレッドに通知 基本一覧
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Sub spdList_LeftChange(ByVal prm_intCol As Integer) Handles spdList.evtLeftChange
        ' After the main list scrolls horizontally, the unit list is hidden.
        Try
            subEvtListLeftChange(prm_intCol)

            ' The unit list is hidden only after subEvtListLeftChange returns without an
            ' exception.
            If spdTani.Visible = True Then
                spdTani.Visible = False
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")
        End Try
    End Sub

    '************************************************************
    '*　機能：カレンダーからのコールバック関数　日付
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Sub dgtCallBack(ByVal prmCallBack As clsEnum.e_callback, ByVal strSelectedDate As String, ByVal strEtc As String)
        ' Invoked by the calendar with the callback kind, the selected date string and an extra
        ' string, all forwarded unchanged.
        Try
            subEvtDgtCallBack(prmCallBack, strSelectedDate, strEtc)

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Finally
            ' Cursor is reset after every calendar callback, including failed ones.
            pro_owner_form.Cursor = Cursors.Default

        End Try
    End Sub

    '************************************************************
    '*　機能：単位リストのフォーカス喪失時
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Sub spdTani_evtLostFocus() Handles spdTani.evtLostFocus
        ' Delegates focus loss of the unit list to subEvtTaniListLostFocus under the same error
        ' handling.
        Try
            subEvtTaniListLostFocus()

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        End Try
    End Sub

    '************************************************************
    '*　機能：バリデートイベント
    '*　戻値：なし
    '*　備考：
    '************************************************************
    Protected Sub spdList_Validating(ByRef prm_cancel As Boolean) Handles spdList.evtValidating

        Try

            ' pro_list is typed Object, so Close is resolved at run time; setting it to Nothing
            ' afterwards prevents a second Close on the next validation.
            If Not (IsNothing(pro_list)) Then
                Call pro_list.Close()
                pro_list = Nothing
            End If

            ' OrElse checks for Nothing before the name is read. The unit list stays visible only
            ' when focus has moved to a control named exactly "spdTani".
            If pro_owner_form.ActiveControl Is Nothing OrElse pro_owner_form.ActiveControl.Name <> "spdTani" Then
                spdTani.Visible = False
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName,
                             ex.strMethodName,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")

        Catch ex As Exception
            Dim ue As New clsShard.ThrowException(ex.Message,
                                                  ex,
                                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                  "")
            ue.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                             System.Reflection.MethodBase.GetCurrentMethod().Name,
                             pro_owner_form.Text,
                             ex.Message,
                             MessageBoxIcon.Error,
                             "なし")
        End Try

    End Sub

    '************************************************************
    '*　機能：セルリーブイベント
    '*　戻値：
    '*　備考：
    '************************************************************
    Private Sub spdList_evtLeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtLeaveCell

        ' No Try/Catch here, so exceptions reach the grid that raised the event. The new row, new
        ' column and cancel arguments are ByRef, so values set by subEvtLeaveCell are returned to
        ' the grid.
        subEvtLeaveCell(prm_intRow, prm_intCol, prm_intNewRow, prm_intNewCol, prm_cancel)

    End Sub

    ''' <summary>
    ''' Any key release in the main list hides the unit list, whatever the key.
    ''' </summary>
    Private Sub spdList_evtKeyUp1(ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyUp
        spdTani.Visible = False
    End Sub

    ''' <summary>
    ''' Vertical scrolling of the main list hides the unit list.
    ''' </summary>
    Private Sub spdList_evtTopChange(ByVal prm_intRow As Integer) Handles spdList.evtTopChange
        If spdTani.Visible = True Then
            spdTani.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A column width change in the main list hides the unit list.
    ''' </summary>
    Private Sub spdList_evtColumnWidthChanged(ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles spdList.evtColumnWidthChanged
        If spdTani.Visible = True Then
            spdTani.Visible = False
        End If
    End Sub

    '************************************************************
    '*　機能：キーパラメータの設定
    '*　戻値：
    '*　備考：
    '************************************************************
    Public Overridable Sub subSetParamKey(ByRef prm_key As clsShard.srtPrmKey)

        ' The key is stored before the lookup and kept even if the query below throws.
        pro_srtPrmkey = prm_key

        '//占有状態の取得に気つける
        Dim strWrk As String = If(pro_koduke_all, "", "施設番号=" + prm_key.sisetu)

        ' The third argument is empty when pro_koduke_all is True; otherwise it is "施設番号="
        ' followed by the key's sisetu, for example "施設番号=12" when sisetu is 12.
        Dim prm_tbl As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, "", strWrk, "", "", "", clsEnum.e_db_kind.main)

        Try
            ' Only the first returned row is used. With no rows, pro_koduke_base keeps its current
            ' value, which is 0 on the first call. CInt throws if the column holds DBNull.
            If prm_tbl.Rows.Count > 0 Then
                pro_koduke_base = CInt(prm_tbl.Rows(0).Item("個付番号"))
            End If
        Finally
            ' The table is disposed in Finally on every path. If fncGetTblData returned Nothing,
            ' reading Rows above throws first, and this check prevents a second exception here.
            If Not prm_tbl Is Nothing Then
                prm_tbl.Dispose()
            End If
        End Try

    End Sub

End Class
