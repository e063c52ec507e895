' Shows a master list of allergy items in a spread grid and lets the user mark each item. The grid
' is laid out as side-by-side groups of three columns: code, name and mark. subSetInit must run
' first. It sizes rows from the control height, builds Prp_ColCnt groups, and fills codes and
' names column by column from the master table. Clicks cycle a mark cell through blank, ○ and △.
' subSetData writes one stored row's mark, subGetVal reads marks back into a Hashtable keyed by
' code, and subMarkCls blanks all marks. The key and cell-entry handlers share pri_enter_flg to
' adjust where focus lands after Enter on the last row.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class uscAllergyList : Inherits ComCalLib.uscBaseOrg

    'クラス定数   
    Private Enum c_list
        cnt_max_row = 50
        cnt_disp_row = 24
    End Enum

    ''' <summary>
    ''' Offsets of the three cells inside one group, so a group starting at column g holds code at
    ''' g, name at g+1 and mark at g+2.
    ''' </summary>
    Protected Enum e_col
        no = 0
        name = 1
        mark = 2
    End Enum

    ''' <summary>
    ''' The click handlers cycle a mark cell through these three values in the order blank, allergy,
    ''' contamination, blank.
    ''' </summary>
    Private Const AL_MK_NONALLERGIE As String = ""
    Private Const AL_MK_ALLERGIE As String = "○"
    Private Const AL_MK_CONTAMINATION As String = "△"

    '列数制約（3列毎に連動するため、最高列数から算定）
    Private Const pri_conColCnt As Integer = 4

    '行数定数
    Private Const pri_conRowCnt As Integer = 16

    '各列幅定数
    Private Const pri_conColWidth1 As Integer = 0
    Private Const pri_conColWidth2 As Integer = 180
    Private Const pri_conColWidth3 As Integer = 56
    Private Const pri_conColWidth4 As Integer = 30

    'クラス変数
    Private intRowMaxCount As Integer           '最終行数
    ''' <summary>
    ''' Width of one group in spread columns; the code below uses the literal 3 for the same stride,
    ''' so both must change together.
    ''' </summary>
    Private Const pri_intSetCnt As Integer = 3  '連動して記載する値（名称、記号）
    ''' <summary>
    ''' Set by the key-down and edit-end handlers when the active row is the last one, and consumed
    ''' and reset by the next cell-entry event.
    ''' </summary>
    Private pri_enter_flg As Boolean = False

    '*********************************************************************************
    'イベント
    '---------------------------------------------------------------------------------
    Public Event evtCellClick()

    '---------------------------------------------------------------------------------
    '機能：  コンストラクタ
    '戻値：  無し
    '機能説明：初期処理
    '備考：

    '---------------------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()

        '初期値を設定する
        Me.Prp_ColCnt = pri_conColCnt
        ' The constructor only stores layout defaults; the spread is not built or filled until
        ' subSetInit runs, which reads these properties.
        Me.Prp_RowCnt = pri_conRowCnt
        Me.Prp_ColWidth1 = pri_conColWidth1
        Me.Prp_ColWidth2 = pri_conColWidth2
        Me.Prp_ColWidth3 = pri_conColWidth3
        Me.Prp_ColWidth4 = pri_conColWidth4

    End Sub

    '---------------------------------------------------------------------------------
    '機能：      初期設定
    '戻値：      無し
    '機能説明：  初期値に戻す
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    Public Sub subSetInit()

        Dim clsCom As New clsCommon
        Dim clsDbMain As New clsDbMain
        Dim dtDbMst As DataTable
        Dim dblHeigth As Double
        Dim intCountI As Integer
        Dim intColMax As Integer
        Dim intLstRow As Integer
        Dim intLstCol As Integer

        Dim clBack As Color

        '高さを自動計算(ROWCOUNT-0に設定された場合)
        dblHeigth = CType(Me.Height, Double) / _Prp_RowCnt
        ' Row height is the control height split over the row count, truncated and then reduced by
        ' 0.25; for example, Height 400 with 16 rows gives exactly 25, so each row becomes 24.75.
        dblHeigth = CType(clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, dblHeigth, 1), Double) - 0.25

        spdList.subSetInit(clsEnum.e_spd_op_mode.nomal _
            , False, 0, True, False, -1, -1, dblHeigth, 0, 20 _
            , True, True, True, clBack, True, False, -1, False, False _
            , True, True, False, 0, True, False, False, False, False)

        '2011.05.19 項目設定処理の追加
        For intCountI = 1 To Prp_ColCnt
            ' Each pass adds one group of three columns: first a narrow code column of width 25,
            ' then the name column.
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add _
                            , "", 25, True, False, clBack, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center _
                            , 0, "", False, 0, False, clBack, 100, False, False, ImeMode.On)

            ' The name column uses Prp_ColWidth2 and a Gainsboro background, which sets it apart
            ' from the code and mark cells.
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add _
                            , "", Prp_ColWidth2, True, True, Color.Gainsboro, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center _
                            , 0, "", False, 11, False, Color.Black, 100, False, False, ImeMode.On)

            ' The mark column is centred and sized by Prp_ColWidth3; the click handlers write ○ or
            ' △ here.
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add _
                            , "", Prp_ColWidth3, True, True, clBack, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center _
                            , 0, "", False, 10, False, Color.Black, 1, False, False, ImeMode.On)
        Next

        ' Spread updates in this class are bracketed by subSetExecFlg(True) and
        ' subSetExecFlg(False), including in subSetData's Finally block.
        spdList.subSetExecFlg(True)

        ' Prepares Prp_RowCnt rows before any master text is written, so the fill loop below can
        ' address rows 0 to Prp_RowCnt-1.
        spdList.subSetListDataInit(Prp_RowCnt, -1, 0, 0, 0)

        intLstRow = 0
        intColMax = 0

        intLstCol = -3

        dtDbMst = New DataTable

        intLstCol = 0

        ' The master table is disposed when the Using block ends, after its codes and names have
        ' been copied into the grid as text.
        Using dtData As DataTable = clsDbMain.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, "", "", "", "", "", clsEnum.e_db_kind.none)

            ' Holds the index of the last master row, so it is -1 when the master table is empty.
            intRowMaxCount = dtData.Rows.Count - 1

            ' Items fill down one group and then wrap to the next; with 16 rows, index 15 goes to
            ' row 15 in column 0, index 16 goes to row 0 in column 3, and index 17 goes to row 1
            ' in column 3.
            For intCountI = 0 To dtData.Rows.Count - 1
                'スプレッドの列数を上回っている場合
                If intCountI Mod Prp_RowCnt = 0 Then
                    intLstRow = 0
                    'スプレッド１周目以降は、列数をカウントアップする
                    If intCountI <> 0 Then
                        intLstCol = intLstCol + 3
                    End If
                End If
                ' The code goes in the group's first column and the name in the second; subSetData
                ' and subGetVal later read this code column to find items.
                spdList.subSetText(intLstRow, intLstCol, dtData.Rows(intCountI)("アレルギー項目コード"))
                spdList.subSetText(intLstRow, intLstCol + 1, dtData.Rows(intCountI)("アレルギー項目名"))

                intLstRow = intLstRow + 1
            Next
        End Using

        ' Starts focus on the name cell of the first item.
        spdList.subSetActiveCell(0, 1, clsEnum.e_focus_set.fcs_none)
        spdList.subSetExecFlg(False)

    End Sub

    ''' <summary>
    ''' Click handler that cycles the mark of an item, then raises evtCellClick so the host can
    ''' react to the change.
    ''' </summary>
    Private Sub spdClickMark(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick

        Dim strGet As String

        spdList.subSetExecFlg(True)

        strGet = ""
        Select Case prm_intCol
            ' These columns are the mark cells of the first four groups, because they sit at 2
            ' plus a multiple of 3.
            Case 2, 5, 8, 11
                'コードに表示文字がある場合
                If spdList.fncGetText(prm_intRow, prm_intCol - 1, True) <> "" Then
                    Dim strCell As String = spdList.fncGetText(prm_intRow, prm_intCol, True)

                    ' Cycle order: ○ becomes △, △ becomes blank, and blank becomes ○; any other
                    ' text falls through and is cleared, because strGet stays "".
                    If strCell = AL_MK_ALLERGIE Then
                        strGet = AL_MK_CONTAMINATION

                    ElseIf strCell = AL_MK_CONTAMINATION Then
                        strGet = AL_MK_NONALLERGIE

                    ElseIf strCell = AL_MK_NONALLERGIE Then
                        strGet = AL_MK_ALLERGIE

                    End If

                    spdList.subSetText(prm_intRow, prm_intCol, strGet)
                    RaiseEvent evtCellClick()
                End If
        End Select

        spdList.subSetExecFlg(False)

    End Sub

    ''' <summary>
    ''' Double-click applies the same mark cycle as a click, but does not raise evtCellClick.
    ''' </summary>
    Private Sub spdCellDoubleClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellDoubleClick

        Dim strGet As String

        spdList.subSetExecFlg(True)

        strGet = ""
        Select Case prm_intCol
            Case 2, 5, 8, 11
                'コードに表示文字がある場合
                If spdList.fncGetText(prm_intRow, prm_intCol - 1, True) <> "" Then
                    Dim strCell As String = spdList.fncGetText(prm_intRow, prm_intCol, True)

                    If strCell = AL_MK_ALLERGIE Then
                        strGet = AL_MK_CONTAMINATION

                    ElseIf strCell = AL_MK_CONTAMINATION Then
                        strGet = AL_MK_NONALLERGIE

                    ElseIf strCell = AL_MK_NONALLERGIE Then
                        strGet = AL_MK_ALLERGIE

                    End If

                    spdList.subSetText(prm_intRow, prm_intCol, strGet)
                End If
        End Select

        spdList.subSetExecFlg(False)

    End Sub

    ''' <summary>
    ''' Arms pri_enter_flg when editing ends on the spread's last row, so the following cell entry
    ''' can redirect focus.
    ''' </summary>
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Dim intRow As Integer

        intRow = spdList.fncGetActiveRowIndex()

        If spdList.Prp_RowCnt = intRow + 1 Then
            pri_enter_flg = True
        Else
            pri_enter_flg = False
        End If

    End Sub

    ''' <summary>
    ''' When armed, overrides where focus lands. Row 0 beyond the last mark column goes to (0,2);
    ''' otherwise a code or name column is shifted by its offset. For example, column 4 has offset 1
    ''' and moves to 5, and column 3 has offset 0 and stays put.
    ''' </summary>
    Private Sub spdList_evtEnterCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtEnterCell
        Dim intCol As Integer
        Dim intRow As Integer

        If pri_enter_flg = True Then
            If prm_intRow = 0 And prm_intCol > ((_Prp_ColCnt - 1) * 3) + 2 Then
                spdList.subSetActiveCell(0, 2, clsEnum.e_focus_set.fcs_none)
            Else
                intRow = prm_intRow
                intCol = prm_intCol Mod 3
                If intCol <> 2 Then
                    ' On the spread's last column, the row is pinned to the last row and the
                    ' column is computed from prm_intCol-1 instead.
                    If prm_intCol = spdList.Prp_ColCnt - 1 Then
                        intRow = spdList.Prp_RowCnt - 1
                        intCol = (prm_intCol - 1) + intCol
                    Else
                        intCol = prm_intCol + intCol
                    End If
                Else
                    intCol = prm_intCol
                End If
                spdList.subSetActiveCell(intRow, intCol, clsEnum.e_focus_set.fcs_none)
            End If
        End If

        ' The flag is cleared on every entry, so one Enter affects at most one cell move.
        pri_enter_flg = False
    End Sub

    Private Sub spdList_KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyDown
        Dim intRow As Integer
        Dim intCol As Integer

        intRow = spdList.fncGetActiveRowIndex()
        intCol = spdList.fncGetActiveColIndex()

        ' Only Enter on the last row arms the flag; any other key, or Enter elsewhere, disarms it.
        If e.KeyCode = Keys.Enter AndAlso spdList.Prp_RowCnt = intRow + 1 Then
            ' On the last row, Enter in the spread's last column also jumps focus back to column 0
            ' of the same row.
            If spdList.Prp_ColCnt = intCol + 1 Then
                spdList.subSetActiveCell(intRow, 0, clsEnum.e_focus_set.fcs_none)
            End If

            pri_enter_flg = True
        Else
            pri_enter_flg = False
        End If
    End Sub

    ''' <summary>
    ''' Blanks the mark column of each of the _Prp_ColCnt groups across all rows, leaving codes and
    ''' names as loaded.
    ''' </summary>
    Public Sub subMarkCls()
        Dim intRow As Integer
        Dim intColDelCount As Integer

        intColDelCount = 2

        spdList.subSetExecFlg(True)


        For intCount As Integer = 1 To _Prp_ColCnt
            For intRow = 0 To _Prp_RowCnt - 1
                spdList.subSetText(intRow, intColDelCount, "")
            Next

            intColDelCount = intColDelCount + 3
        Next

        spdList.subSetExecFlg(False)

    End Sub

    ''' <summary>
    ''' アレルギー情報をセットする
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <remarks></remarks>
    Public Sub subSetData(ByVal prm_dtRow As DataRow)

        ' Scans rows first and groups second, comparing each code cell with the DataRow's
        ' アレルギー項目コード; the first match gets ○ for en_alr_kbn_alr or △ for en_alr_kbn_kansen.
        Try
            Dim intCol As Integer = 0
            Dim intAlCD As Integer
            Dim eAlKbn As clsEnum.e_alr_kbn

            spdList.subSetExecFlg(True)

            '行（項目データ）数分処理する
            For intRow_Cnt As Integer = 0 To _Prp_RowCnt - 1

                '列（セットデータ）数分処理する
                For intCol_Cnt As Integer = 0 To _Prp_ColCnt - 1

                    With spdList
                        intCol = intCol_Cnt * 3
                        intAlCD = .fncGetValue(intRow_Cnt, intCol, True)

                        If Not IsNothing(intAlCD) AndAlso intAlCD = prm_dtRow.Item("アレルギー項目コード") Then

                            ' Moves from the group's code column to its mark column, two to the
                            ' right.
                            intCol = intCol + 2
                            eAlKbn = CType(prm_dtRow.Item("アレルギー区分"), clsEnum.e_alr_kbn)

                            Select Case eAlKbn

                                Case clsEnum.e_alr_kbn.en_alr_kbn_alr
                                    .subSetText(intRow_Cnt, intCol, "○")
                                Case clsEnum.e_alr_kbn.en_alr_kbn_kansen
                                    .subSetText(intRow_Cnt, intCol, "△")

                            End Select

                            ' Stops after the first matching code even when the category is
                            ' neither value, so only one cell changes per call; Finally still
                            ' runs.
                            Return

                        End If
                    End With

                Next

            Next


        Catch exThrow As clsShard.ThrowException
            ' A ThrowException already raised below gets this method added to its route and is
            ' rethrown; any other exception is wrapped in a new ThrowException.
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            Me.spdList.subSetExecFlg(False)
        End Try


    End Sub

    ''' <summary>
    ''' 入力されたアレルギー情報を取得する
    ''' </summary>
    ''' <param name="prm_List"></param>
    ''' <remarks></remarks>
    Public Sub subGetVal(ByRef prm_List As Hashtable)

        ' Collects every non-blank mark into prm_List, keyed by the integer code in the same
        ' group, with the category enum's numeric value as the entry.
        Try
            Dim intCnt As Integer = 0
            Dim intAlCD As Integer
            Dim strAlRank As String

            '行（項目データ）数分処理する
            For intRow_Cnt As Integer = 0 To _Prp_RowCnt - 1

                '列（セットデータ）数分処理する
                For intCol_Cnt As Integer = 0 To _Prp_ColCnt - 1

                    strAlRank = spdList.fncGetText(intRow_Cnt, intCol_Cnt * 3 + 2, True)

                    ' Blank marks add nothing, and existing entries in prm_List are neither
                    ' removed nor cleared, so callers pass an empty table to get only the current
                    ' marks.
                    If strAlRank.Length > 0 Then

                        intAlCD = spdList.fncGetValue(intRow_Cnt, intCol_Cnt * 3, True)

                        ' Marks other than ○ and △ are skipped; a code that appears twice keeps
                        ' the value written last.
                        Select Case strAlRank

                            Case AL_MK_ALLERGIE
                                prm_List(intAlCD) = Int32.Parse(clsEnum.e_alr_kbn.en_alr_kbn_alr)
                            Case AL_MK_CONTAMINATION
                                prm_List(intAlCD) = Int32.Parse(clsEnum.e_alr_kbn.en_alr_kbn_kansen)

                        End Select

                    End If

                    intCnt = intCnt + 1

                Next

            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '---------------------------------------------------------------------------------
    '機能：     列数のセットゲット
    '戻値：      値
    '機能説明：  列数のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("列数を取得・設定します。"), _
     DefaultValue(pri_conColCnt)> _
    Public Property Prp_ColCnt() As Integer
        Get
            ' Group count, used by subSetInit, subMarkCls, subSetData, subGetVal and the
            ' cell-entry check.
            Return _Prp_ColCnt
        End Get
        Set(ByVal Value As Integer)
            ' Setting a property stores the value and repaints, but does not rebuild the spread;
            ' the new value only affects layout when subSetInit runs again.
            _Prp_ColCnt = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_ColCnt As Integer

    '---------------------------------------------------------------------------------
    '機能：      行数のセットゲット
    '戻値：      値
    '機能説明：  行数のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("行数を取得・設定します。"), _
        DefaultValue(pri_conRowCnt)> _
    Public Property Prp_RowCnt() As Integer
        Get
            ' Rows per group; it sets the wrap point when master items are filled and the
            ' row-height divisor in subSetInit.
            Return _Prp_RowCnt
        End Get
        Set(ByVal Value As Integer)
            _Prp_RowCnt = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_RowCnt As Integer

    '---------------------------------------------------------------------------------
    '機能：      列幅のセットゲット
    '戻値：      値
    '機能説明：  列幅のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("列１（チェックボックス）の幅を取得・設定します。"), _
        DefaultValue(pri_conColWidth1)> _
    Public Property Prp_ColWidth1() As Integer
        Get
            Return _Prp_ColWidth1
        End Get
        Set(ByVal Value As Integer)
            _Prp_ColWidth1 = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_ColWidth1 As Integer

    '---------------------------------------------------------------------------------
    '機能：      列幅のセットゲット
    '戻値：      値
    '機能説明：  列幅のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("列２（栄養価名）の幅を取得・設定します。"), _
        DefaultValue(pri_conColWidth2)> _
    Public Property Prp_ColWidth2() As Integer
        Get
            ' Width given to each group's name column by subSetInit.
            Return _Prp_ColWidth2
        End Get
        Set(ByVal Value As Integer)
            _Prp_ColWidth2 = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_ColWidth2 As Integer


    '---------------------------------------------------------------------------------
    '機能：      列幅のセットゲット
    '戻値：      値
    '機能説明：  列幅のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("列３（栄養価）の幅を取得・設定します。"), _
        DefaultValue(pri_conColWidth3)> _
    Public Property Prp_ColWidth3() As Integer
        Get
            ' Width given to each group's mark column by subSetInit.
            Return _Prp_ColWidth3
        End Get
        Set(ByVal Value As Integer)
            _Prp_ColWidth3 = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_ColWidth3 As Integer

    '---------------------------------------------------------------------------------
    '機能：      列幅のセットゲット
    '戻値：      値
    '機能説明：  列幅のセットゲットを行う
    '引数：      無し
    '備考：
    '---------------------------------------------------------------------------------
    <Description("列４（単位名）の幅を取得・設定します。"), _
        DefaultValue(pri_conColWidth4)> _
    Public Property Prp_ColWidth4() As Integer
        Get
            Return _Prp_ColWidth4
        End Get
        Set(ByVal Value As Integer)
            _Prp_ColWidth4 = Value
            Invalidate()
        End Set
    End Property

    Private _Prp_ColWidth4 As Integer

End Class
