' Builds a picture menu, one sheet per menu date, from actual-menu dish rows: the date, one dish
' image and the numbered dish names. subSetCondition must run first. The facility, branch and date
' range it stores in pri_srtCdtn feed the WHERE clause and the header. fncOvrInitBefore fixes the
' detail start row at 25. subOvrDataSet compares the row counter with that row to decide when the
' date and image are due and where a new name column begins.
Imports Microsoft.VisualBasic
Imports System.Data
Imports AdvanceSoftware.VBReport7

''' <summary>帳票表示クラス（各種帳票で継承する必要がある）</summary>
''' <summary>
''' Picture menu report: one sheet per menu date, holding the date, one dish image and the day's
''' dish names numbered in columns of six.
''' </summary>
Public Class clsPrintVisualKon
    Inherits clsBasePrint
#Region "列挙"
    ''' <summary>データ開始行</summary>
    Private Enum c_list
        ''' <summary>ヘッダ部の開始行</summary>
        row_start_header = 1
        ''' <summary>明細部の開始行</summary>
        row_start_item = 25
        ''' <summary>行最大（２行タイトル）</summary>
        row_max = 6
    End Enum
    ''' <summary>１行目のデータが出力される列位置</summary>
    Private Enum c_list1_col
        ''' <summary>料理名</summary>
        ryo_nm = 3
        ''' <summary>料理名スパン</summary>
        ryo_nm_span = 2

    End Enum
#End Region

#Region "構造体"
    ''' <summary>
    ''' Conditions kept from subSetCondition for the query and the header.
    ''' </summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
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
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_strSchoolNm">施設名</param>
    ''' <param name="prm_intEdaNo">献立枝番</param>
    ''' <param name="prm_strEdaNm">献立枝番名称</param>
    ''' <param name="prm_strDateS">対象期間開始</param>
    ''' <param name="prm_strDateE">対象期間終了</param>
    ''' <remarks>帳票に必要なパラメータがクラスの構造上設定できない場合に使用する（タイミングの関係上、実行時に必要なパラメータ）</remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String _
            , ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String _
            , ByVal prm_strDateS As String, ByVal prm_strDateE As String)


        ' Stored as given; the dates reach the WHERE clause unchanged.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm


        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm


        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
    End Sub
#End Region

#Region "protectedメソッド"
    ''' <summary>
    ''' Row 25 becomes the detail start row, which subOvrDataSet uses both as the trigger for date
    ''' and image and as the row each new name column restarts from.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'クラス初期化前処理で初期設定（フォーム上で設定するよりSQLが1回減る）

            'クラス内でも設定している
            MyBase.subSetRowStart(c_list.row_start_item)

            Return True

        Catch exThro As clsShard.ThrowException
            ' A ThrowException gets this class and method added to its path and is rethrown; any
            ' other exception is wrapped with the same location.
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
            ' The WHERE clause for T_献立実績料理 is built from the facility, branch and date range
            ' only; no time division or meal type is passed.
            Dim strWhere As String = ""

            'WHERE句の取得
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績料理", _
            pri_srtCdtn.srtSchool.intNo, _
            pri_srtCdtn.srtEda.intNo, _
            pri_srtCdtn.srtDate.strS, _
            pri_srtCdtn.srtDate.strE)

            '対比表のデータ取得
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_jsk, , strWhere)


        Catch exThro As clsShard.ThrowException
            exThro.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            '呼び出し元に引き継ぐ
            Throw

        Catch ex As Exception
            '予想外のエラー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function
    ''' <summary>
    ''' Title at column 6 and seal frame at column 12 on row 1; branch, facility and print date at
    ''' columns 4, 13 and 15 on row 3.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer = 1

            '共通タイトル
            MyBase.subHeadItemSetTitle(6, intRow)

            intRow = 3

            '枝番
            MyBase.subHeadItemSetItem(4, intRow, pri_srtCdtn.srtEda.strNm)

            '施設名称
            MyBase.subHeadItemSetItem(13, intRow, pri_srtCdtn.srtSchool.strNm)

            '出力日
            MyBase.subHeadItemSetPrintDate(15, intRow)

            '押印枠
            MyBase.subHeadItemSetOuin(12, 1)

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
            Dim intColStart As Integer
            Dim intMealCount As Integer
            Dim strOperation As String
            Dim strDate As String = ""
            Dim strDateOld As String = ""
            Dim drData As DataRow

            '１レコードずつ出力処理
            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                drData = prm_dt.Rows(ii)
                strDate = drData.Item("献立日").ToString

                ' A date change restarts the numbering at 1 and the name column at 3, and from the
                ' second date on it opens a new sheet first; the row counter is not reset here.
                If strDate <> strDateOld Then

                    '新しい日付時

                    If strDateOld <> "" Then

                        'シート追加
                        subNewPage("Sheet1")

                    End If

                    '料理件数の初期化
                    intMealCount = 0
                    '出力列開始位置初期化
                    intColStart = 3

                End If

                ' This check comes before the column move below, so when the seventh dish resets
                ' the counter to the start row, the date and image are not written again.
                If pro_intRowCnt = fncGetRowStart() Then

                    '新しい書式か新しい料理日付時は日付出力
                    intOperation = 3
                    strOperation = pro_clsDate.fncGetYmdJp(strDate, True)
                    Call subDataItemSet(1, intOperation, strOperation)

                    'イメージ設定
                    strOperation = drData.Item("イメージファイル").ToString()
                    ' The image path is taken from the row being processed when the check passes.
                    subDataItemSetImageRyori(3, 7, 7, 23, strOperation)

                End If

                ' Example with 14 dishes and start row 25: dishes 1–6 go to column 3, rows 25–30;
                ' dishes 7–12 go to column 5, rows 25–30; dishes 13–14 go to column 7, rows 25–26.
                ' The zero test keeps the first dish in column 3.
                If Not intMealCount = 0 And intMealCount Mod 6 = 0 Then
                    '６件ごとに出力列を移動
                    intColStart = intColStart + 2
                    pro_intRowCnt = fncGetRowStart()
                End If

                '料理名称出力
                strOperation = intMealCount + 1 & "." & drData.Item("料理名").ToString
                ' Each name carries its 1-based number for the day, such as "7." before the
                ' seventh.
                Call subDataItemSet(intColStart, pro_intRowCnt, strOperation)

                'カウントアップ
                intMealCount = intMealCount + 1
                pro_intRowCnt = pro_intRowCnt + 1

                '退避
                strDateOld = strDate

                ' Cancelling ends the loop, and the method returns normally with the sheets
                ' written so far.
                If Not fncPrgrsBarCountUp() Then
                    Exit For
                End If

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

#End Region
#End Region

End Class
