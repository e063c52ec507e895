' Builds a printed list that totals food amounts and nutrient values for each food-composition
' code (食品構成コード) over a date range. subSetCondition stores the conditions. fncOvrInitBefore sets
' the first detail row and fills pri_ListShnKsi, pri_intShnKsiCdList, pri_intBaseKozukeNo and the
' output count through fncGetShnKsiInfo. fncOvrGetDataTable then reads pri_intBaseKozukeNo to
' filter the rows, so init has to run before it. subOvrDataSet adds every row into pri_ListShnKsi,
' derives the averages and writes them out through subOutputData, and subOvrPageFormat sizes and
' formats the sheet to pri_intOutputCnt rows.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Public Class clsPrintShnKsiEiyoList
    Inherits clsBasePrint

#Region " 定数 "
    'Row位置
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 8
        ''' <summary>
        ''' Number of detail rows the sheet holds before subOvrPageFormat inserts more; with 40
        ''' output lines, 8 rows are inserted.
        ''' </summary>
        row_max = 32
    End Enum
    ''' <summary>
    ''' Nutrient k is written at column eiyo_start + k * eiyo_interval, so the third nutrient (k =
    ''' 2) lands at 6 + 2 * 3 = 12, and each nutrient spans three columns.
    ''' </summary>
    Protected Enum c_list_col As Integer
        eiyo_start = 6
        eiyo_interval = 3
    End Enum
#End Region

#Region "構造体定義"
    ''' <summary>
    ''' Holds the extraction conditions copied in by subSetCondition; srtShnKsiCd bounds the code
    ''' loop in subOutputData.
    ''' </summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public intKonKind As e_kon_kind
        Public strKonKindNm As String
        Public intZanshoku As e_zanshoku
        Public srtShnKsiCd As CdtnSub_RangeNo

        ''' <summary>
        ''' Stays 0 unless the caller passes a group code; it is handed to fncGetShnKsiInfo as is.
        ''' </summary>
        Public intShnKsiGrpCd As Integer
    End Structure

#End Region

#Region " メンバー変数定義エリア "

    '抽出条件
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Count returned by fncGetShnKsiInfo; it decides how many rows subOvrPageFormat inserts and
    ''' how many rows each nutrient cell block spans.
    ''' </summary>
    Private pri_intOutputCnt As Integer
    ''' <summary>
    ''' Assigned only through the fncGetShnKsiInfo call and read when building the 個付 filter in
    ''' fncOvrGetDataTable.
    ''' </summary>
    Private pri_intBaseKozukeNo As Integer

    '食品構成コード配列
    Private pri_intShnKsiCdList As Integer()

    'データ格納用コレクション
    Private pri_ListShnKsi As Hashtable
#End Region

#Region " コンストラクタ "
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Keyed by integer food-composition code, with clsBasePrint.srtShnKsi values, as
        ' subOutputData reads it.
        pri_ListShnKsi = New Hashtable()
    End Sub
#End Region

#Region "条件設定"
    ''' <summary>
    ''' Only copies the arguments into pri_srtCdtn, so it must be called before printing starts for
    ''' the other methods to see the conditions.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intKonKind As e_kon_kind, ByVal prm_strKonKindNm As String, _
                               ByVal prm_intZanshoku As e_zanshoku, _
                               ByVal prm_intShnKsiCdS As Integer, ByVal prm_intShnKsiCdE As Integer, _
                               Optional ByVal prm_intShnKsiGrpCd As Integer = 0)
        With pri_srtCdtn
            .srtSchool.intNo = prm_intSchoolNo
            .srtSchool.strNm = prm_strSchoolNm

            .srtEda.intNo = prm_intEdaNo
            .srtEda.strNm = prm_strEdaNm

            .srtDate.strS = prm_strDateS
            .srtDate.strE = prm_strDateE

            .intKonKind = prm_intKonKind
            .strKonKindNm = prm_strKonKindNm

            .intZanshoku = prm_intZanshoku

            .srtShnKsiCd.intS = prm_intShnKsiCdS
            .srtShnKsiCd.intE = prm_intShnKsiCdE

            .intShnKsiGrpCd = prm_intShnKsiGrpCd
        End With

    End Sub

#End Region

#Region " 非オーバーライド関数 "

#End Region    '非オーバーライド関数定義エリア終了

