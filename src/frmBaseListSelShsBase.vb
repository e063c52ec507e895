''' <summary>
''' A list form that shows base meal counts, one spread row per 適応開始日 for the facility and branch
''' picked in two combo boxes. subOvrInitSet runs first: it sets up the combos, adds the fixed
''' columns, one column per grade of the selected facility, and the two milk columns, and records
''' each grade's column in pri_aintColIdxShs. subOvrRead queries through fncGetWhere, folds
''' consecutive rows with the same start day into one srtListInfo, and writes each group with
''' subSetListData, which looks up columns in that map. Changing either combo calls subOvrRead again
''' unless pro_blnExecFlg is set.
''' </summary>
Public Class frmBaseListSelShsBase

#Region " Windows フォーム デザイナで生成されたコード "

    Private pri_strGmnNm As String = "基本食数一覧"

#End Region

#Region " ENUM"
    ''' <summary>
    ''' Fixed leading columns; shs (3) is the index of the first grade column, and later grade and
    ''' milk columns follow it in the order they are added.
    ''' </summary>
    Protected Enum e_col
        key = 0                 '非表示
        start_day = 1           '適応開始日
        shs_total               '食数合計
        shs                     '食数
    End Enum
#End Region

#Region " 構造体 "
    ''' <summary>
    ''' Counts for one list row; intShs_Total sums only the grade counts, not the two milk values.
    ''' </summary>
    Private Structure srtListInfo
        Dim strStartDay As String
        Dim intShs_Total As Integer                     '食数
        Dim aintShs_Gakunen() As Integer                '学年食数
        Dim aintShs_MilkOnly As Integer
        Dim aintShs_MilkNo As Integer
    End Structure
#End Region

#Region " 定数"
    ''' <summary>
    ''' Highest grade number the map and aintShs_Gakunen can hold; map slots 14 and 15 hold the
    ''' milk-only and no-milk columns.
    ''' </summary>
    Private Const pri_conMaxGakunenNo As Integer = 13
#End Region

#Region " private 変数"
    ''' <summary>
    ''' Grade number to spread column index (slots 0 to 15). A 0 means the grade has no column,
    ''' which cannot clash with a real grade column because those start at 3.
    ''' </summary>
    Dim pri_aintColIdxShs(15) As Integer
#End Region

#Region " コンストラクタ"
    '-----------------------------------------------------------------------------------
    '   機能：コンストラクタ
    '   引数：なし
    '   戻値：なし
    '   機能：
    '-----------------------------------------------------------------------------------
    Public Sub New()
        '初期化
        InitializeComponent()

        pro_strGmnNm = pri_strGmnNm                     '画面名
        ' The grade limit of 13 is also used as the visible row count.
        pro_intDispRowCnt = pri_conMaxGakunenNo         'スプレッド表示件数(行)
    End Sub
#End Region

#Region " イベント "
    '-----------------------------------------------------------------------------------
    '   機能：検索条件　変更
    '   引数：なし
    '   戻値：なし
    '   機能：検索条件の変更があった場合に一覧の表示を行う。
    '-----------------------------------------------------------------------------------
    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged, uscEdaCmb.evtSelectedIndexChanged
        ' Reloads only while pro_blnExecFlg is False; otherwise the combo change leaves the list
        ' as it is.
        If pro_blnExecFlg = False Then Call subOvrRead()
    End Sub
#End Region

