''' <summary>
''' Shows a list of menus for one facility, filtered by time division, meal type, menu branch, date
''' window and planned/actual kind, with the dishes of each menu spread across grid columns.
''' subOvrInitSet fills the filter controls from the shared key object pro_srtPrmkey. Each filter
''' event then runs uscSerch_Changed, which calls subOvrRead. subOvrRead builds its condition with
''' fncGetWhere and queries the planned or actual dish table. It folds consecutive result rows that
''' share the same five key values into one grid row and scrolls to the first menu dated on or after
''' the key date.
''' </summary>
Public Class frmHListSelKon
    ''' <summary>
    ''' Passed to the base class as pro_strGmnNm, which every error dialog on this form receives as
    ''' its screen-name argument.
    ''' </summary>
    Private pri_strGmnNm As String = "献立一覧"

    Public Sub New()
        InitializeComponent()
        ' Set after InitializeComponent so the base class holds this screen's name before any
        ' handler can display an error.
        MyBase.pro_strGmnNm = pri_strGmnNm
    End Sub

    ''' <summary>
    ''' A facility change stores the new facility in the key, rebuilds the meal-type combo for that
    ''' key while keeping its current selection, and then reloads the list.
    ''' </summary>
    Private Sub uscSisetuCmb_evtSelectedIndexChanged() Handles uscSisetuCmb.evtSelectedIndexChanged
        Try
            '----------------------------------------------------
            ' 上段検索条件：施設　変更時処理
            '----------------------------------------------------
            'KEYオブジェクト設定
            pro_srtPrmkey.subSetKey(Nothing, _
                                    uscSisetuCmb.Prp_SelectedValue, _
                                    Nothing, Nothing, _
                                    Nothing, Nothing, _
                                    Nothing, _
                                    Nothing, Nothing, _
                                    Nothing, Nothing, _
                                    False, Nothing, _
                                    Nothing)

            '食種
            uscShokusyu.subSetInit(pro_srtPrmkey, _
                                   uscShokusyu.Prp_SelectedValue, _
                                   "全ての食種", "", "")

            uscSerch_Changed()

        Catch ex As clsShard.ThrowException
            ' A ThrowException carries the class and method where it was raised, so the dialog
            ' reports that origin rather than this handler.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, _
                             ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            ' Any other exception is wrapped and reported with this handler's own class and method
            ' name and the remark "なし".
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTh.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' This runs on every exit. uscSerch_Changed also resets the cursor on every exit of its
            ' own.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the six filter controls, so a change to any of them rereads the whole list with
    ''' the current conditions.
    ''' </summary>
    Private Sub uscSerch_Changed() Handles uscShokusyu.evtSelectedIndexChanged, _
                                           uscTimeKbn.evtSelectedIndexChanged, _
                                           uscDate.evtYmdChanged, _
                                           uscEdaCmb.evtSelectedIndexChanged, _
                                           uscKonKind.EvtCheckedChanged, _
                                           uscMonthTerm.evtTextChanged
        ' While pro_blnExecFlg is set, the handler returns before reading and before touching the
        ' cursor.
        If pro_blnExecFlg Then
            Exit Sub
        End If

        '***** データロード(カーソルクリア)
        '***** [autoカーソルクリア]
        Try
            ' The list is read first, and only then is the planned/actual choice recorded in the
            ' key: radio index 1 maps to yotei and any other index maps to jisseki.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            'subデータ表示
            subOvrRead()

            '----------------------------------------------------
            ' 上段検索条件：共通項目設定（呼出元へ設定する。）
            '----------------------------------------------------
            'KEYオブジェクト設定（献立予定・実績区分）
            pro_srtPrmkey.subSetKey(Nothing, _
                                    Nothing, _
                                    Nothing, Nothing, _
                                    Nothing, Nothing, _
                                    Nothing, _
                                    If(uscKonKind.Prp_rdoSelectedIdx = 1, clsEnum.e_kon_kind.yotei, clsEnum.e_kon_kind.jisseki), Nothing, _
                                    Nothing, Nothing, _
                                    False, Nothing, _
                                    Nothing)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, _
                             ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTh.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    '----------------------------------------------------------------------------
    '処理概要 : 初期表示時に初期値を設定する処理
    '----------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitSet()
        ' The base initialisation runs first. The branch combo is filled before the key is
        ' rewritten, because that rewrite takes the facility and branch from the combos. The
        ' meal-type and time combos are then initialised from that updated key.
        Try
            'MyBase.subOvrInitSet()を呼ぶ
            MyBase.subOvrInitSet()

            ' This is the inverse of the mapping in uscSerch_Changed: jisseki selects radio 2, and
            ' any other kind selects radio 1.
            uscKonKind.Prp_rdoSelectedIdx = _
                If(pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.jisseki, 2, 1)

            'スプレッドの初期化（列非表示）
            spdList.subSetColVisible(2, 4, True)

            '選択メニュー
            uscEdaCmb.subSetInit(pro_srtPrmkey, _
                                 -1, _
                                 "全ての選択ﾒﾆｭｰ", _
                                 "", _
                                 "")
            ' The combo is filled with -1 as its initial selection, then set to the branch held in
            ' the key.
            uscEdaCmb.Prp_SelectedValue = pro_srtPrmkey.eda

            'KEYオブジェクト設定
            pro_srtPrmkey.subSetKey(Nothing, _
                                    uscSisetuCmb.Prp_SelectedValue, _
                                    Nothing, Nothing, _
                                    Nothing, uscEdaCmb.Prp_SelectedValue, _
                                    Nothing, _
                                    Nothing, Nothing, _
                                    Nothing, Nothing, _
                                    False, Nothing, _
                                    Nothing)

            '食種
            uscShokusyu.subSetInit(pro_srtPrmkey, pro_srtPrmkey.shokusyu_kbn, _
                                   "全ての食種", _
                                   "", _
                                   "")

            '時間区分
            uscTimeKbn.subSetInit(pro_srtPrmkey, pro_srtPrmkey.time_div, _
                                   "全ての時間区分", _
                                   "", _
                                   "")

            '献立日付設定
            uscDate.subSetInit(pro_srtPrmkey, pro_srtPrmkey.kon_day)

        Catch ex As clsShard.ThrowException
            ' An exception already of the shared type is rethrown unchanged so that its recorded
            ' origin is kept.
            Throw
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            ' Other exceptions are wrapped with this method's class and name so that callers only
            ' ever see ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, method.DeclaringType.ToString, method.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------
    '処理概要 : 実際にデータを取得してあるメソッドを呼び出し、データグリッドに一覧表示する処理
    '----------------------------------------------------------------------------
    Protected Overrides Sub subOvrRead()
        ' The planned or actual variant is chosen in three places from the same test, radio index
        ' 1: the data kind, the table name here, and the table name in fncGetWhere.
        Try
            '-------------------------
            '---検索処理
            '-------------------------
            Dim clsDate As New clsDate
            Const STR_YORIKU As String = "T_献立予定料理"
            Const STR_JITURYO As String = "T_献立実績料理"

            '前回のキーを保持
            Dim strPreDate As String = ""
            ' A value of -1 means no menu dated on or after the key date has been found yet.
            Dim intScrollRow As Integer = -1

            '料理を結合する外部キー
            Dim RyoriKey As String
            Dim kon_table As String
            kon_table = If(uscKonKind.Prp_rdoSelectedIdx = 1, STR_YORIKU, STR_JITURYO)

            ' Each result row contributes the text of this column to its grid row.
            RyoriKey = "料理名"

            'Where
            Dim strWhere As String = fncGetWhere()
            Dim dtTable As DataTable = _
                     pro_clsDb.fncGetTblData(If(uscKonKind.Prp_rdoSelectedIdx = 1, clsEnum.e_data_kind.k_kon29, clsEnum.e_data_kind.k_jsk29), _
                                                 "", _
                                                 strWhere, _
                                                 kon_table, "", "", _
                                                 clsEnum.e_db_kind.none)

            Try
                Dim i, j As Integer
                ' Starts at -1 so that the first new key makes row 0. If no rows come back, the
                ' row count becomes 0.
                Dim iRowIdx As Integer = -1
                ' Columns 0 to 4 hold the key and the display fields, so dishes start at column 5
                ' and the list is sized for max_ryo_cnt dish columns after them.
                Dim RyoriCol As Integer = -1
                Dim arrNewLine() As String = Nothing
                Dim strNewLineFood As String = ""
                Dim iCnt As Integer = 0
                Dim strkeys As String = ""
                Dim sb As New Text.StringBuilder

                'カラム数(見出し含まない)
                Dim intMaxCol As Integer = 5 + pro_srtPrmkey.sys_inf.max_ryo_cnt

                '一覧初期化
                spdList.subSetListDataInit(dtTable.Rows.Count, intMaxCol, 4,
                                           0, 0)

                '一覧へセット
                For i = 0 To dtTable.Rows.Count - 1
                    With dtTable.Rows(i)

                        ' The builder is emptied for each result row, so that only this row's key
                        ' fields are joined.
                        sb.Length = 0
                        sb.Clear()

                        ' The key joins facility, time division, meal type, branch and date with
                        ' tabs. Only adjacent rows with equal keys are merged, so rows of one menu
                        ' must arrive together.
                        sb.Append(dtTable.Rows(i)("施設番号").ToString())
                        sb.Append(vbTab).Append(.Item("時間区分").ToString())
                        sb.Append(vbTab).Append(.Item("食種区分").ToString())
                        sb.Append(vbTab).Append(.Item("献立枝番").ToString())
                        sb.Append(vbTab).Append(.Item("献立日").ToString())

                        strkeys = sb.ToString()

                        ' A new key starts a grid row with its dish column reset to 5. A repeated
                        ' key moves on to the next column. For example, three rows with the same
                        ' key give one grid row with dishes in columns 5, 6 and 7.
                        If strkeys <> strPreDate Then
                            strPreDate = strkeys
                            iRowIdx += 1
                            RyoriCol = 5

                            Dim strDay As String = .Item("献立日").ToString

                            '行移動用データが設定されていない　かつ　献立日が日付以前
                            If intScrollRow = -1 AndAlso _
                            pro_srtPrmkey.kon_day <= strDay Then
                                ' Only the first group whose date is not before kon_day is
                                ' recorded, so the scroll target is the earliest such menu.
                                intScrollRow = iRowIdx
                            End If

                            '保持値設定
                            spdList.subSetValue(iRowIdx, 0, strkeys)
                            ' Column 0 keeps the raw tab-joined key. Column 1 shows the date
                            ' converted with fncGetWareki, with the weekday name in brackets
                            ' appended.
                            strDay = clsDate.fncGetWareki(strDay, clsEnum.e_ymd_kind.gmd, True) & _
                                     clsDate.fncGetYoubiName(strDay, clsEnum.e_week_fmt.kakko)
                            spdList.subSetValue(iRowIdx, 1, " " & strDay)
                            spdList.subSetValue(iRowIdx, 2, .Item("食種略称"))
                            spdList.subSetValue(iRowIdx, 3, .Item("選択メニュー"))
                            spdList.subSetValue(iRowIdx, 4, .Item("時間区分略称"))
                        Else
                            RyoriCol += 1
                        End If

                        ' The dish name is split by fncGetNewLineText with 12 as its second
                        ' argument. Only the first three pieces are kept, joined with newlines, so
                        ' five pieces display as three lines.
                        arrNewLine = pro_clsCom.fncGetNewLineText(.Item(RyoriKey).ToString, 12)
                        strNewLineFood = ""

                        iCnt = If(arrNewLine.Length > 3, 3, arrNewLine.Length)

                        For j = 0 To iCnt - 1
                            strNewLineFood = strNewLineFood & If(j = 0, "", Environment.NewLine) & arrNewLine(j)
                        Next
                        spdList.subSetValue(iRowIdx, RyoriCol, strNewLineFood)
                    End With
                Next
                ' The grid is sized by the number of merged groups, not by dtTable's row count,
                ' which was used only for the initial allocation.
                spdList.subSetRowCnt(iRowIdx + 1)
                lblCnt.Text = spdList.Prp_RowCnt.ToString & "件"
            Finally
                ' Disposal sits in the inner Finally, so the table is released even when filling
                ' the grid fails.
                If (Not dtTable Is Nothing) Then
                    DirectCast(dtTable, IDisposable).Dispose()
                End If
            End Try

            '行スクロール～
            Select Case spdList.Prp_RowCnt
                ' With no rows nothing is scrolled. With 12 rows or fewer, the first row is
                ' activated.
                Case 0
                Case Is <= 12
                    spdList.subSetActiveRow(0)
                Case Else
                    ' The target is clamped so the top row leaves 12 rows below it. For example,
                    ' with 30 rows a target of 25, or -1 (no date found), becomes 18, while a
                    ' target of 5 stays 5.
                    Select Case intScrollRow
                        Case Is < 0
                            intScrollRow = spdList.Prp_RowCnt - 12
                        Case Is > (spdList.Prp_RowCnt - 12)
                            intScrollRow = spdList.Prp_RowCnt - 12
                        Case Else
                            'そのままで可
                    End Select
                    spdList.subSetTopRow(intScrollRow)
                    spdList.subSetActiveRow(intScrollRow)
            End Select

        Catch ex As clsShard.ThrowException
            '例外派生クラス→呼び出し元メソッドの警邏格納
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' The route is extended with this method before rethrowing, so the error keeps its
            ' full call path.
            Throw
        Catch ex As Exception
            'ヘッダ以外の例外
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Runs on every exit, including errors, so the grid's exec flag is always cleared
            ' after a read.
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    '----------------------------------------------------------------------------
    '処理概要 : データを検索する為の検索条件文字列を返す処理
    '           引数１：なし
    '      戻り値：strExec：検索条件文字列
    '-----------------------------------------------------------------------
    Protected Overrides Function fncGetWhere() As String
        ' The condition is written with a {0} placeholder for the table, which the final
        ' String.Format replaces with the planned or actual table name.
        Dim strExec As String = ""
        Dim tblName As String
        tblName = If(uscKonKind.Prp_rdoSelectedIdx = 1, _
                  "T_献立予定料理", "T_献立実績料理")
        Dim i_MonthTerm As Integer

        '施設番号
        strExec = "{0}.施設番号=" & uscSisetuCmb.Prp_SelectedValue

        '時間区分
        If uscTimeKbn.Prp_SelectedIndex <> 0 Then
            ' Index 0 leaves the column unrestricted. That branch appends a self-equality
            ' condition instead, so every filter still adds one AND clause.
            strExec &= " AND {0}.時間区分 =" & uscTimeKbn.Prp_SelectedValue
        Else
            '日付管理マスタ紐付
            strExec &= " AND {0}.時間区分={0}.時間区分 "
        End If

        '食種
        If uscShokusyu.Prp_SelectedIndex <> 0 Then
            strExec &= " AND {0}.食種区分 =" & uscShokusyu.Prp_SelectedValue
        Else
            '日付管理マスタ紐付
            strExec &= " AND {0}.食種区分={0}.食種区分 "
        End If

        '献立枝番
        If uscEdaCmb.Prp_SelectedIndex <> 0 Then
            strExec &= " AND {0}.献立枝番 =" & uscEdaCmb.Prp_SelectedValue
        Else
            '日付管理マスタ紐付
            strExec &= " AND {0}.献立枝番={0}.献立枝番 "
        End If

        '月数
        i_MonthTerm = uscMonthTerm.Prp_Value()

        '献立日付
        strExec &= String.Format( _
                             " AND {0}.献立日 BETWEEN '{1}' AND '{2}'", _
                             "{0}", _
                             DateAdd(DateInterval.Month, -1 * i_MonthTerm, uscDate.Prp_FromDate).ToString("yyyyMMdd"), _
                             DateAdd(DateInterval.Month, i_MonthTerm, uscDate.Prp_FromDate).ToString("yyyyMMdd"))

        'データの種類開催時のテーブル名指定
        strExec = String.Format(strExec, tblName)

        ' The date window runs from the given number of months before uscDate's date to the same
        ' number after, as yyyyMMdd strings. For example, a term of 2 covers four months, both
        ' ends inclusive. The literal "{0}" passed to the inner String.Format keeps the
        ' placeholder in place for the table-name substitution.
        Return strExec
    End Function
End Class
