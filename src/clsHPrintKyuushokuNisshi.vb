' Prints a lunch log from menu-dish rows, one page per menu date, with one block of dish rows per
' time category. When the report kind is the actual one, each dish also gets its finished weight,
' leftover weight and leftover rate, and the page gets the day's environment readings.
' subSetCondition stores the filters in pri_srtCdtn, and every override reads them, so it has to
' run before printing. fncOvrGetDataTable picks the data kind and table, and subOvrDataSet walks
' the rows using the base row cursor pro_intRowCnt. On each new date, subOvrDataSet calls
' subSetShokusu, subSetKankyo and subPageFormat to fill the per-day sections and grow the dish
' area.
Option Explicit On

''' <summary>
''' Builds only the sheet contents; paging, cell output, line drawing and the progress bar come from
''' clsBasePrint.
''' </summary>
Public Class clsHPrintKyuushokuNisshi
    Inherits clsBasePrint

#Region "定数定義"
    ''' <summary>
    ''' Header cell columns used by subOvrHeadItemSet; several names share column 1 or 7 because
    ''' they sit on different rows.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 7
        shisetsu = 1
        konday = 1
        shurui = 7
        shokushu = 10
        sel = 15
        print_date = 24
        ouin = 18
    End Enum
    ''' <summary>
    ''' Sheet row positions: dish rows start at 7, the headcount block at 41 and the environment
    ''' block at 61.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_item = 7
        row_start_shs = 41
        row_start_kankyo = 61

        ''' <summary>
        ''' Dish rows the template holds per day before subPageFormat copies extra rows, and the
        ''' last column used when drawing separator lines.
        ''' </summary>
        row_max = 32
        col_max = 24
    End Enum
    ''' <summary>
    ''' Column positions inside the sheet; the three groups below are for dish rows, the headcount
    ''' block and the environment block.
    ''' </summary>
    Private Enum c_list_col As Integer
        time = 1
        ryo_nm = 2
        zan_dekiagari = 19
        zan_jyuryo = 21
        zan_ritu = 23

        ''' <summary>
        ''' Headcount block: names go in column 1, and each time category takes two columns,
        ''' starting at column 5.
        ''' </summary>
        nyusho_nm = 1
        shs_start = 5
        shs_span = 2

        ''' <summary>
        ''' Environment block: each reading takes one column, with its first value on row 61 and its
        ''' second on row 62.
        ''' </summary>
        tenki = 1
        kion = 4
        situdo = 6
        reizou = 11
        reitou = 13
        horei = 15
        hokan = 17
        enso = 19
    End Enum

