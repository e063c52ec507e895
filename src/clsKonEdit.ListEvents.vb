' Reacts to edits in the spdList grid, whose rows hold unit conversions, per-person amounts,
' usage, cut and supplier codes, a unit price and nutrient values. When a cell leaves edit mode,
' subEvtEditModeOff works out the row's per-person grams from the edited column and pushes them
' into the nutrient values through subSetHitori_g. It then recalculates usage when that is
' enabled, re-totals money, marks the form edited and records an undo step. The floating spdTani
' unit picker and the cut or supplier search dialog both feed that same method, so they share its
' recalculation path. spdList and spdListTotal keep their horizontal scroll in step through two
' inverse column offsets, and helper functions convert between unit counts and grams.
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing

Partial Public Class clsKonEdit

#Region "変数"
    '20140902 標準版修正
    '---------------------共通クラス--------------------
    '---------------------------------------------------

#Region "スプレッドのカラム定数"

    '----◆栄養価テーブルデータ----
    '----------------------------

#End Region

    '20140925 栄養価計算修正---------------------------------------------------------------
    '栄養価数
    '--------------------------------------------------------------------------------------

#End Region

#Region "プロパティー"
    '----◆栄養価データテーブル----
    '20140806 追加修正------------------------------------
    '-----------------------------------------------------
#End Region

