''' <summary>
''' Base form for list-selection screens built on the spdList grid. A click on a data row reads that
''' row's text, splits it on tabs into pro_srtPrmkey.select_inf, sets selected to True and closes
''' the form. A click on the header row calls the subOvrSortMain hook, then scrolls back to the
''' first row. Loading disables the form and runs the subOvrInitSet and subOvrRead hooks in that
''' order. subSort is a sorting helper a derived form can call from subOvrSortMain: it gets keys
''' from subOvrSetSortKey and keeps the direction used in pro_sort_asc, so repeated calls alternate.
''' </summary>
Public Class frmBaseListSelOrg
    Inherits frmBaseOrg

    '部品
    '保護
    '選択データ
    Protected pro_strSelectKey() As String
    '一覧の行選択変わったときにフォーカス
    Protected pro_evtMouseMoveFocus As Boolean = True

    Protected pro_clsDb As New clsDbMain    'DB
    Protected pro_clsCom As New clsCommon   'commonクラス
    Protected pro_clsDate As New clsDate    'dateクラス

    '一覧の表示件数
    Protected pro_intDispRowCnt As Integer = 0

    ''並び換え
    Protected pro_sort_asc As Boolean = False

    ''************************************************************************************************
    ''機能　：イベント処理.一覧マウスがのったとき

    Private Sub spdList_evtMouseMove(ByVal prm_intRow As Integer) Handles spdList.evtMouseMove
        ' Setting pro_evtMouseMoveFocus to False stops hovering over the list from taking keyboard
        ' focus away from another control.
        If pro_evtMouseMoveFocus = True Then
            spdList.Focus()
        End If
    End Sub

    ''************************************************************************************************
    ''機能　：イベント処理.一覧ダブルクリック
    Private Sub spdList_evtCellDoubleClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellDoubleClick
        ' A negative row is the header area; setting prm_cancel makes the grid ignore the
        ' double-click there, while data rows are left alone because a single click on them
        ' already selects and closes.
        If prm_intRow < 0 Then
            prm_cancel = True
            Return
        End If

    End Sub

    ''************************************************************************************************
    ''機能　：イベント処理.一覧クリック
    Private Sub spdList_CellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        ' Records whether this handler switched the grid's exec flag on, so Finally only switches
        ' it off when it was set here.
        Dim execFlg As Boolean = False  '実行中フラグ

        Try
            ' Row -1 is the column header and only sorts when the list has rows, so a header click
            ' on an empty list does nothing; afterwards the view is reset to the top with the
            ' first row fully selected.
            If spdList.Prp_RowCnt > 0 And prm_intRow = -1 Then
                execFlg = True
                ' The exec flag stays on for the whole sort and is cleared in Finally even if
                ' sorting throws.
                spdList.subSetExecFlg(True)

                subOvrSortMain(prm_intCol)
                spdList.subSetTopRow(0)
                spdList.subSetActiveRow(0)
                ' Selects from row 0, column 0, spanning 1 row and Prp_ColCnt columns, which is
                ' the entire first row.
                spdList.subSetSelection(0, 0, 1, spdList.Prp_ColCnt)
            ElseIf prm_intRow >= 0 Then
                ' Any data row goes straight to selection, which ends by closing the form.
                subOvrListSelMain(prm_intRow)
            End If

        Catch ex As clsShard.ThrowException
            ' As the outermost event handler, errors are shown to the user here instead of being
            ' rethrown, reusing the class and method name stored in the exception.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            ' Any other exception is wrapped with this handler's class and method so the same
            ' display routine can show it.
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            exThrow.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            If execFlg = True Then
                spdList.subSetExecFlg(False)
            End If
            ' The cursor is reset in every case because subSort may have left a wait cursor.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub


