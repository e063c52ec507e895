' Builds a twelve-month report of payments per vendor, one row per vendor with one column per
' month and a grand-total row below. subSetCondition turns a year-month range into a full date
' range for the base query and keeps the raw year-month strings. fncOvrInitBefore reads those
' strings and fills pri_Month and pri_MonthVal, so it must run after subSetCondition. subSummary
' then uses pri_Month to drop each row's amount and tax into a month slot. subOutputData writes
' the per-month amounts and the totals.
Option Strict On

''' <summary>
''' 業者毎学校支払状況（月別）Class
''' </summary>
''' <remarks></remarks>
Public Class clsPrintGyoShiharaiKei_Y
    Inherits clsPrintGyoShiharaiKei_M

    '---------------------------------------------------------------------------
    'データセット
    '---------------------------------------------------------------------------

    '月取得件数
    Private Const pri_conMonthMax As Integer = 11

    '年月と月位置の対応
    Private pri_Month As New Hashtable
    '月の一覧
    Private pri_MonthVal As New ArrayList

#Region "列挙体 c_list"
    ''' <summary>
    ''' 列挙体 一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list As Integer
        ''' <summary>ヘッダー開始行</summary>
        row_start_header = 1
        ''' <summary>ヘッダー開始行 納品月</summary>
        row_start_header_m = 5
        ''' <summary>納品明細</summary>
        row_start_item = 6
        ''' <summary>最大行数</summary>
        row_max = 39
    End Enum
#End Region

