Option Strict Off
Option Explicit On

Imports AdvanceSoftware.VBReport7

'******************************************************************************
'　処理概要：年齢別食数摂取量個人別登録 帳票用クラス
'******************************************************************************
Partial Public Class clsHPrintNenreibetuSessyuAvg_1
    Inherits clsBasePrint

    '帳票固有情報保持構造体
    Protected Structure srtCdtn
        ''' <summary>
        ''' The 施設 number filters M_栄養所要量.施設番号 in fncOvrGetDataTable, and subOvrHeadItemSet prints
        ''' the name on the second header row.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No
        ''' <summary>
        ''' The 食種 number filters M_栄養所要量.食種区分, and the name is printed on the third header row.
        ''' </summary>
        Dim srtShokushu As CdtnSub_No
        ''' <summary>
        ''' 0 drops the 身体活動レベル filter from the query, gives an empty level label and leaves the
        ''' left per-person value block unprinted. 1 to 3 filter the query, pick the labels 1:低い,
        ''' 2:普通 or 3:高い, and print both value blocks.
        ''' </summary>
        Dim intShintaiLv As Integer
        Dim intYosiki As Integer
        Dim printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>ヘッダー印刷内容</summary>
    Protected Structure srtPrintHead
        Dim strTitle As String                             '帳票タイトル
    End Structure
    ''' <summary>
    ''' Filled only by subSetCondition, so that call has to come before the data is fetched and
    ''' printed. Until then every field holds its default, which means 施設 0, 食種 0 and no level
    ''' filter.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Created in the constructor with this report instance as its argument.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    '***************************************************
    '   栄養価/単位情報取得用
    '***************************************************
    Protected pro_EiyokaCnt As Integer = 0
    ''' <summary>
    ''' One SELECT expression is appended for each pro_eiyoka entry, in the same order. The nth
    ''' expression and the nth array entry therefore describe the same nutrient number.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = ""
    ''' <summary>
    ''' Holds one entry per master row. Directly after an entry numbered 3 or 7 come the two entries
    ''' fetched for it (4, 5 or 8, 9). So it is longer than pro_EiyokaCnt, and every loop over
    ''' pro_EiyokaCnt indexes it as m + intCntEI, adding 2 after each 3 or 7. That offset only holds
    ''' while each extra query returns exactly two rows.
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka
    Protected pro_Kijun() As Double

    ''' <summary>
    ''' Sum arrays hold twice this many slots, one per age class and sex.
    ''' </summary>
    Private Const pri_conSyoyouMax As Integer = 16   '年齢区分の数

    '印字する明細１行分の情報構造体
    Protected Structure srtPrintMeisai
        ''' <summary>
        ''' Text for one printed row. strEiyouKa and strEiyouKaSum have one cell per nutrient index,
        ''' pro_EiyokaCnt in all, not one per pro_eiyoka entry.
        ''' </summary>
        Dim strShintaiLv As String
        Dim strAddDate As String
        Dim strNennrei As String
        Dim strSex As String
        Dim strNinnzu As String
        Dim strEiyouKa() As String
        Dim strEiyouKaSum() As String
    End Structure

    '日本人の摂取基準集計データ保持構造体
    Protected Structure srtPrintSumMeisai
        ''' <summary>
        ''' Each array is indexed by slot (0 to 31). The two-dimensional arrays are indexed by slot
        ''' and then by nutrient index.
        ''' </summary>
        Dim strShintaiLv() As String
        Dim strAddDate() As String
        Dim strNennrei() As String
        Dim strSex() As String
        Dim intSumNinnzu() As Integer
        Dim dblSumEiyouKa(,) As Double
        Dim dblSumEiyouKaSum(,) As Double
    End Structure

    'TOTAL行データ保持構造体
    Protected Structure srtPrintTotalMeisai
        ''' <summary>
        ''' intTotalNinnzu is the sum of the slot head counts. Each average is the weighted sum in
        ''' dblTotalEiyouKaSum divided by this count.
        ''' </summary>
        Dim intTotalNinnzu As Integer
        Dim dblTotalEiyouKaSum() As Double
        Dim dblTotalEiyouKaAvg() As Double
    End Structure

    ''' <summary>
    ''' Sheet positions for the item area. row_start_header is the base row from which
    ''' subOutputDataHead counts its two heading rows. col_max is passed to subNewPageLine.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        col_start_header_m = 1

        ''' <summary>
        ''' Item rows start below the heading rows 6 and 7 that subOutputDataHead writes.
        ''' </summary>
        row_start_item = 8
        row_max = 41
        ''' <summary>
        ''' Item rows per page block; subPageFormat pads the sheet to a multiple of this.
        ''' </summary>
        row_max_m = 34
        col_max = 26
    End Enum

    ''' <summary>
    ''' Column numbers of the item area. Nutrient k is written at eiyouka1 + k in the left block and
    ''' at eiyouka1 + k + 12 in the right block, so the first nutrient lands in columns 4 and 16.
    ''' </summary>
    Private Enum c_list_col As Integer
        nennrei = 1
        sex = 2
        ninnzu = 3
        eiyouka1 = 4
    End Enum

    ''' <summary>
    ''' Title, 施設 and 食種 share column 1 and are told apart by row in subOvrHeadItemSet. ouin_offx
    ''' and ouin_offy are passed as offsets, together with the ouin column, to subHeadItemSetOuin_S.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 1
        shisetsu = 1
        shokushu = 1
        shintailv = 3
        addDate = 6
        print_date = 28
        ouin = 23
        ouin_offx = 13
        ouin_offy = 0
    End Enum


    '********************************************************************************
    '   循環コンストラクタ
    '********************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first. clsHPrintFunc is then given this instance.
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub


    '********************************************************************************
    '   概要：印字条件の保持（任意タイミング）
    '   備考：
    '********************************************************************************
    Public Sub subSetCondition( _
                    ByVal prm_intShisetsuNo As Integer, _
                    ByVal prm_strShisetsuNm As String, _
                    ByVal prm_intShokushuNo As Integer, _
                    ByVal prm_strShokushuNm As String, _
                    ByVal prm_ShintaiLv As Integer, _
                    ByVal prm_intYosiki As Integer, _
                    ByVal prm_printkind As clsEnum.e_print_kind _
                    )
        ' The query filter, the header lines and the left value block all read these values.
        With pro_srtCdtn
            .srtShisetsu.intNo = prm_intShisetsuNo
            .srtShisetsu.strNm = prm_strShisetsuNm
            .srtShokushu.intNo = prm_intShokushuNo
            .srtShokushu.strNm = prm_strShokushuNm
            .intShintaiLv = prm_ShintaiLv
            .intYosiki = prm_intYosiki
            .printKind = prm_printkind
        End With
    End Sub


    '********************************************************************************
    '   概要：print_d用SQL設定初期処理(フォーム値を基に)
    '   備考：
    '********************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Only the first item row is set here. subOutputData and subPageFormat read it back
        ' through fncGetRowStart, so changing c_list.row_start_item moves both the written rows
        ' and the place where padding rows are inserted.
        Try
            '----------------------------------------------------------------------
            '   必要項目設定（継承先処理）
            '----------------------------------------------------------------------
            ' 印字開始行を設定
            Call subSetRowStart(c_list.row_start_item)

            Return True
            '----------------------------------------------------------------------
        Catch ue As clsShard.ThrowException
            ' A ThrowException gets this method added to its path and is rethrown. Any other
            ' exception is wrapped once.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' The new exception carries the message, the original exception as inner exception,
            ' and this class and method name, so the recorded path starts here.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '********************************************************************************
    '   概要：印字データ取得(フォーム値を基に)
    '   備考：
    '********************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Works in two steps. First, the output nutrient master for this report number is read and
        ' turned into pro_eiyoka, pro_EiyokaCnt and pro_EiyoSelectSql. Then M_栄養所要量 is queried
        ' with those expressions. subOvrDataSet, subOutputDataHead and subOutputData size and
        ' index by what is filled here.
        Try

            '---------------------------------------------------------
            '
            '   栄養価マスタから出力栄養価を取得
            '       デフォルト区分 = 1
            '       画面帳票番号 = 26081:年齢別食数摂取量個人別登録
            '
            '---------------------------------------------------------
            Dim whereSql As String
            Dim dtEiyoka As DataTable

            ' WHERE条件設定
            whereSql = "画面帳票番号 IN ({0}) AND " & _
                       "デフォルト区分 = {1} "
            ' The report number is formatted as an integer and デフォルト区分 is fixed at 1, giving a
            ' clause of the form 画面帳票番号 IN (n) AND デフォルト区分 = 1.
            whereSql = String.Format(whereSql, _
                        CInt(clsEnum.e_gmn_prt_no.p_hNenreibetuSessyuAvg_1), _
                        1)

            ' 栄養価マスタ情報取得
            dtEiyoka = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, "", whereSql, "", "", "", clsEnum.e_db_kind.main)

            ' The master table is disposed at End Using. By then everything needed later has been
            ' stored in pro_eiyoka and in the SQL string.
            Using dtEiyoka

                Dim tmpSelectSql As String
                Dim tmpSelectTblSql As String

                ' NULL nutrient values count as 0. 栄養価1 is scaled by clsShard.pub_strKj and
                ' rounded to a whole number for column 栄養価0.
                tmpSelectSql = "ROUND(CASE WHEN M_栄養所要量.栄養価1 IS NULL THEN 0 ELSE M_栄養所要量.栄養価1 END * {0} ,0) "
                ' Every other number is rounded to its own 小数桁.
                tmpSelectTblSql = "ROUND(CASE WHEN M_栄養所要量.栄養価{0} IS NULL THEN 0 ELSE M_栄養所要量.栄養価{0} END ,{1}) "

                ' Each fragment begins with a comma and ends with a line break, so fragments can
                ' be concatenated in loop order.
                Dim c_SelectSphEiyo_kcal As String = _
                                        "," + tmpSelectSql + "AS [栄養価0]" + Environment.NewLine

                ' {0} is the entry number and {1} its 小数桁. Example: entry 12 with 小数桁 1 gives ",
                ' ROUND(CASE WHEN M_栄養所要量.栄養価12 IS NULL THEN 0 ELSE M_栄養所要量.栄養価12 END ,1) AS
                ' [栄養価12]" followed by a line break.
                Dim c_SelectSphEiyo As String = _
                                        "," + tmpSelectTblSql + "AS [栄養価{0}]" + Environment.NewLine

                ' Used only for the entries added after a 3 or 7. The _ADD suffix keeps their
                ' aliases apart from any master column that has the same number.
                Dim c_SelectSphEiyoAdd As String = _
                        "," + tmpSelectTblSql + "AS [栄養価{0}_ADD]" + Environment.NewLine

                ' 小数桁 as text, placed into ROUND as the digit count.
                Dim keta As String = ""
                Dim tmpSelect As String = ""

                ' Counts master rows only, not the extra entries added below for 3 and 7. All sum
                ' arrays, print strings and print columns are sized by this count.
                pro_EiyokaCnt = dtEiyoka.Rows.Count

                ' Last used index of pro_eiyoka. It starts at -1 so that the first ReDim creates
                ' index 0. It runs ahead of i once entries are added: with master numbers 0, 3 and
                ' 12, the indexes become 0, then 1 for 3, then 2 and 3 for the added pair, then 4
                ' for 12.
                Dim intEiyoId As Integer = -1
                Dim intEiyoNo As Integer = 0

                For i As Integer = 0 To dtEiyoka.Rows.Count - 1

                    intEiyoId = intEiyoId + 1

                    ' Grows the array one entry at a time and keeps the earlier entries.
                    ReDim Preserve pro_eiyoka(intEiyoId)
                    With pro_eiyoka(intEiyoId)
                        .no = dtEiyoka.Rows(i)("栄養価番号")
                        intEiyoNo = .no
                        .name = dtEiyoka.Rows(i)("略称")
                        ' 表示単位 goes through ToString, so a NULL unit becomes an empty string and
                        ' prints as a blank heading.
                        .tani = dtEiyoka.Rows(i)("表示単位").ToString
                        .deci_keta = dtEiyoka.Rows(i)("小数桁")
                        .netu_ritu = dtEiyoka.Rows(i)("熱損耗率")

                        keta = .deci_keta.ToString
                        ' Entry 0 gets the 栄養価0 expression, which reads 栄養価1 scaled by
                        ' clsShard.pub_strKj. Its own 小数桁 is not used in the SQL, because that
                        ' expression always rounds to 0 digits. Every other number gets its own
                        ' column, rounded to its 小数桁.
                        If .no = 0 Then
                            tmpSelect = String.Format(c_SelectSphEiyo_kcal, clsShard.pub_strKj)
                        Else
                            tmpSelect = String.Format(c_SelectSphEiyo, .no.ToString, keta)
                        End If

                        ' 栄養価も取得
                        pro_EiyoSelectSql = pro_EiyoSelectSql + tmpSelect
                        '-----------------------------------------------------------------------------------

                        Select Case intEiyoNo
                            ' 3 and 7 each pull two more numbers from M_栄養価 (4, 5 and 8, 9). These
                            ' become extra entries and _ADD columns.
                            Case 3, 7

                                '[栄養価一覧]
                                '  ・蛋白質可食分/不可食分は[栄養価一覧]を集計
                                '  ・脂肪酸は[栄養価一覧]を集計
                                '     ②一価不飽和脂肪酸、③多価不飽和脂肪酸、④飽和脂肪酸、⑤コレステロール
                                Dim tableName As String = "M_栄養価.栄養価番号 IN ({0}) "
                                ' 3 fetches the TANPAKU_D and TANPAKU_S numbers and 7 fetches the
                                ' SHISHITSU_D and SHISHITSU_S numbers, each pair written as an IN
                                ' list of the form M_栄養価.栄養価番号 IN (a, b).
                                If intEiyoNo = 3 Then
                                    tableName = String.Format(tableName, _
                                                CInt(clsEnum.e_eiyo_no.TANPAKU_D) & ", " & _
                                                CInt(clsEnum.e_eiyo_no.TANPAKU_S))
                                Else
                                    tableName = String.Format(tableName, _
                                                CInt(clsEnum.e_eiyo_no.SHISHITSU_D) & ", " & _
                                                CInt(clsEnum.e_eiyo_no.SHISHITSU_S))
                                End If

                                ' 栄養価一覧(M_栄養価)から栄養価名称を取得
                                Dim dtEiyoka2 As DataTable
                                ' The data kind here is m_eiyoka, the general nutrient list, not
                                ' the m_out_eiyoka kind used for this report's own master above.
                                dtEiyoka2 = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", tableName, "", "", "", clsEnum.e_db_kind.main)

                                Using dtEiyoka2
                                    ' Each returned row adds one entry to pro_eiyoka directly
                                    ' after the 3 or 7 being handled, and one _ADD expression
                                    ' directly after that entry's column.
                                    For ii As Integer = 0 To dtEiyoka2.Rows.Count - 1

                                        intEiyoId = intEiyoId + 1

                                        ReDim Preserve pro_eiyoka(intEiyoId)
                                        With pro_eiyoka(intEiyoId)
                                            .no = dtEiyoka2.Rows(ii)("栄養価番号")
                                            .name = dtEiyoka2.Rows(ii)("略称")
                                            .tani = dtEiyoka2.Rows(ii)("表示単位").ToString
                                            .deci_keta = dtEiyoka2.Rows(ii)("小数桁")
                                            .netu_ritu = dtEiyoka2.Rows(ii)("熱損耗率")

                                            keta = .deci_keta.ToString
                                            ' An added entry's _ADD column comes right after the
                                            ' column of its 3 or 7. The +2 skips in subOvrDataSet
                                            ' depend on that adjacency.
                                            tmpSelect = String.Format(c_SelectSphEiyoAdd, .no.ToString, keta)

                                            ' 栄養価も取得
                                            pro_EiyoSelectSql = pro_EiyoSelectSql + tmpSelect
                                            '-----------------------------------------------------------------------------------
                                        End With
                                    Next
                                End Using
                        End Select
                    End With
                Next
            End Using

            '---------------------------------------------------------

            ' SQL設定

            '// 共通
            Dim prt_user As Integer
            Dim prt_kind As String

            ' 任意設定

            prt_user = 9098
            prt_kind = ""

            '// 固有
            Dim strSelectItem As String

            '   施設・食種・身体活動レベル抽出条件設定
            If pro_srtCdtn.intShintaiLv = 0 Then
                ' Without a level, the filter is 施設番号 and 食種区分 only, so rows of every 身体活動レベル come
                ' back. Example: 施設 2, 食種 5 and level 0 give M_栄養所要量.施設番号=2 AND M_栄養所要量.食種区分=5.
                whereSql = String.Format("M_栄養所要量.施設番号={0} AND M_栄養所要量.食種区分={1} ", _
                                         pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo)
            Else
                ' With a level, for example 2, the clause ends with AND M_栄養所要量.身体活動レベル=2.
                whereSql = String.Format("M_栄養所要量.施設番号={0} AND M_栄養所要量.食種区分={1} AND M_栄養所要量.身体活動レベル={2} ", _
                                         pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.intShintaiLv)
            End If

            strSelectItem = ""

            ' The nutrient expressions come first and the six key columns follow. subOvrDataSet
            ' parses those key columns by name, so their aliases must stay as written.
            strSelectItem = String.Format("{0}", pro_EiyoSelectSql)

            strSelectItem = strSelectItem & _
                    vbTab & " M_栄養所要量.施設番号, " & _
                    "M_栄養所要量.食種区分, " & _
                    "M_栄養所要量.登録日, " & _
                    "M_栄養所要量.年齢区分, " & _
                    "M_栄養所要量.身体活動レベル, " & _
                    "M_栄養所要量.性別 "

            ' The first argument is the integer held in prt_user rather than an e_data_kind
            ' member. The WHERE clause goes in as the third argument and the select list as the
            ' fifth.
            Return pro_clsDb.fncGetTblData(prt_user, "", whereSql, "", _
                                         strSelectItem, "", clsEnum.e_db_kind.main)

            '----------------------------------------------------------------------
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '********************************************************************************
    '   概要：帳票ヘッダー部品への設定
    '   備考：抽象メソッド(MustOverride)をオーバーライド
    '********************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        ' Fills the fixed header: title and stamp on row 1, the 施設 name on row 2, and the 食種 name
        ' and print date on row 3. RowWork starts from c_header_col.title, which is 1, and is used
        ' as a row number.
        Try
            Dim RowWork As Integer = 0
            Dim strWork As String = ""

            RowWork = c_header_col.title

            Call subHeadItemSetTitle(c_header_col.title, RowWork, "")
            ' The stamp goes at column 23 on the title row, with the x and y offsets 13 and 0
            ' taken from c_header_col.
            Call subHeadItemSetOuin_S(c_header_col.ouin, RowWork, c_header_col.ouin_offx, c_header_col.ouin_offy)

            RowWork = RowWork + 1
            '***** 施設名 *****
            Call subHeadItemSetItem(c_header_col.shisetsu, RowWork, pro_srtCdtn.srtShisetsu.strNm, False)

            '***** 食種名 *****
            RowWork = RowWork + 1
            ' The 食種 name and the print date, which is set next at column 28, share row 3.
            Call subHeadItemSetItem(c_header_col.shokushu, RowWork, pro_srtCdtn.srtShokushu.strNm, False)

            ' 印刷日
            Call subHeadItemSetPrintDate(c_header_col.print_date, RowWork)

            '---------------------------------------------------------------------------------------------

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    '********************************************************************************
    '   概要：改ページの挿入
    '********************************************************************************
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)
        ' Grows the item area by copying rows so that prm_RowCnt buffered rows fit. Every copy is
        ' inserted just below the start row, so the template stretches downward, and the number of
        ' rows added is the computed bound minus 34. Example: 68 rows give 68 / 34 = 2; 68 is not
        ' below 68, so the bound stays 68 and 34 rows are added.
        Try
            ' Up to 34 rows fit the template as it is, so nothing is inserted.
            If prm_RowCnt <= c_list.row_max_m Then
                Exit Sub
            End If
            Dim i As Long
            ' The upper bound is prm_RowCnt rounded up to a multiple of row_max_m (34). Example:
            ' 50 / 34 = 1.47 rounds to 1, and 34 < 50, so the bound is 68 and rows 35 to 68 add 34
            ' inserted rows. 69 rows give a bound of 102 and 68 inserts.
            For i = c_list.row_max_m + 1 To CLng(IIf(Math.Round(prm_RowCnt / c_list.row_max_m, MidpointRounding.AwayFromZero) * c_list.row_max_m < prm_RowCnt, _
                                                (Math.Round(prm_RowCnt / c_list.row_max_m, MidpointRounding.AwayFromZero) + 1) * c_list.row_max_m, _
                                                Math.Round(prm_RowCnt / c_list.row_max_m, MidpointRounding.AwayFromZero) * c_list.row_max_m))

                '１行挿入
                Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub


    '********************************************************************************
    '   概要：データ明細部品への設定
    '   備考：抽象メソッド(MustOverride)をオーバーライド
    '********************************************************************************

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Rows buffered for one page, boxed as srtPrintMeisai values, until subOutputData writes
        ' them.
        Dim tmpArrPrintInfo As ArrayList
        ' Head count held as a Double so that Format can apply #,##0. Example: 1234 prints as
        ' 1,234.
        Dim tmpSumSyokuzi As Double
        ' Raw nutrient cell of the current row, before any conversion.
        Dim tmpEiyoka As Double
        ' The value being formatted for the current cell.
        Dim tmpSyozokuKojin As Double
        ' Converted nutrient value of the current row, added to the slot sums.
        Dim tmpNinnzu As Double
        Dim tmpPrintHead As srtPrintHead
        Dim tmpPrintInfo As srtPrintMeisai
        ' Per-slot accumulators for the 32 age-and-sex slots of the current page. dblSumEiyouKa
        ' adds the per-row values and dblSumEiyouKaSum adds value × 人数.
        Dim tmpSum As srtPrintSumMeisai
        ' Running totals over the slots written so far, used for the TOTAL row.
        Dim tmpTotal As srtPrintTotalMeisai

        ' Number of rows in tmpArrPrintInfo, which tells subPageFormat and subNewPageLine how long
        ' the page is.
        Dim totalRowCnt As Integer = 0

        ' Keys of the previous row. -1 means no row has been read since the start or since the
        ' last page break.
        Dim bfDataSysKbn As Integer = -1
        Dim bfDataShyCd As Integer = -1
        Dim bfDataSpmCd As Integer = -1
        Dim bfDataTrkDt As Integer = -1
        Dim bfDataDtlDt As Integer = -1
        Dim bfDataHstIkoUmu As Integer = -1
        ' Slot of the current row in the tmpSum arrays.
        Dim bfShyoyouCnt As Integer = 0
        ' Slot of the previous row, set at the end of each pass. The group-break code builds its
        ' detail row from this slot.
        Dim bfShintaiLv As Integer = 0
        ' Offset from a nutrient index to its pro_eiyoka entry. It is reset to 0 before every
        ' nutrient loop and raised by 2 after each 3 or 7.
        Dim intCntEI As Integer = 0

        tmpArrPrintInfo = New ArrayList
        Dim nowItem As String = ""

        Dim dr As DataRow

        '// 固有
        Dim intShisetsuNo As Integer
        Dim intShokushuNo As Integer
        Dim intShintaiNo As Integer
        Dim intTourokuNo As Integer
        Dim intNennreiNo As Integer
        Dim intSexNo As Integer

        Try
            '合計・平均加工データクリア
            tmpSum = Nothing
            ' 32 slots, indexes 0 to 31. With zero master rows the nutrient dimension is empty and
            ' every nutrient loop below does nothing.
            tmpSum.strShintaiLv = New String(pri_conSyoyouMax * 2 - 1) {}
            tmpSum.strAddDate = New String(pri_conSyoyouMax * 2 - 1) {}
            tmpSum.strNennrei = New String(pri_conSyoyouMax * 2 - 1) {}
            tmpSum.strSex = New String(pri_conSyoyouMax * 2 - 1) {}
            tmpSum.intSumNinnzu = New Integer(pri_conSyoyouMax * 2 - 1) {}
            tmpSum.dblSumEiyouKa = New Double(pri_conSyoyouMax * 2 - 1, pro_EiyokaCnt - 1) {}
            tmpSum.dblSumEiyouKaSum = New Double(pri_conSyoyouMax * 2 - 1, pro_EiyokaCnt - 1) {}

            For i As Integer = 0 To pri_conSyoyouMax * 2 - 1
                ' Strings start empty rather than Nothing, so unused slots print as blanks.
                tmpSum.strShintaiLv(i) = ""
                tmpSum.strAddDate(i) = ""
                tmpSum.strNennrei(i) = ""
                tmpSum.strSex(i) = ""
                tmpSum.intSumNinnzu(i) = 0
                For j As Integer = 0 To pro_EiyokaCnt - 1
                    tmpSum.dblSumEiyouKa(i, j) = 0
                    tmpSum.dblSumEiyouKaSum(i, j) = 0
                Next j
            Next i

            ' 合計データクリア
            tmpTotal = Nothing
            ' One total and one average per nutrient index, not per pro_eiyoka entry.
            ReDim tmpTotal.dblTotalEiyouKaSum(pro_EiyokaCnt - 1)
            ReDim tmpTotal.dblTotalEiyouKaAvg(pro_EiyokaCnt - 1)
            tmpTotal.intTotalNinnzu = 0
            For j As Integer = 0 To pro_EiyokaCnt - 1
                tmpTotal.dblTotalEiyouKaSum(j) = 0
                tmpTotal.dblTotalEiyouKaAvg(j) = 0
            Next j

            ' Each row is first tested for a group change and then added to its slot.
            For i As Integer = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(i)

                ' Key columns are parsed as Integer. A non-numeric or NULL value raises an
                ' exception that ends the report.
                intShisetsuNo = Integer.Parse(dr("施設番号"))
                intShokushuNo = Integer.Parse(dr("食種区分"))
                intShintaiNo = Integer.Parse(dr("身体活動レベル"))
                intTourokuNo = Integer.Parse(dr("登録日"))
                intNennreiNo = Integer.Parse(dr("年齢区分"))
                intSexNo = Integer.Parse(dr("性別"))

                ' Slot = (年齢区分 - 1) * 2 + (性別 - 1), giving each age class two slots by sex.
                ' Example: 年齢区分 3 and 性別 2 give 2 * 2 + 1 = 5. Negative results fold into slot 0.
                ' 年齢区分 above 16 runs past the 32 slots and raises an exception that ends the
                ' report. 性別 above 2 lands in a later slot. Rows that share a slot are summed
                ' together.
                bfShyoyouCnt = intNennreiNo - 1
                bfShyoyouCnt = bfShyoyouCnt * 2 + (intSexNo - 1)
                bfShyoyouCnt = IIf(bfShyoyouCnt < 0, 0, bfShyoyouCnt)
                ' A change in 施設番号, 食種区分 or 登録日 closes the group. A change in 身体活動レベル, 年齢区分 or 性別
                ' does not. Rows must therefore arrive ordered by these three keys, or one group
                ' is spread over several pages.
                If intShisetsuNo <> bfDataSysKbn Or _
                    intShokushuNo <> bfDataShyCd Or _
                    intTourokuNo <> bfDataTrkDt _
                    Then

                    '初回以降
                    If bfDataSysKbn <> -1 Then
                        ' On a group change after the first row, one detail row is made from the
                        ' previous row's slot and then a TOTAL row is made. The page writes that
                        ' follow flush the finished group.
                        tmpPrintInfo = Nothing
                        tmpPrintInfo.strEiyouKa = New String(pro_EiyokaCnt - 1) {}
                        tmpPrintInfo.strEiyouKaSum = New String(pro_EiyokaCnt - 1) {}
                        tmpPrintInfo.strShintaiLv = tmpSum.strShintaiLv(bfShintaiLv)
                        tmpPrintInfo.strAddDate = tmpSum.strAddDate(bfShintaiLv)
                        tmpPrintInfo.strNennrei = tmpSum.strNennrei(bfShintaiLv)
                        tmpPrintInfo.strSex = tmpSum.strSex(bfShintaiLv)

                        tmpSumSyokuzi = tmpSum.intSumNinnzu(bfShintaiLv)
                        tmpPrintInfo.strNinnzu = Format(tmpSumSyokuzi, "#,##0")

                        intCntEI = 0
                        For m As Integer = 0 To pro_EiyokaCnt - 1
                            tmpSyozokuKojin = tmpSum.dblSumEiyouKa(bfShintaiLv, m)

                            ' Only 小数桁 0 to 3 have a format; any other value leaves the cell text
                            ' as Nothing.
                            Select Case pro_eiyoka(m + intCntEI).deci_keta
                                Case 0
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0")

                                Case 1
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.0")

                                Case 2
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.00")

                                Case 3
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.000")

                            End Select

                            ' The same 小数桁 decides the format of the weighted sum. Example: 小数桁 2
                            ' and a sum of 1234.5 print as 1,234.50.
                            tmpSyozokuKojin = tmpSum.dblSumEiyouKaSum(bfShintaiLv, m)

                            Select Case pro_eiyoka(m + intCntEI).deci_keta
                                Case 0
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0")

                                Case 1
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.0")

                                Case 2
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.00")

                                Case 3
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.000")

                            End Select

                            ' 脂肪+n-3,4
                            If pro_eiyoka(m + intCntEI).no = 3 _
                                OrElse pro_eiyoka(m + intCntEI).no = 7 Then

                                ' Steps past the two added entries behind this 3 or 7, so the next
                                ' m uses its own deci_keta and no.
                                intCntEI = intCntEI + 2

                            End If

                        Next

                        ' The structure is boxed into the ArrayList, so later assignments to
                        ' tmpPrintInfo do not reach the stored row.
                        tmpArrPrintInfo.Add(tmpPrintInfo)

                        ''合計日付をカウント
                        totalRowCnt = totalRowCnt + 1

                        '合計人数を加算
                        tmpTotal.intTotalNinnzu = tmpTotal.intTotalNinnzu + tmpSum.intSumNinnzu(bfShintaiLv)

                        'TOTAL月データ
                        intCntEI = 0
                        ' Adds the slot's weighted sums to the totals and refreshes the average
                        ' from them. fncHasuShori rounds with e_hasu_mode.sisyagonyu to the
                        ' entry's 小数桁.
                        For j As Integer = 0 To pro_EiyokaCnt - 1
                            tmpTotal.dblTotalEiyouKaSum(j) = tmpTotal.dblTotalEiyouKaSum(j) + tmpSum.dblSumEiyouKaSum(bfShintaiLv, j)
                            ' Skipped while the head count is 0, so the average stays 0 and
                            ' nothing is divided by zero.
                            If tmpTotal.intTotalNinnzu <> 0 Then
                                tmpTotal.dblTotalEiyouKaAvg(j) = _
                                                pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                                                tmpTotal.dblTotalEiyouKaSum(j) / tmpTotal.intTotalNinnzu, _
                                                pro_eiyoka(j + intCntEI).deci_keta)

                            End If

                            ' 脂肪+n-3,4
                            If pro_eiyoka(j + intCntEI).no = 3 _
                                OrElse pro_eiyoka(j + intCntEI).no = 7 Then

                                intCntEI = intCntEI + 2

                            End If

                        Next

                        'TOTAL日データ
                        tmpPrintInfo = Nothing
                        tmpPrintInfo.strEiyouKa = New String(pro_EiyokaCnt - 1) {}
                        tmpPrintInfo.strEiyouKaSum = New String(pro_EiyokaCnt - 1) {}
                        tmpPrintInfo.strShintaiLv = ""
                        tmpPrintInfo.strAddDate = ""
                        tmpPrintInfo.strNennrei = "TOTAL"
                        tmpPrintInfo.strSex = ""

                        tmpSumSyokuzi = tmpTotal.intTotalNinnzu
                        tmpPrintInfo.strNinnzu = Format(tmpSumSyokuzi, "#,##0")

                        intCntEI = 0
                        For m As Integer = 0 To pro_EiyokaCnt - 1

                            tmpSyozokuKojin = tmpTotal.dblTotalEiyouKaSum(m)

                            Select Case pro_eiyoka(m + intCntEI).deci_keta
                                Case 0
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0")

                                Case 1
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.0")

                                Case 2
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.00")

                                Case 3
                                    tmpPrintInfo.strEiyouKa(m) = Format(tmpSyozokuKojin, "#,##0.000")

                            End Select

                            tmpSyozokuKojin = tmpTotal.dblTotalEiyouKaAvg(m)

                            Select Case pro_eiyoka(m + intCntEI).deci_keta
                                Case 0
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0")

                                Case 1
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.0")

                                Case 2
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.00")

                                Case 3
                                    tmpPrintInfo.strEiyouKaSum(m) = Format(tmpSyozokuKojin, "#,##0.000")

                            End Select

                            ' 脂肪+n-3,4
                            If pro_eiyoka(m + intCntEI).no = 3 _
                                OrElse pro_eiyoka(m + intCntEI).no = 7 Then

                                intCntEI = intCntEI + 2

                            End If

                        Next

                        tmpArrPrintInfo.Add(tmpPrintInfo)
                        ''合計日付をカウント
                        totalRowCnt = totalRowCnt + 1

                        ' Pads the sheet so all buffered rows fit. Header and items are written,
                        ' the page is closed, and a new page begins for the next group.
                        subPageFormat(totalRowCnt)

                        'ページを跨いで帳票出力する時はここでヘッダーを設定
                        subOutputDataHead(tmpPrintHead)
                        subOutputData(tmpArrPrintInfo)

                        'スプレッド1ページ分印刷後に使用します
                        subNewPageLine(7, c_list.col_max, c_list.row_max_m, totalRowCnt - 1, 0, False)
                        '改ページを行って印字位置を初期化します
                        subNewPage("Sheet1")

                        '**************************
                        'bfData○○設定
                        bfDataSysKbn = -1
                        bfDataShyCd = -1
                        bfDataSpmCd = -1
                        bfDataTrkDt = -1
                        bfDataDtlDt = -1
                        bfDataHstIkoUmu = -1
                        totalRowCnt = 0
                        ' The buffer is emptied only after subOutputData has written it. The row
                        ' that caused the break is processed after this block, so its values start
                        ' the next page's sums and its keys become the new previous keys.
                        tmpArrPrintInfo.Clear()

                        '合計・平均加工データクリア
                        tmpSum = Nothing
                        ' Fresh arrays replace those of the finished page, so no sum carries over.
                        tmpSum.strShintaiLv = New String(pri_conSyoyouMax * 2 - 1) {}
                        tmpSum.strAddDate = New String(pri_conSyoyouMax * 2 - 1) {}
                        tmpSum.strNennrei = New String(pri_conSyoyouMax * 2 - 1) {}
                        tmpSum.strSex = New String(pri_conSyoyouMax * 2 - 1) {}
                        tmpSum.intSumNinnzu = New Integer(pri_conSyoyouMax * 2 - 1) {}
                        tmpSum.dblSumEiyouKa = New Double(pri_conSyoyouMax * 2 - 1, pro_EiyokaCnt - 1) {}
                        tmpSum.dblSumEiyouKaSum = New Double(pri_conSyoyouMax * 2 - 1, pro_EiyokaCnt - 1) {}

                        For j As Integer = 0 To pri_conSyoyouMax * 2 - 1
                            tmpSum.strShintaiLv(j) = ""
                            tmpSum.strAddDate(j) = ""
                            tmpSum.strNennrei(j) = ""
                            tmpSum.strSex(j) = ""
                            tmpSum.intSumNinnzu(j) = 0
                            For k As Integer = 0 To pro_EiyokaCnt - 1
                                tmpSum.dblSumEiyouKa(j, k) = 0
                                tmpSum.dblSumEiyouKaSum(j, k) = 0
                            Next k
                        Next j

                        ' 合計データクリア
                        tmpTotal = Nothing
                        ReDim tmpTotal.dblTotalEiyouKaSum(pro_EiyokaCnt - 1)
                        ReDim tmpTotal.dblTotalEiyouKaAvg(pro_EiyokaCnt - 1)
                        tmpTotal.intTotalNinnzu = 0
                        For l As Integer = 0 To pro_EiyokaCnt - 1
                            tmpTotal.dblTotalEiyouKaSum(l) = 0
                            tmpTotal.dblTotalEiyouKaAvg(l) = 0
                        Next l
                    End If
                End If

                '--------------------------------
                '○自由用データ設定
                '// ヘッダー部編集
                '// 明細部１行編集
                '--------------------------------
                nowItem = ""
                ' The label comes from the chosen condition, not from the row's own 身体活動レベル.
                ' Values outside 0 to 3 give an empty label.
                Select Case Me.pro_srtCdtn.intShintaiLv
                    Case 0
                        nowItem = ""
                    Case 1
                        nowItem = "1:低い"
                    Case 2
                        nowItem = "2:普通"
                    Case 3
                        nowItem = "3:高い"
                End Select

                ' Every row writes its slot's label, date, age name and sex, so the last row that
                ' falls into a slot decides what that slot prints.
                tmpSum.strShintaiLv(bfShyoyouCnt) = nowItem

                ' The date is stored as text. subOutputData later turns it into the 作成日 line.
                tmpSum.strAddDate(bfShyoyouCnt) = dr("登録日")

                tmpSum.strNennrei(bfShyoyouCnt) = dr("年齢名")
                ' Any 性別 other than 1 is shown as 女.
                tmpSum.strSex(bfShyoyouCnt) = IIf(dr("性別") = 1, "男", "女")

                ' Head counts of rows that share a slot add up.
                tmpSum.intSumNinnzu(bfShyoyouCnt) += dr("人数")

                ';日本人の食事摂取基準データの作成
                intCntEI = 0
                For m As Integer = 0 To pro_EiyokaCnt - 1
                    ' Nutrient values are read by column position. The first nutrient is at index
                    ' 8, so this depends on the SELECT order built in fncOvrGetDataTable. intCntEI
                    ' steps over the two _ADD columns that follow entries 3 and 7, so the column
                    ' read for m is m + 8, plus 2 for each 3 or 7 already passed.
                    tmpEiyoka = dr(m + 8 + intCntEI)

                    ' The case is chosen by the pro_eiyoka entry number, not by the column, so
                    ' reordering pro_eiyoka changes which conversion a column gets.
                    Select Case pro_eiyoka(m + intCntEI).no

                        ' n-3,4
                        Case 7, 8, 9, 47
                            ' KCAL / 1000 * value * 10 is KCAL × value / 100, which is then
                            ' divided by 9 and rounded to deci_keta. Example: 栄養価1_KCAL 2000 and
                            ' value 25 give 2 * 25 * 10 / 9 = 55.555…, which is 55.6 at one
                            ' decimal.
                            tmpNinnzu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                                                    (dr("栄養価1_KCAL") / 1000 * tmpEiyoka * 10) / 9, _
                                                     pro_eiyoka(m + intCntEI).deci_keta)

                            '一価不飽和脂肪酸+多価不飽和脂肪酸
                            If pro_eiyoka(m + intCntEI).no = 7 Then
                                ' For 7 the two _ADD columns are skipped before accumulating. The
                                ' sums still go to nutrient index m.
                                intCntEI = intCntEI + 2
                            End If

                            ' Both sums land on nutrient index m, whatever intCntEI has become.
                            ' Example: a converted 55.6 with 人数 20 adds 55.6 to the plain sum and
                            ' 1112 to the weighted sum.
                            tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) + tmpNinnzu
                            tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) + tmpNinnzu * dr("人数")

                            ' 糖類
                        Case 11
                            ' Same conversion, but with divisor 4. Example: KCAL 2000 and value 10
                            ' give 2 * 10 * 10 / 4 = 50.
                            tmpNinnzu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                                                    (dr("栄養価1_KCAL") / 1000 * tmpEiyoka * 10) / 4, _
                                                     pro_eiyoka(m + intCntEI).deci_keta)
                            ' Example: a converted 50 with 人数 3 adds 50 to the plain sum and 150
                            ' to the weighted sum.
                            tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) + tmpNinnzu
                            tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) + tmpNinnzu * dr("人数")

                            ' 蛋白質,脂肪
                        Case 3, 4, 5

                            ' The value is converted from 栄養価1_KCAL with divisor 4 only when 基準値区分
                            ' is 4. For any other 区分 the stored value is used unchanged.
                            If dr("基準値区分") = 4 Then
                                tmpNinnzu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                                                    (dr("栄養価1_KCAL") / 1000 * tmpEiyoka * 10) / 4, _
                                                     pro_eiyoka(m + intCntEI).deci_keta)

                            Else
                                ' Here the column value is summed as read, with no rounding.
                                tmpNinnzu = tmpEiyoka
                            End If

                            tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) + tmpNinnzu
                            tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) + tmpNinnzu * dr("人数")

                            ' For 7 the skip comes before the sums and here it comes after them.
                            ' The effect is the same, because the sums use m.
                            If pro_eiyoka(m + intCntEI).no = 3 Then
                                intCntEI = intCntEI + 2
                            End If

                        Case Else
                            ' Example: a value of 12.5 with 人数 4 adds 12.5 to the plain sum and 50
                            ' to the weighted sum.
                            tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKa(bfShyoyouCnt, m) + tmpEiyoka
                            tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) = tmpSum.dblSumEiyouKaSum(bfShyoyouCnt, m) + dr("人数") * tmpEiyoka
                    End Select

                Next

                ' The current keys become the previous keys for the next row's group test.
                bfDataSysKbn = intShisetsuNo
                bfDataShyCd = intShokushuNo
                bfDataSpmCd = intShintaiNo
                bfDataTrkDt = intTourokuNo
                bfDataDtlDt = intNennreiNo
                bfDataHstIkoUmu = intSexNo
                bfShintaiLv = bfShyoyouCnt
                '---------------------------------------------------------------
                'プログレスバー更新処理
                '---------------------------------------------------------------
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
                '---------------------------------------------------------------
                '-------------------------------

            Next

            'セットしたデータをバッファします。
            For m As Integer = 0 To pri_conSyoyouMax * 2 - 1

                tmpPrintInfo = Nothing
                tmpPrintInfo.strEiyouKa = New String(pro_EiyokaCnt - 1) {}
                tmpPrintInfo.strEiyouKaSum = New String(pro_EiyokaCnt - 1) {}

                tmpPrintInfo.strShintaiLv = tmpSum.strShintaiLv(m)
                tmpPrintInfo.strAddDate = tmpSum.strAddDate(m)
                tmpPrintInfo.strNennrei = tmpSum.strNennrei(m)
                tmpPrintInfo.strSex = tmpSum.strSex(m)

                tmpSumSyokuzi = tmpSum.intSumNinnzu(m)
                tmpPrintInfo.strNinnzu = Format(tmpSumSyokuzi, "#,##0")

                intCntEI = 0

                For n As Integer = 0 To pro_EiyokaCnt - 1
                    ' Same formatting as in the group-break path, now for slot m.
                    tmpSyozokuKojin = tmpSum.dblSumEiyouKa(m, n)

                    Select Case pro_eiyoka(n + intCntEI).deci_keta
                        Case 0
                            tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0")

                        Case 1
                            tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.0")

                        Case 2
                            tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.00")

                        Case 3
                            tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.000")

                    End Select

                    tmpSyozokuKojin = tmpSum.dblSumEiyouKaSum(m, n)

                    Select Case pro_eiyoka(n + intCntEI).deci_keta
                        Case 0
                            tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0")

                        Case 1
                            tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.0")

                        Case 2
                            tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.00")

                        Case 3
                            tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.000")

                    End Select

                    ' 脂肪+n-3,4
                    If pro_eiyoka(n + intCntEI).no = 3 _
                        OrElse pro_eiyoka(n + intCntEI).no = 7 Then

                        intCntEI = intCntEI + 2

                    End If

                Next

                ' Empty slots are added too, so every page printed here has the same 32 detail
                ' rows.
                tmpArrPrintInfo.Add(tmpPrintInfo)

                ''合計日付をカウント
                totalRowCnt = totalRowCnt + 1

                '合計人数を加算
                tmpTotal.intTotalNinnzu = tmpTotal.intTotalNinnzu + tmpSum.intSumNinnzu(m)

                'TOTAL月データ
                intCntEI = 0
                For k As Integer = 0 To pro_EiyokaCnt - 1
                    tmpTotal.dblTotalEiyouKaSum(k) = tmpTotal.dblTotalEiyouKaSum(k) + tmpSum.dblSumEiyouKaSum(m, k)
                    ' The average is recomputed after each slot from the running sums, and only
                    ' the value left after the last slot is printed. Example: a weighted sum of
                    ' 1200 over 30 people gives 40. While the head count is 0 the average stays 0
                    ' instead of dividing by zero.
                    If tmpTotal.intTotalNinnzu <> 0 Then
                        tmpTotal.dblTotalEiyouKaAvg(k) = _
                                        pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                                        tmpTotal.dblTotalEiyouKaSum(k) / tmpTotal.intTotalNinnzu, _
                                        pro_eiyoka(k + intCntEI).deci_keta)

                    End If

                    ' 脂肪+n-3,4
                    If pro_eiyoka(k + intCntEI).no = 3 _
                        OrElse pro_eiyoka(k + intCntEI).no = 7 Then

                        intCntEI = intCntEI + 2

                    End If

                Next

            Next

            'TOTAL日データ
            tmpPrintInfo = Nothing
            tmpPrintInfo.strEiyouKa = New String(pro_EiyokaCnt - 1) {}
            tmpPrintInfo.strEiyouKaSum = New String(pro_EiyokaCnt - 1) {}
            tmpPrintInfo.strShintaiLv = ""
            tmpPrintInfo.strAddDate = ""
            ' This marker string is what subOutputData tests to switch to the total layout.
            tmpPrintInfo.strNennrei = "TOTAL"
            tmpPrintInfo.strSex = ""
            tmpSumSyokuzi = tmpTotal.intTotalNinnzu

            tmpPrintInfo.strNinnzu = Format(tmpSumSyokuzi, "#,##0")

            intCntEI = 0
            For n As Integer = 0 To pro_EiyokaCnt - 1
                tmpSyozokuKojin = tmpTotal.dblTotalEiyouKaSum(n)

                Select Case pro_eiyoka(n + intCntEI).deci_keta
                    Case 0
                        tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0")

                    Case 1
                        tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.0")

                    Case 2
                        tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.00")

                    Case 3
                        tmpPrintInfo.strEiyouKa(n) = Format(tmpSyozokuKojin, "#,##0.000")

                End Select

                ' The averages go into strEiyouKaSum, so on the TOTAL row that field holds
                ' averages rather than weighted sums.
                tmpSyozokuKojin = tmpTotal.dblTotalEiyouKaAvg(n)

                Select Case pro_eiyoka(n + intCntEI).deci_keta
                    Case 0
                        tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0")

                    Case 1
                        tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.0")

                    Case 2
                        tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.00")

                    Case 3
                        tmpPrintInfo.strEiyouKaSum(n) = Format(tmpSyozokuKojin, "#,##0.000")

                End Select

                ' 脂肪+n-3,4
                If pro_eiyoka(n + intCntEI).no = 3 _
                    OrElse pro_eiyoka(n + intCntEI).no = 7 Then

                    intCntEI = intCntEI + 2

                End If

            Next

            tmpArrPrintInfo.Add(tmpPrintInfo)

            ''合計日付をカウント
            totalRowCnt = totalRowCnt + 1

            ' The rows are counted before writing, so the item area grows first whenever more than
            ' 34 are buffered.
            subPageFormat(totalRowCnt)

            'ページを跨いで帳票出力する時はここでヘッダーを設定
            subOutputDataHead(tmpPrintHead)

            subOutputData(tmpArrPrintInfo)

            'スプレッド1ページ分印刷後に使用します
            subNewPageLine(7, c_list.col_max, c_list.row_max_m, totalRowCnt - 1, 0, False)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Writes each nutrient's name and unit as the heading of its column pair. It reads only
    ''' pro_eiyoka and pro_EiyokaCnt, so fncOvrGetDataTable must have run first.
    ''' </summary>
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)

        Dim Mes As String = ""
        Dim col As Integer = 0
        Dim row As Integer = 0
        Dim cntEI As Integer = 0

        Try
            '------------------------------------
            '項目部品設定
            '------------------------------------
            '表題
            row = c_list.row_start_header
            ' i counts printed columns and cntEI counts the added entries passed so far.
            For i As Integer = 0 To pro_EiyokaCnt - 1
                With pro_eiyoka(i + cntEI)
                    ' For i = 0 the headings land in columns 4 and 16, on rows 6 and 7.
                    col = c_list_col.eiyouka1 + i
                    Mes = .name
                    ' Names go in row 6 and units in row 7, repeated 12 columns to the right for
                    ' the weighted block.
                    Call subDataItemSet(col, row + 5, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.eiyouka1 + i
                    Mes = .tani
                    Call subDataItemSet(col, row + 6, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.eiyouka1 + i + 12
                    Mes = .name
                    Call subDataItemSet(col, row + 5, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.eiyouka1 + i + 12
                    Mes = .tani
                    Call subDataItemSet(col, row + 6, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    ' 脂肪+n-3,4
                    If .no = 3 _
                        OrElse .no = 7 Then

                        ' Skips the added 3/7 entries. The column comes from i and the entry from
                        ' i + cntEI, so the added entries get no heading of their own.
                        cntEI = cntEI + 2

                    End If
                End With

            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    '-------------------
    '明細部の印字
    '-------------------
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)

        Dim Mes As String = ""
        Dim col As Integer = 0

        Dim tmpPrintInfo As srtPrintMeisai
        Dim writeRow As Integer = 0
        Dim writeCount As Integer = 0
        ' Set once the 作成日 header has been written, so later rows do not overwrite it.
        Dim blnHead As Boolean = False

        Try

            ' 印字開始行
            writeRow = fncGetRowStart()

            ' One sheet row per buffered entry, starting at fncGetRowStart(). Entry j goes to that
            ' start row plus j - 1.
            writeCount = prm_arrPrintInfo.Count
            For j As Integer = 1 To writeCount
                tmpPrintInfo = CType(prm_arrPrintInfo.Item(j - 1), srtPrintMeisai)

                ' The 身体活動レベル label and 作成日 in row 3 come from the first entry that has a date
                ' (a slot into which no row fell keeps its strings empty).
                If Not blnHead AndAlso tmpPrintInfo.strAddDate <> "" Then
                    blnHead = True

                    ' The level label goes at column 3 and 作成日 at column 6, both in header row 3.
                    col = c_list_col.ninnzu
                    Mes = tmpPrintInfo.strShintaiLv
                    Call subDataItemSet(col, 3, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.ninnzu + 3
                    Mes = tmpPrintInfo.strAddDate
                    ' fncGetYmdJp formats the stored 登録日 and fncGetYoubiName adds the weekday in
                    ' the e_week_fmt.kakko style.
                    Mes = "作成日：" & pro_clsDate.fncGetYmdJp(Mes, False, True) & " " & pro_clsDate.fncGetYoubiName(Mes, clsEnum.e_week_fmt.kakko)
                    Call subDataItemSet(col, 3, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                End If

                ' strNennrei equal to "TOTAL" is the only test that selects the total-row layout.
                If tmpPrintInfo.strNennrei <> "TOTAL" Then

                    ' Age name in column 1, sex in column 2 and head count in column 3.
                    col = c_list_col.nennrei
                    Mes = tmpPrintInfo.strNennrei
                    Call subDataItemSet(col, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.sex
                    Mes = tmpPrintInfo.strSex
                    Call subDataItemSet(col, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    col = c_list_col.ninnzu
                    Mes = tmpPrintInfo.strNinnzu
                    Call subDataItemSet(col, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    For k As Integer = 0 To pro_EiyokaCnt - 1
                        ' The weighted block sits a fixed 12 columns right of the per-person
                        ' block. At most 12 nutrients fit before the two blocks overlap.
                        col = c_list_col.eiyouka1 + k

                        '食事摂取基準の時
                        If Me.pro_srtCdtn.intShintaiLv > 0 Then
                            Mes = tmpPrintInfo.strEiyouKa(k)
                            Call subDataItemSet(col, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                        End If
                        ' The weighted value is printed whatever the level.
                        Mes = tmpPrintInfo.strEiyouKaSum(k)
                        Call subDataItemSet(col + 12, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    Next

                Else
                    ' The TOTAL row shows only the head count. The age and sex columns stay empty.
                    col = c_list_col.ninnzu
                    Mes = tmpPrintInfo.strNinnzu
                    Call subDataItemSet(col, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    For k As Integer = 0 To pro_EiyokaCnt - 1
                        col = c_list_col.eiyouka1 + k
                        ' For TOTAL, strEiyouKa holds the weighted total and strEiyouKaSum the
                        ' average. Both go in the right block, the average one row lower, while
                        ' writeRow and totalRowCnt advance by one.
                        Mes = tmpPrintInfo.strEiyouKa(k)
                        Call subDataItemSet(col + 12, writeRow, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                        Mes = tmpPrintInfo.strEiyouKaSum(k)
                        Call subDataItemSet(col + 12, writeRow + 1, Mes, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                    Next
                End If
                ' TOTAL is always the last entry put in the buffer before subOutputData runs, so
                ' the average row at writeRow + 1 is the lowest row written.
                writeRow = writeRow + 1
            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
