' Lays out a cooking timetable with one sheet per menu date from planned-menu dish rows, then
' writes the chosen work start time back to the facility record. subSetCondition must run before
' output. The facility, branch, date range and start hour and minute it stores in pri_srtCdtn feed
' the WHERE clause, the header and the final UPDATE. The overrides set the detail start row, fetch
' the rows, draw a header with five hourly slots, and write the dish names six rows apart,
' trimming each sheet's unused ruled rows.
Imports Microsoft.VisualBasic
Imports System.Data
Imports AdvanceSoftware.VBReport7

''' <summary>帳票表示クラス（各種帳票で継承する必要がある）</summary>
''' <summary>
''' Cooking timetable: one sheet per menu date, with dish names down column 1 six rows apart and
''' five hourly slots from the work start time. After output, the start time is saved for the
''' facility.
''' </summary>
Public Class clsPrintSagyouKoutei
    Inherits clsBasePrint

#Region "列挙"
    ''' <summary>データ開始行</summary>
    Private Enum c_list
        ''' <summary>ヘッダ部の開始行</summary>
        row_start_header = 1
        ''' <summary>明細部の開始行</summary>
        row_start_item = 8
        ''' <summary>行最大（２行タイトル）</summary>
        row_max = 6
        ''' <summary>行のスパン</summary>
        row_span = 6
        ''' <summary>料理列の行間隔</summary>
        row_ryo_max = 12
        ''' <summary>列の間隔</summary>
        col_max = 23
    End Enum

    ''' <summary>１行目のデータが出力される列位置</summary>
    Private Enum c_list1_col
        ''' <summary>タイトル</summary>
        title = 1
        ''' <summary>枝番</summary>
        eda = 3
        ''' <summary>施設名</summary>
        school = 19
        ''' <summary>出力日</summary>
        printymd = 23
        ''' <summary>押印枠</summary>
        ouin = 15
        ''' <summary>献立日</summary>
        konday = 1
        '作業開始時間
        starthour = 4
        ''' <summary>料理名</summary>
        ryo_nm = 1


    End Enum

#End Region

#Region "構造体"
    ''' <summary>
    ''' Holds the conditions between subSetCondition and output; the start hour and minute shape the
    ''' header time slots and are saved by subUpdateTime.
    ''' </summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public intStartHour As Integer
        Public intStartMin As Integer

    End Structure

#Region "画面上のリスト表示設定"
#End Region

#End Region

#Region "変数"
#End Region

#Region "工業Activeオブジェクト"
#End Region

#Region "プロパティ（public)"
#End Region

#Region "プロパティ（private)"
    ''' <summary>条件保持</summary>
    Private pri_srtCdtn As srtCdtn
#End Region

#Region "プロパティ（preotected）"
#End Region

#Region "protected変数"
#End Region

#Region "メソッド（private)"
#End Region

#Region "メソッド（preotected）"

#End Region