#Region "初期化処理"

    ''****************************************************************************************************************************************
    ''機能     :初期処理 一番始めに読まれる処理.パラメータの初期化
    ''****************************************************************************************************************************************
    Protected Overrides Sub subOvrInitFirstMain()
        Try
            ' Clears any selection left in pro_srtPrmkey before the form starts, so a stale True
            ' cannot be mistaken for a new choice.
            pro_srtPrmkey.selected = False
        Catch ex As clsShard.ThrowException     '継承元で発生したエラーをキャッチしスロー
            ' Adds this class and method to the exception via subAddKeiro, then rethrows it
            ' unchanged for the caller to display.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        End Try

    End Sub

    ''****************************************************************************************************************************************
    ''機能     :初期表示処理 一番初めに発生するイベント ロード時処理 FORMLOAD
    ''****************************************************************************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        ' The form is disabled while the hooks run so the list cannot be clicked mid-load; Finally
        ' re-enables it whether loading succeeded or threw.
        Try

            '入力不能
            Me.Enabled = False

            ' Screen setup runs before reading so data is loaded into an initialised screen; both
            ' hooks are empty here and filled in by derived forms.
            subOvrInitSet()     '画面初期化処理
            subOvrRead()        '読込

        Catch ex As clsShard.ThrowException     '継承元で発生したエラーをキャッチしスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        Finally
            '入力可
            Me.Enabled = True
        End Try


    End Sub

    ''****************************************************************************************************************************************
    ''機能     :画面初期化処理
    ''****************************************************************************************************************************************
    Protected Overridable Sub subOvrInitSet()
    End Sub

    ''****************************************************************************************************************************************
    ''機能     :初期表示処理  パラメータデータ読み込み処理
    ''****************************************************************************************************************************************
    Protected Overridable Sub subOvrRead()
    End Sub

#End Region

#Region "画面操作処理"

    ''****************************************************************************************************************************************
    ''機能     :選択された行
    ''作成情報 :2012/09/07
    ''****************************************************************************************************************************************
    Protected Overridable Sub subOvrListSelMain(ByVal prm_intRow As Integer)

        '選択行のデータを取得する
        Dim dataList As String = spdList.fncGetText(prm_intRow, 0, True)

        '次の処理へのパラメータ
        pro_srtPrmkey.select_inf = Split(dataList, vbTab)
        ' Splitting on tab characters gives one element per field, so row text containing two tabs
        ' yields three elements in select_inf; selected True marks that the key now holds a
        ' choice.
        pro_srtPrmkey.selected = True

        '選択時処理（クリックの時点ではまだ前の行がアクティブなので、選択行をアクティブ行にしてから）
        spdList.subSetActiveRow(prm_intRow)
        ' The hook runs after the clicked row has been made active and before the form closes, so
        ' an override sees the new row as active.
        subOvrListSel()

        ' Closing is the last step; the chosen row leaves this form only through pro_srtPrmkey.
        subOvrFormClose()

    End Sub

    ''' <summary>
    ''' Empty hook for extra work on selection, called from subOvrListSelMain between moving the
    ''' active row and closing.
    ''' </summary>
    Protected Overridable Sub subOvrListSel()

    End Sub

#End Region

#Region "終了処理"

    ''************************************************************************************************
    ''機能　：終了処理前の処理　再定義用
    Protected Overrides Sub subOvrFormCloseBefore()

        ' Pre-close hook override; it sets selected back to False and leaves select_inf as it is.
        Try
            pro_srtPrmkey.selected = False
        Catch ex As clsShard.ThrowException     '継承元で発生したエラーをキャッチしスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        End Try

    End Sub

#End Region