#Region "栄養単位スプレッド選択"
    ''' <summary>
    ''' Runs when editing of a spdList cell ends; for unit columns prm_edit_value is the 1-based
    ''' unit number picked in spdTani, with 0 meaning none. Each case sets g to the per-person grams
    ''' and raises flags: tani_flg pushes g into the nutrient values, ans_flg also triggers
    ''' subCalcUseRyo, and EditFlg re-totals money. The flags are applied after the Select, so these
    ''' steps run in that order whichever column was edited.
    ''' </summary>
    Protected Overridable Sub subEvtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object, Optional ByVal prm_tani_name As String = "")
        Try
            '20140925 栄養価計算修正---------------------------------------------------------------------------------
            Dim strTanka() As String             '単価に設定されている値
            Dim strSelTanka As String            '切り替え先の単価

            Dim list_nam As String       '名前格納２
            Dim g As Decimal             'g換算用
            Dim tani_flg As Boolean      'ひとり分g反映フラグ
            Dim ans_flg As Boolean       '計算するフラグ
            Dim EditFlg As Boolean       '金額再集計フラグ
            Dim col_co As Integer
            Dim blnNetusonn As Boolean

            '' ----> 単位が未登録の場合は処理を行わない
            If spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Trim.Length = 0 Then
                ' A row with no unit conversion text cannot be turned into grams, so the edit is
                ' discarded by blanking the cell and nothing is recalculated.
                spdList.subSetText(prm_intRow, prm_intCol, "")
                Exit Sub
            End If

            '' ----- 使用量コラム判定-----
            col_co = prm_intCol
            ' With every flag cleared here, a column not matched below changes nothing except the
            ' edit flag and the undo count at the end.
            g = 0
            tani_flg = False
            ans_flg = False
            EditFlg = False
            list_nam = ""

            ''----◆栄養価計算対象カラム判定-----
            Select Case col_co
                ' Unit-select columns sit one right of each per-person group start and of the
                ' first two usage group starts. The s_tani_tanka cell holds one price per unit
                ' separated by tabs, so unit 2 picked from "100<tab>250" gives "250" and unit 0
                ' gives "0"; a unit number above the price count raises an index error that is
                ' wrapped below.
                Case pro_intHitoriColStart(0) + 1, pro_intHitoriColStart(1) + 1, pro_intHitoriColStart(2) + 1, pro_intHitoriColStart(3) + 1, pro_intHitoriColStart(4) + 1, pro_intUseColStart(0) + 1, pro_intUseColStart(1) + 1
                    '切り替え先単価をセット-----------------------------------------------------------------------------
                    '単価に設定されている値を取得
                    strTanka = spdList.fncGetText(prm_intRow, e_col_no.s_tani_tanka, True).Split(vbTab)

                    'prm_edit_value=0の場合は"0"、それ以外は該当番目の単位の単価
                    strSelTanka = If(prm_edit_value = 0, "0", strTanka(CInt(prm_edit_value - 1)))
                    '-----------------------------------------------------------------------------------------------------

                    Select Case prm_intCol
                        Case pro_intHitoriColStart(0) + 1, pro_intHitoriColStart(1) + 1, pro_intHitoriColStart(2) + 1, pro_intHitoriColStart(3) + 1, pro_intHitoriColStart(4) + 1
                            subHitoriTaniSelect(prm_intRow, prm_intCol, CInt(prm_edit_value), prm_tani_name, strSelTanka, False, True)
                        Case pro_intUseColStart(0) + 1, pro_intUseColStart(1) + 1
                            subYtiUseTaniSelect(prm_intRow, prm_intCol, CInt(prm_edit_value), prm_tani_name, strSelTanka)
                    End Select

                    ' Whichever group was edited, g is read from the first per-person group's gram
                    ' column, and that figure is what goes to subSetHitori_g below.
                    g = CDec(spdList.fncGetValue(prm_intRow, pro_intHitoriColStart(0) + 2, True))

                    ''単位と価額選択結果スプレッドを非表示
                    spdTani.Visible = False
                    ''単位と価額選択結果スプレッドを非表示後処理
                    spdList.Focus()
                    tani_flg = True
                    ans_flg = True

                ' Per-person quantity columns hold a count of the chosen unit; fncGetBtoG turns it
                ' into grams using the unit number tagged on the next column, and the result goes
                ' into the gram column two to the right, e.g. 2 units of a 60 g unit write 120.
                Case pro_intHitoriColStart(0), pro_intHitoriColStart(1), pro_intHitoriColStart(2), pro_intHitoriColStart(3), pro_intHitoriColStart(4)

                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    g = fncGetBtoG(CDec(prm_edit_value), prm_intRow, prm_intCol)

                    spdList.subSetValue(prm_intRow, prm_intCol + 2, g)
                    ' For an emptied cell, the grams written are those for a count of zero, and
                    ' the cell itself is then set to 0.
                    If IsNothing(prm_edit_value) = True Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If

                    tani_flg = True
                    ans_flg = True

                ' Gram columns are taken as entered; an emptied cell is set to 0 before g is read
                ' back.
                Case pro_intHitoriColStart(0) + 2, pro_intHitoriColStart(1) + 2, pro_intHitoriColStart(2) + 2, pro_intHitoriColStart(3) + 2, pro_intHitoriColStart(4) + 2
                    '------------------------------------------------------------------------------------

                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    If IsNothing(prm_edit_value) = True Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If
                    g = CDec(spdList.fncGetValue(prm_intRow, prm_intCol, True))
                    tani_flg = True
                    ans_flg = True

                ' Editing the per-person nutrient gram column copies the value into the first
                ' per-person group's gram column so both hold the same figure; an emptied cell
                ' sets both to 0.
                Case e_col_no.eiyoka_hitori
                    ''-----ひとり分----
                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    g = CDec(spdList.fncGetValue(prm_intRow, prm_intCol, True))
                    If IsNothing(prm_edit_value) = True Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                        spdList.subSetValue(prm_intRow, pro_intHitoriColStart(0) + 2, 0)
                    Else
                        spdList.subSetValue(prm_intRow, pro_intHitoriColStart(0) + 2, g)
                    End If
                    '------------------------------------------------------------------------------------

                    tani_flg = True
                    ans_flg = True

                ' subCalcHitori derives per-person figures from the entered usage, always being
                ' passed the first usage group start, then g is read from the first per-person
                ' gram column. Only tani_flg is raised, so subCalcUseRyo is not rerun from the
                ' value just typed; the no column's tag is set to "1" as the supplier and price
                ' cases also do.
                Case pro_intUseColStart(0), pro_intUseColStart(1)
                    '' ------ 使用量-----
                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    Call subCalcHitori(prm_intRow, CDec(spdList.fncGetValue(prm_intRow, prm_intCol, True)), pro_intUseColStart(0))
                    '------------------------------------------------------------------------------------

                    If IsNothing(prm_edit_value) = True Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If

                    g = CDec(spdList.fncGetValue(prm_intRow, pro_intHitoriColStart(0) + 2, True))

                    tani_flg = True

                    spdList.subSetTag(prm_intRow, e_col_no.no, "1")

                ' Looks up the name in m_kirikata by numeric code and writes it to cut_name; an
                ' empty cell or a code with no match leaves the name blank. Integer.Parse throws
                ' on non-numeric text, and a code of 0 also clears the code cell.
                Case e_col_no.cut_cd
                    ''----->切方編集----
                    Dim strWHERE As String

                    If IsNothing(prm_edit_value) = False AndAlso prm_edit_value.ToString.Length > 0 Then
                        '取得用テキスト生成
                        strWHERE = String.Format("切り方コード={0}", Integer.Parse(CStr(prm_edit_value)).ToString)
                        ' Using disposes the table as soon as the name has been read.
                        Using dtKirikata As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_kirikata, "", strWHERE, "", "", "", clsEnum.e_db_kind.main)
                            list_nam = CStr(If(dtKirikata.Rows.Count > 0, dtKirikata.Rows(0)("切り方名"), ""))
                        End Using

                        If prm_edit_value = 0 Then spdList.subSetValue(prm_intRow, col_co, Nothing)
                    End If
                    spdList.subSetText(prm_intRow, e_col_no.cut_name, list_nam)

                ' Same lookup as the cut code, against m_gyousha and its 業者略称 column, writing
                ' gyo_name and marking the row through the no column's tag.
                Case e_col_no.gyo_cd
                    '----◆業者編集----
                    Dim strWHERE As String

                    If IsNothing(prm_edit_value) = False AndAlso prm_edit_value.ToString.Length > 0 Then
                        '取得用テキスト生成
                        strWHERE = String.Format("業者コード={0}", Integer.Parse(CStr(prm_edit_value)).ToString)
                        Using dtGyousya As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gyousha, "", strWHERE, "", "", "", clsEnum.e_db_kind.main)
                            list_nam = CStr(If(dtGyousya.Rows.Count > 0, dtGyousya.Rows(0)("業者略称"), ""))
                        End Using

                        If prm_edit_value = 0 Then spdList.subSetValue(prm_intRow, col_co, Nothing)
                    End If
                    spdList.subSetText(prm_intRow, e_col_no.gyo_name, list_nam)
                    spdList.subSetTag(prm_intRow, e_col_no.no, "1")

                ' A price edit needs no gram work, only a money re-total.
                Case e_col_no.tanka
                    '----◆単価編集----
                    EditFlg = True
                    If IsNothing(prm_edit_value) = True Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If
                    spdList.subSetTag(prm_intRow, e_col_no.no, "1")
            End Select

            ' -----ひとり分のｇを栄養価にセットする
            If tani_flg = True Then
                ' The netusonn cell is converted to Boolean and handed with g to subSetHitori_g,
                ' whose target is the first per-person gram column.
                blnNetusonn = CBool(spdList.fncGetValue(prm_intRow, e_col_no.netusonn, True))
                subSetHitori_g(prm_intRow, pro_intHitoriColStart(0) + 2, g, blnNetusonn, True)
                EditFlg = True
            End If

            ''----計算----
            '' -----使用量 ----
            If ans_flg = True And pro_UseColCnt > 0 And pro_blnUseRyoCalc = True Then
                ' Runs only when the edit raised ans_flg, at least one usage column exists and
                ' pro_blnUseRyoCalc is on; usage edits never reach it because they leave ans_flg
                ' False.
                Call subCalcUseRyo(prm_intRow)
                EditFlg = True
            End If
            ''-------------------------------------------------------------------------------------------
            If EditFlg = True Then
                ' Money is re-totalled once, after grams and usage are settled, so the totals read
                ' the final row values.
                Call subOvrSumMoney()
            End If

            ' Set for every edit, unmatched columns included, before the undo step is counted.
            pub_blnEditFlg = True

            '編集可能なUndo用のSequence数をカウントアップする
            spdList.subAddUndoSeq(False)

        Catch ex As clsShard.ThrowException
            ' Adds this class and method name to the exception's route and rethrows it; any other
            ' exception is wrapped into a clsShard.ThrowException carrying the same names, a
            ' pattern the other handlers here repeat.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Applies a click in spdTani, whose column 0 holds the unit number and column 1 the name text,
    ''' to spdList's active cell. Afterwards focus moves one column left when a unit was chosen,
    ''' which from a unit column at group start + 1 reaches the quantity column; for value 0 it
    ''' moves one right, onto the gram column.
    ''' </summary>
    Protected Overridable Sub subEvtTaniListCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
        Try
            Dim edit_value As Integer
            Dim col As Integer
            Dim nam As String        'ひとり分のTAG値（単位選択時）および、選択されている単位（栄養単位選択時）
            Dim row As Integer

            edit_value = CInt(spdTani.fncGetValue(prm_intRow, 0, True))
            nam = CStr(spdTani.fncGetValue(prm_intRow, 1, True))
            row = spdList.fncGetActiveRowIndex
            col = spdList.fncGetActiveColIndex()
            '-----栄養単位を入力----
            Call subEvtEditModeOff(row, col, edit_value, nam)

            '----◆栄養単位入力後カレントセル移動----
            ''値が０で空白の場合は右へ、値が入力された場合は左へ
            spdList.subSetActiveCell(row, col + If(edit_value = 0, 1, -1), clsEnum.e_focus_set.fcs_none)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' spdListTotal's nutrient columns start at 1 while spdList's start at e_col_no.eiyoka_start,
    ''' so with eiyoka_start 10, total column 3 scrolls the list to column 12.
    ''' </summary>
    Protected Overridable Sub subEvtTtlListLeftChange(prm_intCol As Integer)
        Try
            spdList.subSetLeftCol(prm_intCol + e_col_no.eiyoka_start - 1)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of the mapping above: with eiyoka_start 10, list column 12 scrolls the total grid to
    ''' column 3.
    ''' </summary>
    Protected Overridable Sub subEvtListLeftChange(ByVal prm_intCol As Integer)
        Try
            spdListTotal.subSetLeftCol(prm_intCol - e_col_no.eiyoka_start + 1)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "=== ダイアログからのイベント ==="
    ''' <summary>
    ''' On return from the cut or supplier search dialog, strSelectedDate carries the chosen code;
    ''' it is written into the active row's code column and run through subEvtEditModeOff so the
    ''' name is looked up as if typed. For any other pro_srtPrmkey.gmn_prt_no the grid is unchanged,
    ''' but the edit flag and an undo step are still recorded; cancel only clears pro_list.
    ''' </summary>
    Protected Overridable Sub subEvtDgtCallBack(ByVal prmCallBack As clsEnum.e_callback, ByVal strSelectedDate As String, ByVal strEtc As String)
        Try
            Dim name As String = ""
            Dim col As Integer
            Dim row As Integer

            Select Case prmCallBack
                Case clsEnum.e_callback.cb_return
                    col = spdList.fncGetActiveColIndex()
                    row = spdList.fncGetActiveRowIndex()

                    Select Case pro_srtPrmkey.gmn_prt_no
                        Case clsEnum.e_gmn_prt_no.g_kirikata
                            spdList.subSetValue(row, e_col_no.cut_cd, strSelectedDate)
                            Call subEvtEditModeOff(row, e_col_no.cut_cd, strSelectedDate, "")
                        Case clsEnum.e_gmn_prt_no.g_gyousha
                            spdList.subSetValue(row, e_col_no.gyo_cd, strSelectedDate)
                            Call subEvtEditModeOff(row, e_col_no.gyo_cd, strSelectedDate, "")
                    End Select

                    pub_blnEditFlg = True

                    spdList.subAddUndoSeq(False)

                Case clsEnum.e_callback.cb_cancel
                    pro_list = Nothing
            End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "単位選択スプレッドイベント"
    ''' <summary>
    ''' Hides the unit picker whenever it loses focus.
    ''' </summary>
    Protected Overridable Sub subEvtTaniListLostFocus()
        Try
            spdTani.Visible = False
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "栄養価項目スプレッドイベント"
    ''' <summary>
    ''' Visibility follows the column being entered (prm_intNewCol), not the one left: the picker
    ''' stays up only when moving onto a unit-select column of the five per-person or five usage
    ''' groups. The new position and prm_cancel are left unchanged.
    ''' </summary>
    Protected Overridable Sub subEvtLeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean)
        Try
            Dim intColCurrent As Integer                'カレントカラム
            intColCurrent = prm_intNewCol

            ''カレントコラムが単位選択カラムである場合は単位と価額選択結果スプレッドを表示したままにする
            Select Case intColCurrent
                Case pro_intHitoriColStart(0) + 1, pro_intHitoriColStart(1) + 1, pro_intHitoriColStart(2) + 1, pro_intHitoriColStart(3) + 1, pro_intHitoriColStart(4) + 1, pro_intUseColStart(0) + 1, pro_intUseColStart(1) + 1, pro_intUseColStart(2) + 1, pro_intUseColStart(3) + 1, pro_intUseColStart(4) + 1

                Case Else

                    ''単位と価額選択結果スプレッドを非表示にする
                    spdTani.Visible = False

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "栄養価データテーブル編集"
    '回収
    Public Overridable Function fncOutEiyoka() As clsShard.srtEiyoka()
        Return pro_eiyoka
    End Function
    '栄養価項目テーブル更新関数
    Public Overridable Sub subUpdEiyokaMain()

        Dim sql As String      '要求シナリオ用
        Dim dtEiyokaMain As DataTable        '栄養価項目
        Dim icnt As Integer
        ' Resets the nutrient-main control for the current key with six zero entries before
        ' pro_main_eiyoka is filled from the default output settings of the g_eiyoka_main screen.
        pro_uscEiyokaMain.subSetInit(pro_srtPrmkey)
        pro_uscEiyokaMain.subSetEiyouka(New String() {"0", "0", "0", "0", "0", "0"})

        sql = "M_出力栄養価設定.画面帳票番号 = {0} AND M_出力栄養価設定.デフォルト区分 = {1} "
        sql = String.Format(sql, CInt(clsEnum.e_gmn_prt_no.g_eiyoka_main).ToString, 1)

        ' Fetched outside the Try, so a failed query leaves nothing to dispose; unlike the event
        ' handlers, errors from this method are not wrapped in clsShard.ThrowException.
        dtEiyokaMain = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, "", sql, "", "", "", clsEnum.e_db_kind.main)
        Try
            ' Row i's 栄養価番号 goes into pro_main_eiyoka(i).no, so the array needs at least as many
            ' entries as returned rows; entries past the row count keep their previous numbers.
            For icnt = 0 To dtEiyokaMain.Rows.Count - 1
                pro_main_eiyoka(icnt).no = CInt(dtEiyokaMain.Rows(icnt)("栄養価番号"))
            Next
        Finally
            If Not dtEiyokaMain Is Nothing Then dtEiyokaMain.Dispose()
        End Try

    End Sub
#End Region

#Region "Function"
    '--計算----
    Protected Function fncGetGtoB(ByVal prm_g As Decimal, ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Decimal
        ' Converts grams to a count of the row's selected unit: the 1-based unit number tagged on
        ' the column right of prm_intCol picks the per-unit grams from the tab-separated
        ' s_tani_kanzan text. For example 150 g with a 60 g unit gives 2.5, which then goes
        ' through fncHasuShori in sisyagonyu mode with argument 2. Grams of 0 or less, or a unit
        ' weighing 0, return 0; a tag outside 1 to the list length raises an error.
        Dim DBL_SpringOfTani As Decimal         '換算単位数
        Dim decTaniG As Decimal                 '１単位のｇ
        Dim arrTani() As String
        Dim intBIn As Integer
        DBL_SpringOfTani = 0
        If prm_g > 0 Then

            arrTani = (spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(vbTab))            '選択された単位
            intBIn = CInt(spdList.fncGetTag(prm_intRow, prm_intCol + 1))                  '単位番号

            decTaniG = Decimal.Parse(arrTani(intBIn - 1))     '１単位のｇ

            If decTaniG > 0 Then
                DBL_SpringOfTani = prm_g / decTaniG
                DBL_SpringOfTani = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, DBL_SpringOfTani, 2)

            End If
        End If

        Return DBL_SpringOfTani

    End Function

    ''' <summary>
    ''' Inverse of fncGetGtoB: multiplies the unit count by the selected unit's grams, so 2.5 units
    ''' of a 60 g unit give 150, then passes the product through fncHasuShori the same way.
    ''' GYOUSHA_CD holds the unit number read from the tag, and unlike fncGetGtoB there is no guard
    ''' for counts of 0 or below.
    ''' </summary>
    Protected Function fncGetBtoG(ByVal prm_bun As Decimal, ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Decimal
        Dim DBL_SpringOfTani As Decimal         '換算単位数
        Dim GYOUSHA_CD As Integer
        Dim arrTani() As String


        DBL_SpringOfTani = 0

        arrTani = (spdList.fncGetText(prm_intRow, e_col_no.s_tani_kanzan, True).Split(CChar(vbTab)))            '選択された単位
        GYOUSHA_CD = CInt(spdList.fncGetTag(prm_intRow, prm_intCol + 1))                  '単位番号
        DBL_SpringOfTani = prm_bun * Decimal.Parse(arrTani(GYOUSHA_CD - 1))
        DBL_SpringOfTani = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, DBL_SpringOfTani, 2)

        Return DBL_SpringOfTani
    End Function

#End Region

#Region "USER METHOD"
    ''' <summary>
    ''' Locks the row's cells from hitori_start through the last column of the last per-person
    ''' group, the tanka column when its index is above 0, and eiyoka_hitori. tmpBackColor is never
    ''' assigned, so both colour arguments get the default Color value.
    ''' </summary>
    Public Overridable Sub subSetKodukeLock(ByVal prm_intRow As Integer)
        Dim colend As Integer
        Dim tmpBackColor As Color


        Try
            '列ロック----------------------------------------------------
            colend = pro_intHitoriColStart(pro_TaniCnt - 1) + pro_HitoribunColCnt - 1
            ' The end column is the last group's start plus the group width minus one: a last
            ' group starting at 30 with 3 columns ends at 32.
            spdList.subSetLock(prm_intRow, e_col_no.hitori_start, prm_intRow, colend, True, tmpBackColor, tmpBackColor)

            If e_col_no.tanka > 0 Then
                spdList.subSetLock(prm_intRow, e_col_no.tanka, prm_intRow, e_col_no.tanka, True, tmpBackColor, tmpBackColor)
            End If
            '栄養価
            spdList.subSetLock(prm_intRow, e_col_no.eiyoka_hitori, prm_intRow, e_col_no.eiyoka_hitori, True, tmpBackColor, tmpBackColor)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch exx As Exception
            Throw New clsShard.ThrowException(exx.Message, exx, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

End Class