#Region "メソッド"
#Region "publicメソッド"

    ''' <summary>コンストラクタ</summary>
    ''' <param name="prm_form">帳票表示フォーム</param>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>パラメータ設定（動的パラメータ）</summary>
    ''' <param name="prm_strDateS">対象期間開始</param>
    ''' <param name="prm_strDateE">対象期間終了</param>
    ''' <remarks>帳票に必要なパラメータがクラスの構造上設定できない場合に使用する（タイミングの関係上、実行時に必要なパラメータ）</remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String _
        , ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String _
        , ByVal prm_strDateS As String, ByVal prm_strDateE As String _
        , ByVal prm_intStartHour As Integer, ByVal prm_intStartMin As Integer _
        )


        ' Values are stored as given, with no range check; the header arithmetic gives clock times
        ' only for a minute of 0–59 and an hour of 0–23.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm


        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm


        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intStartHour = prm_intStartHour
        pri_srtCdtn.intStartMin = prm_intStartMin

    End Sub
#End Region

#Region "protectedメソッド"
    ''' <summary>
    ''' Sets the detail start row to c_list.row_start_item (8) before the base class initialises;
    ''' subOvrDataSet compares the row counter with fncGetRowStart against that row.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'クラス初期化前処理で初期設定（フォーム上で設定するよりSQLが1回減る）

            'クラス内でも設定している
            MyBase.subSetRowStart(c_list.row_start_item)

            Return True

        Catch exThro As clsShard.ThrowException
            ' A ThrowException raised lower down gets this class and method added to its call path
            ' and is rethrown unchanged; any other exception is wrapped in a new ThrowException
            ' that carries the same location.
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Function

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strSqlWhere As String = ""
            Dim strWhere As String

            ' String.Format fills the placeholders in this order: facility number, the base-class
            ' time division, the base-class meal type, branch number, then the start and end
            ' dates. The dates are quoted as text, and BETWEEN includes both ends.
            strWhere = "T_献立予定料理.施設番号 = {0} " & Environment.NewLine
            strWhere = strWhere & "AND T_献立予定料理.時間区分 = {1} " & Environment.NewLine
            strWhere = strWhere & "AND T_献立予定料理.食種区分 = {2} " & Environment.NewLine
            strWhere = strWhere & "AND T_献立予定料理.献立枝番 = {3} " & Environment.NewLine
            strWhere = strWhere & "AND T_献立予定料理.献立日 BETWEEN '{4}' AND '{5}' " & Environment.NewLine

            strSqlWhere = String.Format(strWhere _
            , pri_srtCdtn.srtSchool.intNo _
            , pro_timeKbn _
            , pro_shokushuKbn _
            , pri_srtCdtn.srtEda.intNo _
            , pri_srtCdtn.srtDate.strS _
            , pri_srtCdtn.srtDate.strE)

            '献立予定料理のデータ取得
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, , strSqlWhere)


        Catch exThro As clsShard.ThrowException
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer = 0
            Dim intTime As Integer = 0
            Dim strStartTime As String
            Dim strAfterHalfHour As String '30分後
            Dim strStartTimeHalf As String = ""
            Dim intStartHourAfter As Integer = 0 '開始時刻（時間経過後の）

            intRow = 1

            '共通タイトル・押印枠
            Call MyBase.subHeadItemSetTitle(c_list1_col.title, intRow)
            Call MyBase.subHeadItemSetOuin(c_list1_col.ouin, intRow)

            intRow = 3
            '出力日
            MyBase.subHeadItemSetPrintDate(c_list1_col.printymd, intRow)
            '献立枝番
            MyBase.subHeadItemSetItem(c_list1_col.eda, intRow, pri_srtCdtn.srtEda.strNm)
            '施設名称
            MyBase.subHeadItemSetItem(c_list1_col.school, intRow, pri_srtCdtn.srtSchool.strNm)

            ' Row 7 is the time scale; the minute stays the same for the whole row, so only the
            ' hour changes from slot to slot.
            intRow = 7

            '開始時刻（分）設定
            strStartTime = pri_srtCdtn.intStartMin.ToString("00")
            '30分後の分設定
            strAfterHalfHour = CStr(IIf(pri_srtCdtn.intStartMin + 30 < 60, (pri_srtCdtn.intStartMin + 30).ToString("00"), (pri_srtCdtn.intStartMin - 30).ToString("00")))


            ' ii takes 0, 4, 8, 12 and 16, so the five slots start in columns 4, 8, 12, 16 and 20,
            ' each with its half-hour minute two columns to the right. Example: a start of 22:45
            ' gives 22:45, 23:45, 0:45, 1:45 and 2:45, each paired with "15", because 45 + 30
            ' reaches 60 and the minute becomes 45 − 30.
            For ii As Integer = 0 To 19 Step 4

                '時間設定（24時を超えたら翌日の時間）
                intStartHourAfter = CInt(IIf(pri_srtCdtn.intStartHour + intTime < 24, (pri_srtCdtn.intStartHour + intTime).ToString("00"), (pri_srtCdtn.intStartHour + intTime - 24).ToString("00")))

                '各時間の開始時刻を設定
                strStartTimeHalf = intStartHourAfter.ToString() & ":" & strStartTime
                ' The hour goes back through CInt before it is joined, so it loses its leading
                ' zero: 9 shows as "9:45", not "09:45". A single subtraction of 24 is enough,
                ' since at most 4 hours are added to 0–23.
                MyBase.subHeadItemSetItem(ii + 4, intRow, strStartTimeHalf)

                '30分後の分を設定
                MyBase.subHeadItemSetItem((ii + 4) + 2, intRow, strAfterHalfHour)


                intTime = intTime + 1

            Next

        Catch exThro As clsShard.ThrowException
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim intOperation As Integer
            Dim strOperation As String
            Dim strDate As String = ""
            Dim strDateOld As String = ""
            Dim drData As DataRow
            Dim intRowMax As Integer

            Dim intRowCntMax As Integer

            '１レコードずつ出力処理
            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                drData = prm_dt.Rows(ii)
                ' Rows are grouped as they arrive: a new sheet starts whenever 献立日 differs from
                ' the previous row's, so rows of one date must be adjacent to share a sheet.
                strDate = drData.Item("献立日").ToString
                If strDate <> strDateOld Then

                    '新しい日付時

                    If strDateOld <> "" Then

                        'シート追加罫線と時刻を書く
                        subNewPageLine(7, c_list.col_max, c_list.row_max * c_list.row_max, intRowMax)

                        'シート追加
                        subNewPage("Sheet1")

                    End If

                    ' With a start row of 8, a day of 4 dishes deletes rows 44–79 and rules row
                    ' 43, keeping six 6-row blocks. A day of 10 dishes deletes rows 68–79 and
                    ' rules row 67. intRowMax is then reset to dishes × 6 − 1 (23 or 59 here) for
                    ' subNewPageLine when the sheet is closed.
                    intRowCntMax = 0
                    intRowMax = 0

                    '日付でデータが変わったら前回の献立の料理数を最大行として最大行に満たなかった日の料理数までのスパンの罫線を消去
                    If Int32.Parse(CStr(drData("料理数"))) > c_list.row_max Then
                        intRowCntMax = Int32.Parse(CStr(drData("料理数"))) * c_list.row_max + fncGetRowStart
                    Else
                        intRowCntMax = c_list.row_max * c_list.row_max + fncGetRowStart
                    End If

                    ' The deletion always ends 71 rows below the start row.
                    intRowMax = (c_list.row_max * c_list.row_max) * 2 + fncGetRowStart - 1

                    'スパン（行データ列幅）を消去(前提：開始時期区分、開始時間は月単位で変わらない)
                    subRowDelete(intRowCntMax, intRowMax)

                    '罫線を1行戻し、開始を固定（subDataItemSetの前に設定）
                    subSetLineBottom(1, c_list.col_max, intRowCntMax - 1)

                    '献立日変更時に料理数*6-1を保持
                    intRowMax = Int32.Parse(CStr(drData("料理数"))) * c_list.row_max - 1

                End If

                ' The date goes to column 1, row 3, only when the row counter equals the start
                ' row.
                If pro_intRowCnt = fncGetRowStart() Then
                    intOperation = 3
                    strOperation = pro_clsDate.fncGetYmdJp(strDate, True)
                    Call subDataItemSet(1, intOperation, strOperation)


                End If

                Call subDataItemSet(1, pro_intRowCnt, drData.Item("料理名").ToString)


                ' Each dish moves the counter down one 6-row block.
                pro_intRowCnt = pro_intRowCnt + c_list.row_max


                '退避
                strDateOld = strDate

                ' A false return leaves the method at once, so the last sheet's rules are not
                ' drawn and the start time is not saved.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            '最後に罫線を書く
            subNewPageLine(7, c_list.col_max, c_list.row_max * c_list.row_max, intRowMax)

            ' For an empty table the loop is skipped, the rule call above receives intRowMax at
            ' its default of 0, and the start time is still saved.
            subUpdateTime()
        Catch exThro As clsShard.ThrowException
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
#End Region

    Private Sub subUpdateTime()
        '更新時刻
        Try
            Dim strsql() As String 'SQL
            Dim strStartTime As String = ""

            strsql = Nothing

            ' ReDim Preserve on the Nothing array creates a one-element array for fncDbExec.
            ReDim Preserve strsql(0)

            ' The hour and minute become four-character HHMM text; for example, 8 and 5 give
            ' "0805". Only the facility chosen in subSetCondition is updated.
            strStartTime = Int32.Parse(CStr(pri_srtCdtn.intStartHour)).ToString("00") & Int32.Parse(CStr(pri_srtCdtn.intStartMin)).ToString("00")
            strsql(0) = "UPDATE M_施設 SET 作業開始時間 = '" & strStartTime & "'"

            strsql(0) &= " WHERE M_施設.施設番号 = " & pri_srtCdtn.srtSchool.intNo

            pro_clsDb.fncDbExec(strsql)

        Catch exThro As clsShard.ThrowException
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        Finally

        End Try
    End Sub
#End Region

End Class