#Region " オーバーライドメソッド"
    '-----------------------------------------------------------------------------------
    '   機能：画面クリア以外のの初期化(起動時に１回行う処理)の時に行う処理
    '   引数：なし
    '   戻値：なし
    '   機能：
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitSet()

        Dim objFore As Color

        Try
            '□------------------------------------------------------------□
            '　画面項目(テキスト以外)の設定
            '□------------------------------------------------------------□
            Call uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu)
            Call uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda)

            With spdList
                '------------------------------------------------
                '　スプレッド列設定
                '------------------------------------------------

                .subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, , , , , , , , , , , , , , , , True)

                '非表示
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "key", 25, True, False, objFore, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, objFore, 100, False, False, ImeMode.On)
                '適応開始日
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "適用開始日", 170, True, True, objFore, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                '合計
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "合計", 70, True, True, objFore, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

                ' Grade columns start right after 合計; intCol tracks the next column index.
                Dim intCol As Integer = CInt(e_col.shs)
                ' The grade columns come from the facility selected when this runs, so the set of
                ' columns matches that facility.
                Dim strWhere As String = String.Format("施設番号 = {0}", uscSisetuCmb.Prp_SelectedValue)
                Dim objDt As DataTable
                objDt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gakunen_cls, , strWhere)
                Using objDt
                    If objDt.Rows.Count > 0 Then
                        For intDtCnt = 0 To objDt.Rows.Count - 1
                            .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, objDt.Rows(intDtCnt)("学年名").ToString, 70, True, True, objFore, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                            ' Maps the grade number to its column. A grade number above 15 raises
                            ' an index error, which the handler below wraps.
                            pri_aintColIdxShs(CInt(objDt.Rows(intDtCnt)("学年番号"))) = intCol
                            intCol += 1
                        Next intDtCnt
                    End If
                End Using
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "牛乳のみ", 70, True, True, objFore, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                ' The milk columns come after the grades; for example, with three grades they get
                ' columns 6 and 7.
                pri_aintColIdxShs(pri_conMaxGakunenNo + 1) = intCol
                intCol += 1
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "牛乳なし", 70, True, True, objFore, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                pri_aintColIdxShs(pri_conMaxGakunenNo + 2) = intCol
                intCol += 1

            End With

        Catch objThrow As clsShard.ThrowException
            ' Exceptions already wrapped pass up unchanged.
            Throw
        Catch ex As Exception
            Dim objMsg As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            ' Other exceptions are wrapped with this class and method name.
            Throw New clsShard.ThrowException(ex.Message, ex, objMsg.DeclaringType.ToString, objMsg.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    '   機能：スプレッド一覧の表示
    '   引数：なし
    '   戻値：なし
    '   機能：条件に一致するデータをデータベースから読みこみ
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub subOvrRead()

        Dim intFirstTarget_Row As Integer       '一覧の先頭表示行のインデックス
        Dim srtSlItem As New srtListInfo        '一覧のスプレッドの行に表示する値
        Try
            Dim strDbStartDay As String
            intFirstTarget_Row = -1
            Dim strStartDay As String = ""
            ReDim srtSlItem.aintShs_Gakunen(pri_conMaxGakunenNo)
            Dim strWhere = fncGetWhere()
            ' Rows are grouped only while consecutive rows share a start day, so the same day
            ' split across the result gives two list rows.
            Using objDt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs11, , strWhere)

                Dim intDtCnt As Integer
                intDtCnt = 0
                ' スプレッドデータ初期化
                spdList.subSetListDataInit(objDt.Rows.Count)
                '基本食数データ件数Ｌｏｏｐ
                For intRowCnt = 0 To objDt.Rows.Count - 1
                    ' Example: rows A/grade1/30, A/grade2/28, A/grade0 (milk 2, 1), B/grade1/31
                    ' give list row 0 for A with total 58 and milk 2 and 1, and list row 1 for B
                    ' with total 31.
                    With objDt.Rows(intRowCnt)
                        strDbStartDay = .Item("適応開始日").ToString
                        ' A new start day closes the group built so far; on the first row
                        ' strStartDay is still empty, so nothing is written yet.
                        If strDbStartDay <> strStartDay Then
                            If strStartDay <> "" Then
                                ' Writes the finished group at the next free row, before the
                                ' counter moves on.
                                Call subSetListData(intDtCnt, srtSlItem)
                                If intFirstTarget_Row = -1 Then
                                    ' This is a string comparison, so both dates must use the same
                                    ' fixed-width form. It is checked for every group, the last
                                    ' one included. If none match, -1 goes to subSetListTopRow.
                                    If pro_srtPrmkey.kon_day <= strStartDay Then
                                        intFirstTarget_Row = intDtCnt
                                    End If
                                End If
                                intDtCnt += 1
                            End If
                            srtSlItem = New srtListInfo
                            ReDim srtSlItem.aintShs_Gakunen(pri_conMaxGakunenNo)
                            srtSlItem.strStartDay = strDbStartDay
                        End If
                        ' Grade 0 rows carry the milk-only and no-milk counts; all other rows add
                        ' a grade count.
                        If Integer.Parse(.Item("学年番号")) > 0 Then
                            ' If a grade repeats within one group, its cell shows the last count
                            ' while the total adds them all.
                            srtSlItem.aintShs_Gakunen(.Item("学年番号")) = Integer.Parse(.Item("人数"))
                            srtSlItem.intShs_Total += Integer.Parse(.Item("人数"))
                        Else
                            srtSlItem.aintShs_MilkOnly = Integer.Parse(.Item("牛乳のみ"))
                            srtSlItem.aintShs_MilkNo = Integer.Parse(.Item("牛乳なし"))
                        End If
                        strStartDay = strDbStartDay
                    End With
                Next intRowCnt
                ' Flushes the last group, which the loop never closes; with no rows strStartDay is
                ' empty, the row count becomes 0 and the top row stays -1.
                If strStartDay <> "" Then
                    Call subSetListData(intDtCnt, srtSlItem)
                    If intFirstTarget_Row = -1 AndAlso pro_srtPrmkey.kon_day <= strStartDay Then
                        intFirstTarget_Row = intDtCnt
                    End If
                    intDtCnt += 1
                End If
                ' Sets the final row count to the number of groups written.
                spdList.subSetRowCnt(intDtCnt)
                lblCnt.Text = spdList.Prp_RowCnt.ToString & "件"
            End Using
            Call subSetListTopRow(intFirstTarget_Row)

        Catch objThrow As clsShard.ThrowException
            ' Passes this class and method name to subAddKeiro before rethrowing.
            objThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' Clears the spread's execution flag even when reading fails.
            Call spdList.subSetExecFlg(False)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------
    '   機能：スプレッド一覧に表示
    '   引数：prm_intRow    ：表示する行
    '         prm_srtList   ：表示する値
    '   戻値：なし
    '   機能：
    '-----------------------------------------------------------------------------------
    Private Sub subSetListData(ByVal prm_intRow As Integer, _
                               ByVal prm_srtListInfo As srtListInfo)

        Dim objDate As clsDate, strWork As String
        Dim objStr As Text.StringBuilder

        Try
            '-------------------------------------
            'スプレッド一覧に表示
            '-------------------------------------
            objDate = New clsDate
            objStr = New System.Text.StringBuilder
            objStr.Length = 0
            objStr.Clear()
            ' The hidden key joins facility, branch and start day with tabs, using the combo
            ' values at the time of writing.
            objStr.Append(uscSisetuCmb.Prp_SelectedValue)
            objStr.Append(vbTab).Append(uscEdaCmb.Prp_SelectedValue)
            objStr.Append(vbTab).Append(prm_srtListInfo.strStartDay)
            strWork = objStr.ToString
            spdList.subSetText(prm_intRow, CInt(e_col.key), strWork)
            strWork = prm_srtListInfo.strStartDay
            ' Shows the start day in Japanese era form, followed by the weekday name in brackets.
            strWork = objDate.fncGetWareki(strWork, clsEnum.e_ymd_kind.gmd, True) & objDate.fncGetYoubiName(strWork, clsEnum.e_week_fmt.kakko)
            spdList.subSetText(prm_intRow, CInt(e_col.start_day), " " & strWork)
            spdList.subSetValue(prm_intRow, CInt(e_col.shs_total), prm_srtListInfo.intShs_Total)
            ' Grades without a column (map value 0) are skipped, so their counts are not shown.
            For intLoop As Integer = 1 To pri_conMaxGakunenNo
                If pri_aintColIdxShs(intLoop) > 0 Then
                    spdList.subSetValue(prm_intRow, pri_aintColIdxShs(intLoop), prm_srtListInfo.aintShs_Gakunen(intLoop))
                End If
            Next
            ' Milk columns are written from slots 14 and 15, which subOvrInitSet always fills.
            spdList.subSetValue(prm_intRow, pri_aintColIdxShs(pri_conMaxGakunenNo + 1), prm_srtListInfo.aintShs_MilkOnly)
            spdList.subSetValue(prm_intRow, pri_aintColIdxShs(pri_conMaxGakunenNo + 2), prm_srtListInfo.aintShs_MilkNo)

        Catch objThrow As clsShard.ThrowException
            objThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    
    '-----------------------------------------------------------------------------------
    '   機能：Sql検索文のWHERE句を取得
    '   引数：なし
    '   戻値：strWhere（Sql検索文のWHERE句）
    '   機能：
    '-----------------------------------------------------------------------------------
    Protected Overridable Function fncGetWhere() As String
        ' Overridable, so a subclass can supply its own filter; the result is plain SQL condition
        ' text.
        fncGetWhere = ""

        Dim strWhere As String = ""  'WHERE句

        strWhere = "施設番号 = {0} "
        strWhere += "AND 時間区分 = {1} "
        strWhere += "AND 食種番号 = {2} "
        strWhere += "AND 献立枝番 = {3} "
        ' Only rows with 性別 and 曜日区分 equal to 0 are listed.
        strWhere += "AND 性別=0 "
        strWhere += "AND 曜日区分=0 "
        ' The four values are put straight into the text in placeholder order: facility, time
        ' division, meal type and branch.
        fncGetWhere = String.Format(strWhere, uscSisetuCmb.Prp_SelectedValue, _
                                        pro_srtPrmkey.time_div, _
                                        pro_srtPrmkey.shokusyu_kbn, _
                                        uscEdaCmb.Prp_SelectedValue)
    End Function
#End Region

End Class