#Region " オーバーライド関数 "

    '开始前初期化
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Starting the detail at row_start_item (row 8) leaves rows 1 to 7 for the header lines
        ' written by subOvrHeadItemSet.
        Try

            '印刷集計行カウントのセット
            subSetRowStart(c_list.row_start_item)

            pri_intOutputCnt = pro_clsPrintFunc.fncGetShnKsiInfo( _
                                  pri_srtCdtn.intShnKsiGrpCd, _
                                  pri_srtCdtn.srtSchool.intNo, _
                                  pri_ListShnKsi, _
                                  pri_intShnKsiCdList, _
                                  pri_intBaseKozukeNo, _
                                  pri_srtCdtn.srtShnKsiCd.intS, _
                                  pri_srtCdtn.srtShnKsiCd.intE, _
                                  pro_intEiyoMax)

            Return True

        Catch exptThrow As ThrowException
            ' A ThrowException gets this method added to its path and is rethrown; any other
            ' exception is wrapped in a new ThrowException carrying the same class and method
            ' names.
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    '明细数据读取
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            ' The 実績 kind reads the 実績 food table, and every other kind reads the 予定 table; the
            ' same choice picks the data design id below.
            Dim strSQLWhere As String = ""

            '献立種類の食品テーブル名
            Dim strTblShn As String = If(pri_srtCdtn.intKonKind = e_kon_kind.jisseki, "T_献立実績食品", "T_献立予定食品")

            'データセット作成
            strSQLWhere = pro_clsPrintFunc.fncGetSqlWhere( _
                            strTblShn, _
                            pri_srtCdtn.srtSchool.intNo, _
                            pri_srtCdtn.srtEda.intNo, _
                            pri_srtCdtn.srtDate.strS, _
                            pri_srtCdtn.srtDate.strE)

            ' Keeps rows with 個付フラグ 0, and keeps flagged rows only when their 個付番号 matches the
            ' base number: with a base of 2, a row (1, 2) is kept and a row (1, 3) is dropped.
            strSQLWhere = strSQLWhere & _
                      "AND (" & strTblShn & ".個付フラグ = 0 OR (" & strTblShn & ".個付フラグ = 1 AND " & strTblShn & ".個付番号 = " & pri_intBaseKozukeNo & "))" & System.Environment.NewLine

            Dim intDesignId As e_data_kind
            ' Chosen by the same kind test as the table name, so the WHERE clause and the fetched
            ' design refer to the same table.
            intDesignId = IIf( _
                pri_srtCdtn.intKonKind = e_kon_kind.jisseki, e_data_kind.p_print2_jsk, e_data_kind.p_print2_yti)

            'データセット取得
            Return pro_clsDb.fncGetTblData(intDesignId, , strSQLWhere)

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    'Head部項目セット
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer
            Dim strTitle As String = ""

            intRow = 1
            ' The title text passed is empty; only its cell position (column 14, row 1) is set
            ' here.
            subHeadItemSetTitle(14, intRow, strTitle)

            intRow = 2
            Dim pstrDate As String = fncGetYmdJp(pri_srtCdtn.srtDate, False, False)
            subHeadItemSetItem(1, intRow, pstrDate)

            intRow = 3
            subHeadItemSetItem(1, intRow, pri_srtCdtn.strKonKindNm)
            subHeadItemSetItem(3, intRow, pri_srtCdtn.srtEda.strNm)
            subHeadItemSetItem(40, intRow, pri_srtCdtn.srtSchool.strNm)

            subHeadItemSetPrintDate(46, intRow)
            subHeadItemSetPage(48, intRow)

            intRow = 5
            ' Nutrient names go in row 5 and their units in row 7, both starting at column 6 and
            ' stepping 3 columns to match the detail cells.
            subHeadItemSetEiyoNm(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

            intRow = 7
            subHeadItemSetEiyoTani(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

            Dim intCC As Integer = 37
            subHeadItemSetOuin(intCC, 1, 5.0, 0.0)

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    'データ出力部
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Accumulates every row into pri_ListShnKsi, then passes the menu-day count to
        ' subCalcRation before writing the rows out.
        Try

            '献立回数
            Dim intCnt As Integer = 0

            '前回キー退避
            Dim strOldKey As String = ""

            '次回キー
            Dim key As clsBasePrint.srtShnKey

            '総合群CD
            Dim intShnKsiCd As Integer

            '献立数
            Dim decKz As Decimal
            Dim decKz2 As Decimal

            '熱損耗Ｆ
            Dim blnNetsu As Boolean

            Dim strKonYmd As String

            '明細部出力
            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtrRowTmp As DataRow = prm_dt.Rows(ii)

                strKonYmd = dtrRowTmp("献立日").ToString()

                ' A day is counted whenever 献立日 differs from the previous row's value, so dates
                ' ordered A, A, B count 2, while A, B, A count 3.
                If strKonYmd <> strOldKey Then
                    intCnt += 1
                    strOldKey = strKonYmd
                End If

                '新しい献立キーVIWからセット
                key = fncCreateShnKey(dtrRowTmp)
                ' The field values are parsed from their text form, so a null or non-numeric value
                ' throws and is wrapped by the catch below.
                decKz = Decimal.Parse(dtrRowTmp("一人分量g"))
                '余食考慮
                If (pri_srtCdtn.intZanshoku = e_zanshoku.yes) Then
                    ' With 残食 set to yes, the per-person grams are replaced by the value
                    ' fncGetZanshoku returns from the grams and the row's 残食率; the grams pass
                    ' through Double on the way.
                    decKz = Decimal.Parse(pro_clsPrintFunc.fncGetZanshoku(Double.Parse(decKz), Decimal.Parse(dtrRowTmp("残食率"))))
                End If
                blnNetsu = Boolean.Parse(dtrRowTmp("熱損耗フラグ"))

                '食品構成コード
                intShnKsiCd = Integer.Parse(dtrRowTmp("食品構成コード"))

                decKz2 = Decimal.Parse(dtrRowTmp("戻し率"))

                Dim intFukugou As Integer = Integer.Parse(dtrRowTmp("複合食品存在フラグ"))

                ' Adds this row's amounts into the hashtable entry for its code, together with the
                ' 戻し率, the 複合 flag and the 熱損耗 flag.
                pro_clsPrintFunc.subCalcSesshuRyou(pri_ListShnKsi, key, decKz, intShnKsiCd, decKz2, _
                                    intFukugou, pro_intEiyoMax, pro_srtEiyoInfo, blnNetsu)

                ' When the progress count-up returns False, the sub leaves at once, so
                ' subCalcRation and subOutputData are skipped and nothing is written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            pro_clsPrintFunc.subCalcRation(intCnt, pri_ListShnKsi, pro_intEiyoMax, pro_srtEiyoInfo)

            subOutputData()

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    'ページフォーマット（栄養素個数分のセルフォーマットを行う）
    Protected Overrides Sub subOvrPageFormat()

        Dim intRow As Integer
        Dim ii As Integer

        Try

            ' Rows beyond the template's 32 are added one per extra line, each one copied in just
            ' below the detail start row.
            If pri_intOutputCnt > c_list.row_max Then
                For ii = c_list.row_max + 1 To pri_intOutputCnt
                    subRowInsertCopied(1 + fncGetRowStart(), 2 + fncGetRowStart())
                Next
            End If

            ' Each nutrient gets its own cell block, three columns wide and from row 8 down
            ' through 8 + pri_intOutputCnt - 1 (rows 8 to 47 for 40 lines), formatted to that
            ' nutrient's deci_keta places.
            If pro_intEiyoMax > 0 Then
                intRow = c_list_col.eiyo_start
                For kk As Integer = 0 To pro_intEiyoMax - 1
                    subCellFormat(intRow, _
                            8, _
                            intRow + c_list_col.eiyo_interval - 1, _
                            8 + pri_intOutputCnt - 1, _
                            pro_srtEiyoInfo(kk).deci_keta)
                    intRow += c_list_col.eiyo_interval
                Next
            End If

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

#End Region   'オーバーライド関数定義エリア終了

#Region " モジュール関数 "

    'データ出力
    Private Sub subOutputData()
        ' Walks every code from the start to the end of the condition range in ascending order and
        ' skips codes with no entry, so each written line is one code present in pri_ListShnKsi.
        Try

            Dim key As clsBasePrint.srtShnKsi

            Dim dblKz As Double
            Dim dblTmp() As Double
            Dim intRow As Integer

            For ii As Integer = pri_srtCdtn.srtShnKsiCd.intS To pri_srtCdtn.srtShnKsiCd.intE

                If Not pri_ListShnKsi.ContainsKey(ii) Then
                    Continue For
                End If

                key = CType(pri_ListShnKsi(ii), clsBasePrint.srtShnKsi)

                '食品名・食品数1・食品数2・食品数3・個付数は出力しない。
                subDataItemSet(1, pro_intRowCnt, key.strNm)
                dblKz = key.decAverage
                ' Column 4 takes the average amount; name and average are the only food columns
                ' written.
                subDataItemSet(4, pro_intRowCnt, dblKz)

                If pro_intEiyoMax > 0 Then                   'スプレット表示の場合

                    '栄養素小数点桁数対応(2015/4/30) -------------start
                    Dim intipKetaEiyo() As Double = Nothing
                    ' Rounds the nutrient values to each nutrient's configured decimal places
                    ' before they are placed in the nutrient columns.
                    dblTmp = pro_clsPrintFunc.fncEiyoDecKetaFormat(key.dblEiyo, pro_srtEiyoInfo, intipKetaEiyo)
                    '栄養素小数点桁数対応(2015/4/30) -------------end

                    intRow = c_list_col.eiyo_start
                    For kk As Integer = 0 To pro_intEiyoMax - 1
                        subDataItemSet(intRow, pro_intRowCnt, dblTmp(kk))
                        intRow = intRow + c_list_col.eiyo_interval
                    Next
                End If

                ' pro_intRowCnt advances only for codes that were written, so skipped codes leave
                ' no empty rows.
                pro_intRowCnt = pro_intRowCnt + 1
            Next

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region   'モジュール関数定義エリア終了

End Class