#End Region


    ''' <summary>
    ''' Helper that builds the SQL filter and counts dishes; the constructor creates it with this
    ''' instance.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    Protected Const pro_conTimekbnMax As Integer = 7
    Protected Const pro_conColorBlack As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Black

#Region "クラス構造体（コンストラクタ）"

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

#End Region

#Region "クラス構造体（変数）"
    ''' <summary>
    ''' Filter values set by subSetCondition and read by every override and helper below; until it
    ''' runs they stay at their defaults.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Each CdtnSub pairs a number used for filtering with a name printed in the header.
    ''' </summary>
    Private Structure srtCdtn
        Public srtShisetsu As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public srtShokushu As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public intKonKind As clsEnum.e_kon_kind
        Public strKonKindNm As String
    End Structure
    ''' <summary>
    ''' Per-category headcount accumulator: the display name, the planned total (Y) and the actual
    ''' total (J).
    ''' </summary>
    Private Structure srtShokusuPrint
        Public strNyusho_nm As String
        Public intYJitu_nin As Integer
        Public intJJitu_nin As Integer
    End Structure
#End Region

    ''' <summary>
    ''' 条件保存
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)
        ' Only stores the values; nothing is validated here, and the date strings are passed
        ' unchanged to the SQL filter and the page loop.
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
    End Sub

    ''' <summary>
    ''' 印刷条件を受け取るための各フォームのフォームを作成
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Runs the base initialisation first, then moves the item start row to 7, so
            ' fncGetRowStart and the row cursor begin below the header.
            Dim bln As Boolean = MyBase.fncOvrInitBefore()

            '固有
            Call subSetRowStart(c_list.row_start_item)

            Return bln

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Function

    ''' <summary>
    ''' DBからデータテーブルを取得する関数（オーバーライド用）
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            ' The actual report kind reads the actual dataset; every other kind falls back to the
            ' planned one.
            Dim intKbn As clsEnum.e_data_kind = IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print3_jsk, clsEnum.e_data_kind.p_Print3_yti)
            ' The table name is built from the report kind, so a kind without an entry in
            ' pro_strKonKind gives an unusable name.
            Dim strTblNm As String = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "料理"
            ' Facility, date range, occupation and branch from the stored conditions become the
            ' WHERE clause; the trailing -1 is passed as is.
            Dim strWhere As String = pro_clsHPrintFunc.fncGetSqlWhere(strTblNm, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, -1)

            ' The data is expected in date and time-category order, because subOvrDataSet only
            ' detects changes between consecutive rows.
            Return pro_clsDb.fncGetTblData(intKbn, "", strWhere, "", "", "", CType(0, clsEnum.e_db_kind))

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Function

    ''' <summary>
    ''' ヘッダーに項目をセットする関数（オーバーライド用）
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            '１段目
            Dim intRow As Integer = 1
            ' The title text comes from the template, so an empty string is passed.
            Call subHeadItemSetTitle(c_header_col.title, intRow, "") '給食日誌（料理残量集計表）
            ' Row 2 holds the facility name; row 3 holds the report kind, occupation, branch and
            ' print date.
            intRow = 2
            Call subHeadItemSetItem(c_header_col.shisetsu, intRow, pri_srtCdtn.srtShisetsu.strNm, False) '施設名
            intRow = intRow + 1
            Call subHeadItemSetItem(c_header_col.shurui, intRow, pri_srtCdtn.strKonKindNm, False) '表種類
            Call subHeadItemSetItem(c_header_col.shokushu, intRow, pri_srtCdtn.srtShokushu.strNm, False) '職種
            Call subHeadItemSetItem(c_header_col.sel, intRow, pri_srtCdtn.srtEda.strNm, False) '枝番
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRow) '印刷日時
            ' The seal area is placed at column 18 with fixed arguments, independent of the stored
            ' conditions.
            Call subHeadItemSetOuin_S(c_header_col.ouin, 1, 1, 0)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' データをセットする関数（オーバーライド用）
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' DayBuf and TimeBuf hold the previous row's date and time category; "" and -1 make
            ' sure the first row starts a new date and a new block.
            Dim DayBuf As String = ""
            Dim TimeBuf As Integer = -1

            ' The facility's headcount basis decides whether the headcount block and its comment
            ' are printed.
            Dim IntKijunKbn As clsEnum.e_kijun_shokusuu = pro_clsCom.fncGetSisetuKijunSsu(pri_srtCdtn.srtShisetsu.intNo, 0, "")
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtRow As DataRow = prm_dt.Rows(i)
                Dim StrDate As String = dtRow("献立日").ToString()
                Dim IntTime As Integer = Integer.Parse(dtRow("時間区分"))

                ' A block heading is written when the date or the time category changes from the
                ' previous row. For example, rows (d1,1),(d1,1),(d1,2),(d2,1) give headings at the
                ' 1st, 3rd and 4th rows, and only the 4th starts a new page.
                If StrDate <> DayBuf Or IntTime <> TimeBuf Then
                    If StrDate <> DayBuf Then
                        ' Before leaving a finished day, its last row is closed with a line and a
                        ' fresh page is started; the first day skips this because DayBuf is still
                        ' "".
                        If DayBuf <> "" Then
                            '線引き
                            Call subSetLineTop(c_list_col.time, c_list.col_max, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin, pro_conColorBlack, True)
                            Call subNewPage("Sheet1")
                        End If
                        ' The headcount block and its comment at row 68 are filled once per date,
                        ' and only under the occupation-based basis.
                        If IntKijunKbn = clsEnum.e_kijun_shokusuu.shokusyu Then '食数基準 職種単位の場合
                            Call subSetShokusu(StrDate)
                            Call subDataItemSet(c_list_col.time + 0, Integer.Parse(c_list.row_start_kankyo) + 7, pro_conRyoShokusuuComment, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '（米飯麺食）コメント

                        End If
                        ' Environment readings are taken from the first row of each date only.
                        If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then '実績表の時のみ環境データ出力
                            Call subSetKankyo(dtRow)
                        End If

                        '列数にあわせセルをコピーする関数
                        Dim kaisu As Integer = 0
                        ' The dish count always uses the planned menu, even on the actual report,
                        ' and sets how many rows the day needs.
                        kaisu = pro_clsHPrintFunc.fncGetRyoCnt(pri_srtCdtn.srtShisetsu.intNo, StrDate, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, -1, clsEnum.e_kon_kind.yotei)
                        ' Rows have to be copied before any dish rows are written, because the
                        ' copies shift the template rows below the item area.
                        Call subPageFormat(kaisu)

                        ' The date always goes on row 3, column 1, of the current page.
                        Call subDataItemSet(c_list_col.time + 0, 3, pro_clsDate.fncGetYmdJp(StrDate, True, True), False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '献立日
                    End If

                    ' The time-category abbreviation is written once, on the first dish row of its
                    ' block.
                    Call subDataItemSet(c_list_col.time + 0, pro_intRowCnt, dtRow("時間区分略称").ToString(), False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '時間区分略称

                    ' No line is drawn above a block that starts on the first item row, where the
                    ' template already has a border.
                    If pro_intRowCnt > fncGetRowStart() Then
                        '線引き
                        Call subSetLineTop(c_list_col.time, c_list.col_max, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin, pro_conColorBlack, True)
                    End If

                    '日付・時間区分の保存
                    DayBuf = StrDate
                    TimeBuf = IntTime
                End If

                ' Each data row is one dish on the current row; weights are added only for the
                ' actual report kind.
                Call subDataItemSet(c_list_col.ryo_nm, pro_intRowCnt, dtRow("料理名").ToString(), False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '料理
                ' Double.Parse is used on these three columns, so an empty or non-numeric value
                ' throws here and reaches the Catch below.
                If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                    '実績情報の出力
                    Call subDataItemSet(c_list_col.zan_dekiagari, pro_intRowCnt, Double.Parse(dtRow("出来上がり重量")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '出来上がり重量
                    Call subDataItemSet(c_list_col.zan_jyuryo, pro_intRowCnt, Double.Parse(dtRow("残食量")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '残滓量・重量
                    Call subDataItemSet(c_list_col.zan_ritu, pro_intRowCnt, Double.Parse(dtRow("残食率")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '残食率（％）

                End If

                '行カウントをアップする
                pro_intRowCnt = pro_intRowCnt + 1

                '進行状況バーのカウントアップ
                If fncPrgrsBarCountUp() = False Then
                    ' When fncPrgrsBarCountUp returns False, the loop ends at once and the closing
                    ' line below is not drawn.
                    Exit Sub
                End If

            Next

            '線引き
            Call subSetLineTop(c_list_col.time, c_list.col_max, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin, pro_conColorBlack, True)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' 料理回数に応じて行をコピー
    ''' </summary>
    ''' <param name="prm_RowCnt">料理の数</param>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Try
            ' At or under 32 dishes the template is used unchanged. For 35 dishes the loop runs
            ' from 33 to 35, so 3 rows are copied.
            If prm_RowCnt > c_list.row_max Then
                '当日の料理数
                For i As Long = (c_list.row_max + 1) To prm_RowCnt
                    ' Each pass copies at the same position near the item start, so the new rows
                    ' land inside the dish area.
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next

            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' 職種数の設定（給食日誌・予定実績一覧）
    ''' </summary>
    ''' <param name="prm_Date">献立日</param>
    ''' <remarks>
    ''' 戻値：無し
    ''' 機能：給食日誌の人数集計分を行う
    ''' </remarks>
    Private Sub subSetShokusu(ByVal prm_Date As String)
        Try
            Dim col, row As Integer
            Dim Shs(), Shs_j() As clsShard.srtShs

            ' Indexes 0 to 7 follow gakunen_no; index 0 is printed as the total row and not as a
            ' named row.
            Dim ShokusuPrint(7) As srtShokusuPrint
            col = 0
            row = 0

            ' There are seven time categories, and each one fills its own pair of planned and
            ' actual columns.
            For t_kbn As Integer = 1 To 7

                '予定人数の取得
                Shs = pro_clsCom.fncGetShsKbn(pri_srtCdtn.srtShisetsu.intNo, t_kbn, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_Date, clsEnum.e_kon_kind.yotei, False)
                '実績人数の取得
                Shs_j = pro_clsCom.fncGetShsKbn(pri_srtCdtn.srtShisetsu.intNo, t_kbn, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_Date, clsEnum.e_kon_kind.jisseki, False)

                ' ReDim with no Preserve clears the totals and names, so each time category starts
                ' from zero.
                ReDim ShokusuPrint(7) '人数表示用

                ' Planned and actual arrays are matched by position j, so the actual array needs
                ' at least as many entries, in the same order, as the planned one.
                For j As Integer = 0 To Shs.Length - 1

                    ' gakunen_no is used directly as the array index; a value outside 0 to 7
                    ' throws and is rethrown by the Catch.
                    Dim code As Integer = Shs(j).gakunen_no
                    If Shs(j).gakunen_name <> "" Then
                        ShokusuPrint(code).strNyusho_nm = Shs(j).gakunen_name
                    End If
                    ShokusuPrint(code).intYJitu_nin += Shs(j).jitu_nin
                    ' Entries sharing a gakunen_no are summed. For example, planned 20 and 15 for
                    ' code 3 print as 35.
                    ShokusuPrint(code).intJJitu_nin += Shs_j(j).jitu_nin

                Next

                '列数の設定
                col = (t_kbn - 1) * 2 + 5
                ' For time category 1 the columns are 5 and 6; for category 7 they are (7-1)*2+5 =
                ' 17 and 18.
                row = c_list.row_start_shs
                ' Only named entries get a row, so rows are packed from 41 downward in code order,
                ' and names are rewritten in column 1 for every category.
                For j As Integer = 1 To ShokusuPrint.Length - 1
                    If ShokusuPrint(j).strNyusho_nm <> "" Then
                        '人数の設定
                        Call subDataItemSet(c_list_col.nyusho_nm, row, ShokusuPrint(j).strNyusho_nm, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        Call subDataItemSet(col, row, ShokusuPrint(j).intYJitu_nin, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        Call subDataItemSet(col + 1, row, ShokusuPrint(j).intJJitu_nin, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                        row = row + 1
                    End If
                Next

                '職種数
                Call subDataItemSet(col, c_list.row_start_shs + 5, ShokusuPrint(0).intYJitu_nin, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                Call subDataItemSet(col + 1, c_list.row_start_shs + 5, ShokusuPrint(0).intJJitu_nin, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            Next

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' 環境データ処理（天気、気温、湿度、各種温度、残留塩素）
    ''' </summary>
    ''' <param name="prm_dtRow">環境データ</param>
    ''' <remarks>
    ''' 戻値：無し
    ''' 機能：残留塩素測定表を表示する
    ''' </remarks>
    Private Sub subSetKankyo(ByVal prm_dtRow As DataRow)
        Try
            ' All readings use rows 61 and 62; the weather goes only in row 61.
            Dim intRow As Integer = c_list.row_start_kankyo

            Call subDataItemSet(c_list_col.tenki, intRow, prm_dtRow("天気").ToString(), False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '天気

            ' A reading is written only when its field is not empty; a value that is present but
            ' not numeric throws in Decimal.Parse.
            If prm_dtRow("気温1") <> "" Then
                Call subDataItemSet(c_list_col.kion, intRow, Decimal.Parse(prm_dtRow("気温1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '気温１
            End If
            If prm_dtRow("気温2") <> "" Then
                Call subDataItemSet(c_list_col.kion, intRow + 1, Decimal.Parse(prm_dtRow("気温2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '気温２
            End If
            If prm_dtRow("湿度1") <> "" Then
                Call subDataItemSet(c_list_col.situdo, intRow, Decimal.Parse(prm_dtRow("湿度1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '湿度１
            End If
            If prm_dtRow("湿度2") <> "" Then
                Call subDataItemSet(c_list_col.situdo, intRow + 1, Decimal.Parse(prm_dtRow("湿度2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '湿度２
            End If
            If prm_dtRow("冷蔵庫温度1") <> "" Then
                Call subDataItemSet(c_list_col.reizou, intRow, Decimal.Parse(prm_dtRow("冷蔵庫温度1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '冷蔵庫温度１
            End If
            If prm_dtRow("冷蔵庫温度2") <> "" Then
                Call subDataItemSet(c_list_col.reizou, intRow + 1, Decimal.Parse(prm_dtRow("冷蔵庫温度2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '冷蔵庫温度２
            End If
            If prm_dtRow("冷凍庫温度1") <> "" Then
                Call subDataItemSet(c_list_col.reitou, intRow, Decimal.Parse(prm_dtRow("冷凍庫温度1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '冷凍庫温度１
            End If
            If prm_dtRow("冷凍庫温度2") <> "" Then
                Call subDataItemSet(c_list_col.reitou, intRow + 1, Decimal.Parse(prm_dtRow("冷凍庫温度2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '冷凍庫温度２
            End If
            If prm_dtRow("保冷庫温度1") <> "" Then
                Call subDataItemSet(c_list_col.horei, intRow, Decimal.Parse(prm_dtRow("保冷庫温度1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '保冷庫温度１
            End If
            If prm_dtRow("保冷庫温度2") <> "" Then
                Call subDataItemSet(c_list_col.horei, intRow + 1, Decimal.Parse(prm_dtRow("保冷庫温度2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '保冷庫温度２
            End If
            If prm_dtRow("食材保管庫温度1") <> "" Then
                Call subDataItemSet(c_list_col.hokan, intRow, Decimal.Parse(prm_dtRow("食材保管庫温度1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '食材保管庫温度１
            End If
            If prm_dtRow("食材保管庫温度2") <> "" Then
                Call subDataItemSet(c_list_col.hokan, intRow + 1, Decimal.Parse(prm_dtRow("食材保管庫温度2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '食材保管庫温度２
            End If
            If prm_dtRow("残留塩素1") <> "" Then
                Call subDataItemSet(c_list_col.enso, intRow, Decimal.Parse(prm_dtRow("残留塩素1")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '残留塩素１
            End If
            If prm_dtRow("残留塩素2") <> "" Then
                Call subDataItemSet(c_list_col.enso, intRow + 1, Decimal.Parse(prm_dtRow("残留塩素2")), CType(1879048192, AdvanceSoftware.VBReport7.xlColor)) '残留塩素２

            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

End Class