#Region "処理"

    ''****************************************************************************************************************************************
    ''機能     :スクロールバートップセット
    ''引数     :prm_intTopRow :トップ行数
    ''戻り値   :無し
    ''****************************************************************************************************************************************
    Protected Sub subSetListTopRow(ByVal prm_intTopRow)
        Try
            ' Without a visible row count (pro_intDispRowCnt still 0) no clamping is possible, so
            ' the method returns; derived forms must set it before calling.
            If pro_intDispRowCnt = 0 Then Return

            Dim cntRow As Integer = spdList.Prp_RowCnt

            ' An empty list needs nothing; if every row fits on one screen, no scrolling is needed
            ' and row 0 becomes active.
            If cntRow = 0 Then
            ElseIf cntRow <= pro_intDispRowCnt Then
                spdList.subSetActiveRow(0)
            Else
                ' The top row is clamped to the start of the last full page, Prp_RowCnt -
                ' pro_intDispRowCnt, and a negative value jumps there; with 50 rows and 20 shown,
                ' -1 and 45 both become 30 while 10 stays 10.
                If prm_intTopRow < 0 Then
                    prm_intTopRow = spdList.Prp_RowCnt - pro_intDispRowCnt
                ElseIf prm_intTopRow > spdList.Prp_RowCnt - pro_intDispRowCnt Then
                    prm_intTopRow = spdList.Prp_RowCnt - pro_intDispRowCnt
                End If
                spdList.subSetTopRow(prm_intTopRow)
                ' The row scrolled to the top also becomes the active row.
                spdList.subSetActiveRow(prm_intTopRow)
            End If

        Catch ex As clsShard.ThrowException     '呼び出し元に返す
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        End Try
    End Sub

    ''' <summary>
    ''' Empty hook called on header clicks with the clicked column; a derived form implements
    ''' sorting here, for example by calling subSort.
    ''' </summary>
    Protected Overridable Sub subOvrSortMain(ByVal prm_intCol As Integer)
    End Sub
    ''' <summary>
    ''' Must fill the two ByRef arrays in parallel with key columns and their directions, index 0
    ''' being the primary key; leaving either empty makes subSort do nothing.
    ''' </summary>
    Protected Overridable Sub subOvrSetSortKey(ByVal prm_intCol As Integer, ByVal prm_intCol2 As Integer, ByVal prm_blnSortAsc As Boolean, ByVal prm_blnSortAsc2 As Boolean, ByRef prm_intSortKeyList() As Integer, ByRef prm_blnAscList() As Boolean)
    End Sub

    ''************************************************************************************************
    ''機能　：一覧ソート処理
    Protected Sub subSort(ByVal prm_intCol As Integer, Optional ByVal prm_intCol2 As Integer = -1)
        ' The requested direction is the opposite of pro_sort_asc (after a False sort the next is
        ' ascending), the second key gets the same direction, and col2 falls back to prm_intCol
        ' when prm_intCol2 is omitted as -1.
        Try
            '昇順
            Dim sort_asc As Boolean = IIf(pro_sort_asc = False, True, False)
            '２列目が連続タイプの場合は逆
            Dim sort_asc2 As Boolean = sort_asc

            Dim col2 As Integer = If(prm_intCol2 < 0, prm_intCol, prm_intCol2)
            Dim intSortKeyList() As Integer = {}
            Dim blnAscList() As Boolean = {}

            subOvrSetSortKey(prm_intCol, col2, sort_asc, sort_asc2, intSortKeyList, blnAscList)
            ' Nothing to sort if the hook returned no keys; Exit Sub still passes through Finally,
            ' which resets the cursor.
            If intSortKeyList.Length = 0 Or blnAscList.Length = 0 Then Exit Sub

            ' From the third key onward, the first entry repeating the clicked column is removed
            ' from both arrays, keeping them aligned; keys {3,5,3,1} with prm_intCol 3 become
            ' {3,5,1}, and indexes 0 and 1 are never removed.
            If intSortKeyList.Length > 2 Or blnAscList.Length > 2 Then
                For i As Integer = 2 To intSortKeyList.Length - 1
                    If intSortKeyList(i) = prm_intCol Then
                        ArrayRemove(intSortKeyList, i)
                        ArrayRemove(blnAscList, i)
                        Exit For
                    End If
                Next
            End If

            ' Stores the direction the hook actually used for the first key, so the next call
            ' toggles from that rather than from the requested value.
            pro_sort_asc = blnAscList(0)

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            spdList.subSortRow(intSortKeyList, blnAscList)

        Catch ex As clsShard.ThrowException     '呼び出し元に返す
            ' Already-wrapped exceptions are rethrown without adding this method to their path.
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Shifts the elements after deleteIndex one place left, then shrinks the array by one; ByRef
    ''' is needed because ReDim Preserve hands back a new array, e.g. {3,5,3,1} at index 2 becomes
    ''' {3,5,1,1} after the copy and {3,5,1} after the ReDim.
    ''' </summary>
    Private Sub ArrayRemove(ByRef TargetArray() As Integer, ByVal deleteIndex As Integer)
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1)
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub

    ''' <summary>
    ''' Same shift-and-shrink removal for Boolean arrays, keeping blnAscList parallel to
    ''' intSortKeyList.
    ''' </summary>
    Private Sub ArrayRemove(ByRef TargetArray() As Boolean, ByVal deleteIndex As Integer)
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1)
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub

#End Region


End Class