#Region "列挙体 c_list_col"
    ''' <summary>
    ''' 列挙体 一覧列定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_col As Integer
        ''' <summary>業者コード</summary>
        gyo_cd = 1
        ''' <summary>業者名</summary>
        gyo_nm = 2

        ''' <summary>月開始</summary>
        month_start = 3
        ''' <summary>列間隔</summary>
        month_span = 2

        ''' <summary>合計</summary>
        total = 27
    End Enum
#End Region

    'コンストラクタ
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The page row limit is set after the base constructor, so this class's row_max replaces
        ' whatever the base stored in pro_intRowMax.
        MyBase.New(prm_form)

        '1ページ行数
        pro_intRowMax = CInt(c_list.row_max)
    End Sub

    ''' <summary>
    ''' 条件設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intGyoCdS As Integer, ByVal prm_intGyoCdE As Integer)
        Dim strDateE As String
        ' A yyyyMM start value gains day 01, which makes it the first day of the start month for
        ' the date-range condition.
        Dim strDateS As String = prm_strDateS & "01"

        '終了月の末日
        strDateE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDateE, clsEnum.e_date_type.text, "yyyyMMdd"))

        '期間指定の条件設定（支払は実績の納品で集計）
        Call subSetCondition(prm_intSchoolNo, prm_strSchoolNm, prm_intEdaNo, prm_strEdaNm, strDateS, strDateE, prm_intGyoCdS, prm_intGyoCdE, clsEnum.e_kon_kind.jisseki)

        ' The raw yyyyMM strings are kept apart from the day-level range because fncOvrInitBefore
        ' builds the month columns from them.
        pro_srtCdtn.srtDate_YM.strS = prm_strDateS
        pro_srtCdtn.srtDate_YM.strE = prm_strDateE
    End Sub

    ''' <summary>
    ''' 前準備
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            '開始行設定
            subSetRowStart(CInt(c_list.row_start_item))

            '納品月モジュール用変数初期化
            pro_clsPrintFunc.subSetMonthInfo(pro_srtCdtn.srtDate_YM.strS, pro_srtCdtn.srtDate_YM.strE, pri_conMonthMax, pri_Month, pri_MonthVal)

            ' Reaching this return means the start row is set and the month tables are filled,
            ' which subSummary and subOvrHeadItemSet depend on.
            Return True
        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method added to its path and is rethrown as is;
            ' any other exception is wrapped below. The other methods use the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー部分設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim intRet As Integer
        Dim intRow As Integer

        Try
            '捺印欄1行目
            intRow = CInt(c_list.row_start_item) - 5
            ' Row 6 minus 5 gives row 1, and column 3 plus 4 gives column 7, which is where the
            ' seal area starts.
            Call subHeadItemSetTitle(CInt(c_list_col.month_start) + 4, intRow, "")

            ' Row 6 minus 3 gives row 3 for the title line; the columns below are fixed sheet
            ' positions.
            intRow = CInt(c_list.row_start_item) - 3
            'ページ見出し行
            Dim strPgTitle As String = fncGetYmdJp(pro_srtCdtn.srtDate_YM, False, False)
            Call subHeadItemSetItem(1, intRow, strPgTitle)
            Call subHeadItemSetItem(3, intRow, pro_srtCdtn.srtEda.strNm)
            Call subHeadItemSetItem(23, intRow, pro_srtCdtn.srtSchool.strNm)
            Call subHeadItemSetPrintDate(27, intRow)
            Call subHeadItemSetPage(28, intRow)
            Call subHeadItemSetOuin(22, 1, 0, 0)

            '月見出し設定
            intRow = CInt(c_list.row_start_header_m)

            Dim intCol As Integer = CInt(c_list_col.month_start)
            Dim strVal As String

            ' Each value in pri_MonthVal becomes a heading such as "4月". Starting at column 3 and
            ' stepping by 2 matches month_span, so each heading sits over the column that
            ' subOutputData fills.
            For Each intRet In pri_MonthVal
                strVal = intRet & "月"
                Call subHeadItemSetItem(intCol, intRow, strVal)
                intCol += 2
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷データクラス作成
    ''' </summary>
    ''' <param name="prm_dtRow">印刷対象行</param>
    ''' <returns>印刷データクラス</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncCreatePrintInfo(ByVal prm_dtRow As DataRow) As clsPrintGyoShiharaiKei_M.srtPrintInfo
        Try
            Dim srtRet As New clsPrintGyoShiharaiKei_M.srtPrintInfo

            With srtRet
                '業者コード
                .intGyoCd = fncGetGyoCd(prm_dtRow)
                '業者名
                .strGyoNm = prm_dtRow.Item("業者名").ToString

                'データ項目準備
                ReDim .decKingaku_M(11)
                ' Both arrays have upper bound 11, so each holds 12 slots, indexed 0 to 11. These
                ' are the indices that pri_Month yields and that subOutputData loops over.
                ReDim .decTax_M(11)
            End With

            Return srtRet
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 印刷データクラス積算処理
    ''' </summary>
    ''' <param name="prm_dtRow">印刷対象行</param>
    ''' <param name="prm_srtPrintInfo">印刷データクラス</param>
    ''' <param name="prm_decKingaku">金額</param>
    ''' <param name="prm_decTax">消費税額</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSummary(ByVal prm_dtRow As DataRow, ByRef prm_srtPrintInfo As clsPrintGyoShiharaiKei_M.srtPrintInfo, ByVal prm_decKingaku As Decimal, ByVal prm_decTax As Decimal)
        Try
            Dim strKey As String
            Dim intCol As Integer

            '月取得
            strKey = prm_dtRow.Item("献立日").ToString.Substring(0, 6)
            ' The first six characters of 献立日 form the yyyyMM key. If a value is shorter than six
            ' characters, or its month has no entry in pri_Month, the Substring call or
            ' Integer.Parse throws. The error then leaves this method as a ThrowException.
            intCol = Integer.Parse(CStr(pri_Month.Item(strKey)))

            '金額加算
            With prm_srtPrintInfo
                ' The row's amount and tax are summed in separate arrays. Rounding is applied only
                ' once per month, in subOutputData, and not to each row.
                .decKingaku_M(intCol) += prm_decKingaku
                .decTax_M(intCol) += prm_decTax
            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷データ出力
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOutputData()
        Dim srtWork As clsPrintGyoShiharaiKei_M.srtPrintInfo
        Dim intCol As Integer
        Dim decWrk As Decimal

        Dim decTotalH As Decimal
        Dim decTotalT As Decimal
        Dim decTotal As Decimal

        Try
            ' This array holds the per-month totals across all vendors for the grand-total row.
            ' Its upper bound of 11 gives the same 12 slots as each vendor's arrays.
            Dim decTotalM(11) As Decimal

            'データ出力
            For Each srtWork In pro_ListPrintInfo
                ' decTotal is reset for each vendor so that each row total covers only that
                ' vendor's months.
                decTotal = 0

                'コード
                subDataItemSet(CInt(c_list_col.gyo_cd), pro_intRowCnt, srtWork.intGyoCd)
                '業者名
                subDataItemSet(CInt(c_list_col.gyo_nm), pro_intRowCnt, srtWork.strGyoNm)

                intCol = CInt(c_list_col.month_start)

                ' The loop runs from 0 to pri_conMonthMax (11), which is 12 months. Month index i
                ' goes to column 3 + 2i, so index 0 is column 3 and index 11 is column 25. The
                ' total goes in column 27.
                For intRowWrk As Integer = 0 To pri_conMonthMax
                    '端数処理
                    decTotalH = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, srtWork.decKingaku_M(intRowWrk))
                    ' The amount is rounded with the sisyagonyu mode and the tax with the kirisute
                    ' mode, each per month, before they are added. Row totals and column totals
                    ' therefore sum values that are already rounded and match the printed cells.
                    decTotalT = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, srtWork.decTax_M(intRowWrk))
                    decWrk = decTotalH + decTotalT

                    '金額（税込み）
                    subDataItemSet(intCol, pro_intRowCnt, decWrk)
                    '計積算
                    decTotal += decWrk
                    ' The same rounded value is added to the vendor's row total and to the month's
                    ' column total. This keeps the grand-total row consistent with the vendor
                    ' rows.
                    decTotalM(intRowWrk) += decWrk
                    intCol += CInt(c_list_col.month_span)

                Next

                '計
                subDataItemSet(CInt(c_list_col.total), pro_intRowCnt, decTotal)

                ' Each vendor moves output down one row, so the total row lands directly under the
                ' last vendor. With no vendors, it lands on the current pro_intRowCnt.
                pro_intRowCnt += 1
            Next

            '--------------------------
            '計行出力
            '--------------------------
            intCol = CInt(c_list_col.gyo_nm)
            subCellAlignHzn(intCol, pro_intRowCnt, intCol, pro_intRowCnt, clsEnum.e_alm_hzn.center)
            subDataItemSet(intCol, pro_intRowCnt, "合　　　計")

            'データ
            intCol = CInt(c_list_col.month_start)
            decTotal = 0

            ' The grand total in column 27 is the sum of the twelve column totals. It equals the
            ' sum of the vendor row totals because both add the same rounded values.
            For intRowWrk As Integer = 0 To pri_conMonthMax
                decWrk = decTotalM(intRowWrk)
                Call subDataItemSet(intCol, pro_intRowCnt, decWrk)
                decTotal += decWrk
                intCol += CInt(c_list_col.month_span)
            Next

            '計
            subDataItemSet(CInt(c_list_col.total), pro_intRowCnt, decTotal)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
