' Prints a per-day menu sheet in which each dish lists its ingredients with per-person grams,
' energy and one value placed in a diet-type column, with a 小計 after every meal time and a 合計
' closing each group. subSetCondition stores the selection in pro_srtCdtn, and the overrides read
' it to build the query fragments, the header rows and the allergy marking. subOvrDataSet walks
' the returned rows as a control break, turning each into srtPrintMeisai lines collected in an
' ArrayList. When facility, food type, branch or date changes, it flushes that list through
' subPageFormat and subOutputData and starts a new page, so each page holds one group. Subtotal
' and total sums live in two accumulator structures that are reset together with the list.
Option Explicit On

Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard

Partial Public Class clsHPrintPrintKoukanTounyou
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Border colour used with e_line.continuous for every top and bottom line drawn in
    ''' subOutputData.
    ''' </summary>
    Private Const pro_GRID_LINE_COLOR As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Black    '罫線色

    ''' <summary>
    ''' Maps the one line style used here onto the report library's thin border, so border calls in
    ''' subOutputData pass e_line.continuous instead of the library enum.
    ''' </summary>
    Private Enum e_line
        continuous = AdvanceSoftware.VBReport7.BorderStyle.Thin     '実線
    End Enum

    ''' <summary>
    ''' 指定範囲内の開始行(base(0)の為、1行目指定は"0"）
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list
        row_start_header = 1
        col_start_header_m = 1
        row_start_item = 7
        row_max = 66
        row_max_m = 60
        col_max = 12

        row_item_row_max = 60
        row_item_cnt_max = 60
    End Enum

    ''' <summary>
    ''' Sheet column of each detail field. Column 1 (konsyokunm) holds every kind of label: meal
    ''' headers, dish names, ingredient names, blank spacers and the 小計/合計 captions.
    ''' </summary>
    Private Enum c_list_col
        konsyokunm = 1  ''献立メニュー名
        hitori_g = 2  ''一人分量g
        enrgy_kcal = 3  ''エネルギー
        hyou_1 = 4  '普通食
        hyou_2 = 5  '軟菜食
        hyou_3 = 6  'ミキサー食
        hyou_4 = 7  ''流動食
        hyou_5 = 8  '糖尿食
        hyou_6 = 9  '行事食
        fuhyou_1 = 10  ''高たんぱく
        fuhyou_2 = 11  ''脂質エネルギー控えめ
        fuhyou_3 = 12  '食塩控えめ
    End Enum
    ''ヘッダ出力列
    Private Enum c_header_col
        title = 2  ''ﾀｲﾄﾙ
        shisetsu = 1  ''施設名
        kondate_kikan = 1  '献立期間
        KonKindNm = 2
        shokushu = 4  ''食種
        Eda = 6  ''枝番
        print_date = 12  ''印刷日
        ouin = 9  ''押印
        ouin_offx = -3  ''押印X方向調整列数
    End Enum

    ''■抽出条件用構造体
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No '施設名
        Dim srtDate As CdtnSub_RangeDt  '献立日
        Dim srtShokushu As CdtnSub_No  '食種
        Dim srtEda As CdtnSub_No    '献立枝番
        Dim intKonKind As e_kon_kind    ''献立区分
        Dim strKonKindNm As String    ''献立区分名称
        Dim blnAlrMark As Boolean     ''アレルギーマーク
        Dim printKind As e_print_kind 'A/B組み合わせ区分
    End Structure

    ''' <summary>ヘッダー印刷内容</summary>
    Protected Structure srtPrintHead
        Dim strTitle As String                             '帳票タイトル
    End Structure
    ''' <summary>
    ''' Instance state shared between subSetCondition and the print overrides; until subSetCondition
    ''' runs, every field keeps its default zero or Nothing.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn    ''ヘッダタイトル用


#Region " 印刷用構造体 "

    ''' <summary>
    ''' 明細情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintMeisai
        ''' <summary>
        ''' One printed line; the same structure serves meal headers, dish rows, ingredient rows,
        ''' blank spacers and subtotal/total rows. Fields that are never assigned stay Nothing, and
        ''' the two border flags are True only on 小計 and 合計 lines.
        ''' </summary>
        Dim strKonDate As String   ' 献立日付
        Dim strKonSyokuNm As String    '献立種別名
        Dim strHitori_g As String ' 一人分量g
        Dim strEnrgy_kcal As String ' エネルギー
        Dim strHyou_1 As String    ' 普通食
        Dim strHyou_2 As String    '  軟菜食
        Dim strHyou_3 As String    ' ミキサー食
        Dim strHyou_4 As String    '流動食
        Dim strHyou_5 As String    ' 糖尿食
        Dim strHyou_6 As String   ' 行事食
        Dim strFuHyou_1 As String    ' 高たんぱく
        Dim strFuHyou_2 As String    ' 脂質エネルギー控えめ
        Dim strFuHyou_3 As String    ' 食塩控えめ
        Dim blnSetLineTop As Boolean
        Dim blnSetLineBottom As Boolean
    End Structure

    ''' <summary>
    ''' 小計情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintSubMeisai
        ''' <summary>
        ''' Running sums for the current meal time (時間区分), cleared whenever the meal time changes or
        ''' a group ends. Hyou_6 sums grams (ROUND一人分量g1表), unlike the other diet columns, which sum
        ''' ROUNDエネルギーkcal表.
        ''' </summary>
        Dim dblSubHitori_g As Double           ''一人分量g
        Dim dblSubEnrgy_kcal As Double           ''エネルギーKCAL
        Dim dblSubHyou_1 As Double           ''普通食
        Dim dblSubHyou_2 As Double           ''軟菜食
        Dim dblSubHyou_3 As Double           ''ミキサー食
        Dim dblSubHyou_4 As Double           ''流動食
        Dim dblSubHyou_5 As Double           ''糖尿食
        Dim dblSubHyou_6 As Double           ''行事食
        Dim dblSubFuHyou_1 As Double           ''高たんぱく
        Dim dblSubFuHyou_2 As Double           ''脂質エネルギー控えめ
        Dim dblSubFuHyou_3 As Double           ''食塩控えめ
    End Structure

    Protected Structure srtPrintTotalMeisai
        ''' <summary>
        ''' Running sum of the current group's subtotals. Each subtotal is added once, at the moment
        ''' its 小計 line is built, so the 合計 equals the sum of the group's stored subtotals (Hyou_6
        ''' after its rounding).
        ''' </summary>
        Dim dblTotalHitori_g As Double           ''一人分量g
        Dim dblTotalEnrgy_kcal As Double           ''エネルギーKCAL
        Dim dblTotalHyou_1 As Double           ''普通食
        Dim dblTotalHyou_2 As Double           ''軟菜食
        Dim dblTotalHyou_3 As Double           ''ミキサー食
        Dim dblTotalHyou_4 As Double           ''流動食
        Dim dblTotalHyou_5 As Double           ''糖尿食
        Dim dblTotalHyou_6 As Double           ''行事食
        Dim dblTotalFuHyou_1 As Double           ''高たんぱく
        Dim dblTotalFuHyou_2 As Double           ''脂質エネルギー控えめ
        Dim dblTotalFuHyou_3 As Double           ''食塩控えめ
    End Structure


#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' The base class is set up with the form first; the helper is then created with this
        ' instance.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' 条件を設定する
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名称</param>
    ''' <param name="prm_strDateS">開始年月日</param>
    ''' <param name="prm_strDateE">終了年月日</param>
    ''' <param name="prm_intShokushuNo">食種番号</param>
    ''' <param name="prm_strShokushuNm">食種名称</param>
    ''' <param name="prm_intSelNo">献立枝番</param>
    ''' <param name="prm_strSelNm">献立枝番名</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String _
                               , ByVal prm_strDateS As String, ByVal prm_strDateE As String _
                               , ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String _
                               , ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String _
                               , ByVal prm_intKonKind As Integer, ByVal prm_strKonKindNm As String _
                               , ByVal prm_blnAlrMark As Boolean, ByVal prm_printkind As e_print_kind)

        ' Must run before printing, because the overrides read only pro_srtCdtn. prm_intKonKind
        ' arrives as an Integer and is stored in the e_kon_kind field; fncOvrGetDataTable compares
        ' it with e_kon_kind.yotei to choose between the 予定 and 実績 tables.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        '■■　献立期間
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.intKonKind = prm_intKonKind
        pro_srtCdtn.strKonKindNm = prm_strKonKindNm
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        pro_srtCdtn.printKind = prm_printkind

    End Sub

    ''' <summary>
    ''' 印刷初期処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Sets the first detail row before any output; subOutputData starts writing at
            ' fncGetRowStart and subPageFormat inserts rows relative to it.
            Call subSetRowStart(c_list.row_start_item)
            Return True

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    ''' <summary>
    ''' DataTableを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim enmDtKind As e_data_kind
        Dim strTLw As String
        Dim strTbl As String
        Dim strOrder As String

        Try
            ' p_Print121 selects which query fncGetTblData runs; this method supplies only the
            ' filter, range and table fragments.
            enmDtKind = e_data_kind.p_Print121
            strTLw = "" 'クエリ名
            ' e_kon_kind.yotei reads the 予定 tables; any other value reads the 実績 tables.
            If pro_srtCdtn.intKonKind = e_kon_kind.yotei Then
                strTLw = "T_献立予定料理"
            Else
                strTLw = "T_献立実績料理"
            End If
            strTbl = ""

            ' The filter is three equality tests on the chosen table, with the numbers inserted as
            ' text. With facility 3, food type 2, branch 1 and the yotei kind it becomes "
            ' T_献立予定料理.施設番号 = 3 AND T_献立予定料理.食種区分 = 2 AND T_献立予定料理.献立枝番 = 1 ".
            strTbl += String.Format(" {0}.施設番号 = {1} ", strTLw, pro_srtCdtn.srtShisetsu.intNo)

            strTbl += String.Format("AND {0}.食種区分 = {1} ", strTLw, pro_srtCdtn.srtShokushu.intNo)
            strTbl += String.Format("AND {0}.献立枝番 = {1} ", strTLw, pro_srtCdtn.srtEda.intNo)

            ''１）献立日付
            strOrder = ""
            ' strOrder does not hold a sort order. It holds the date range as a BETWEEN fragment,
            ' with both bounds quoted exactly as given, followed by two table names each preceded
            ' by a tab. The whole string goes in as the fifth argument of fncGetTblData.
            strOrder = String.Format(" BETWEEN '{0}' AND '{1}' ", pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)


            ' The dish and ingredient table pair follows the same yotei/実績 choice as strTLw, so
            ' the filter and the range refer to the same kind of menu.
            If pro_srtCdtn.intKonKind = e_kon_kind.yotei Then
                strOrder += vbTab + String.Format(" {0} ", "T_献立予定料理")
                strOrder += vbTab + String.Format(" {0} ", "T_献立予定食品")
            Else
                strOrder += vbTab + String.Format(" {0} ", "T_献立実績料理")
                strOrder += vbTab + String.Format(" {0} ", "T_献立実績食品")
            End If

            ' Empty strings fill the remaining fragment slots; the query runs against the database
            ' chosen by e_db_kind.ego.
            Return pro_clsDb.fncGetTblData(enmDtKind, "", strTbl, "", strOrder, "", e_db_kind.ego)

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Function

    ''' <summary>
    ''' ヘッダ情報にデータ追加
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Dim RowNum As Integer

        Try
            ' Header layout: row 1 holds the title and the stamp box, and row 2 the facility name.
            ' Row 3 holds the menu kind, food type, branch name and print date side by side, in
            ' the columns of c_header_col.
            RowNum = 0
            RowNum = 1
            '1)ﾀｲﾄﾙ
            Call subHeadItemSetTitle(c_header_col.title, RowNum, "")

            '1.1)押印欄
            Call subHeadItemSetOuin_S(c_header_col.ouin, RowNum, c_header_col.ouin_offx)

            ' Each header row is placed by advancing RowNum, so inserting a new header line here
            ' moves all the lines that follow it.
            RowNum += 1
            ''2)施設名
            Call subHeadItemSetItem(c_header_col.shisetsu, RowNum, pro_srtCdtn.srtShisetsu.strNm)
            RowNum += 1
            ''3)献立種類
            Call subHeadItemSetItem(c_header_col.KonKindNm, RowNum, pro_srtCdtn.strKonKindNm)
            ''4)食種
            Call subHeadItemSetItem(c_header_col.shokushu, RowNum, pro_srtCdtn.srtShokushu.strNm)
            ''5)献立枝番
            Call subHeadItemSetItem(c_header_col.Eda, RowNum, pro_srtCdtn.srtEda.strNm)
            ''6)印刷日付
            Call subHeadItemSetPrintDate(c_header_col.print_date, RowNum)

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' 明細出力数に従ってページ追加
    ''' </summary>
    ''' <param name="prm_RowCnt"></param>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)

        ' Long is used for the counter because the loop bound below comes back from IIf as an
        ' Object.
        Dim Cnt As Long

        Try
            ''1ページの最大行数よりオーバー？
            If prm_RowCnt > c_list.row_max_m Then

                ' The upper bound works out to ceil(prm_RowCnt / 60) × 60. Math.Round gives the
                ' nearest page count, and one page is added when that count was rounded down.
                ' Counting from 61, one row is inserted per pass for every page after the first.
                ' Example: 130 lines → 130/60 ≈ 2.17 rounds to 2, and 120 < 130, so the bound is
                ' 180 and 120 rows are inserted. For 100 lines, 1.67 rounds to 2 and 120 ≥ 100, so
                ' the bound is 120 and 60 rows are inserted.
                For Cnt = (c_list.row_max_m + 1) To IIf((Math.Round(prm_RowCnt / c_list.row_max_m, System.MidpointRounding.AwayFromZero) * c_list.row_max_m) < prm_RowCnt, (Math.Round(prm_RowCnt / c_list.row_max_m, System.MidpointRounding.AwayFromZero) + 1) * c_list.row_max_m, (Math.Round(prm_RowCnt / c_list.row_max_m, System.MidpointRounding.AwayFromZero) * c_list.row_max_m))
                    ' Each pass passes the two rows right after the detail start row, so the
                    ' insertion point stays at the top of the detail area and does not move
                    ' towards its end.
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub


    ''' <summary>
    ''' データ内容のセット（行固定印刷・RowBreak=Falseの場合はここをオーバーライド）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ''■行単位出力情報変数1(明細)
        ''■行単位出力情報変数2(小計)
        ''■行単位出力情報変数3(総計)

        Dim dt As DataRow '← オリジナルデータ（但し、事前のソートにより必要な順になっていることが前提）
        Dim srtPrintHead As srtPrintHead
        Dim srtPrintMeisai As srtPrintMeisai
        Dim srtPrintSubMeisai As srtPrintSubMeisai
        Dim srtPrintTotalMeisai As srtPrintTotalMeisai

        ' arrPrintInfo holds the current group's lines in print order. intMeisaiCnt is incremented
        ' with every Add and reset with every Clear, so it always equals arrPrintInfo.Count. That
        ' count is what subPageFormat and subNewPageLine size the page by.
        Dim arrPrintInfo As ArrayList
        Dim strBfrShisetsuNo As String '施設番号
        Dim dblTmpHitori_g As Double
        Dim intMeisaiCnt As Integer ''# 明細出力数

        ''前レコード値保持用
        Dim intK1_Before As Integer = -1
        ' Previous-row keys for the control break: K1–K4 are facility, food type, branch and menu
        ' date, and K5–K6 are meal time and dish number. The value -1 means "no previous row",
        ' which the checks below use to tell the first row of a group from a change.
        Dim intK2_Before As Integer = -1
        Dim intK3_Before As Integer = -1
        Dim intK4_Before As Integer = -1
        Dim intK5_Before As Integer = -1
        Dim intK6_Before As Integer = -1

        Dim intK5_Data As Integer 'データの時間区分
        Dim intK6_Data As Integer 'データの料理番号

        intMeisaiCnt = 0 ''初期化

        arrPrintInfo = New ArrayList
        strBfrShisetsuNo = ""

        dblTmpHitori_g = 0

        Try

            '小計用
            srtPrintSubMeisai = Nothing
            srtPrintSubMeisai.dblSubHitori_g = 0
            srtPrintSubMeisai.dblSubEnrgy_kcal = 0
            srtPrintSubMeisai.dblSubHyou_1 = 0
            srtPrintSubMeisai.dblSubHyou_2 = 0
            srtPrintSubMeisai.dblSubHyou_3 = 0
            srtPrintSubMeisai.dblSubHyou_4 = 0
            srtPrintSubMeisai.dblSubHyou_5 = 0
            srtPrintSubMeisai.dblSubHyou_6 = 0
            srtPrintSubMeisai.dblSubFuHyou_1 = 0
            srtPrintSubMeisai.dblSubFuHyou_2 = 0
            srtPrintSubMeisai.dblSubFuHyou_3 = 0

            '総合計用
            srtPrintTotalMeisai = Nothing
            srtPrintTotalMeisai.dblTotalHitori_g = 0
            srtPrintTotalMeisai.dblTotalEnrgy_kcal = 0
            srtPrintTotalMeisai.dblTotalHyou_1 = 0
            srtPrintTotalMeisai.dblTotalHyou_2 = 0
            srtPrintTotalMeisai.dblTotalHyou_3 = 0
            srtPrintTotalMeisai.dblTotalHyou_4 = 0
            srtPrintTotalMeisai.dblTotalHyou_5 = 0
            srtPrintTotalMeisai.dblTotalHyou_6 = 0
            srtPrintTotalMeisai.dblTotalFuHyou_1 = 0
            srtPrintTotalMeisai.dblTotalFuHyou_2 = 0
            srtPrintTotalMeisai.dblTotalFuHyou_3 = 0

            ' Breaks compare each row only with the one before it. The table must therefore arrive
            ' ordered by facility, food type, branch, date, meal time and dish number; otherwise
            ' one group is split over several pages.
            For intIdx As Integer = 0 To prm_dt.Rows.Count - 1
                '明細
                dt = prm_dt.Rows(intIdx)
                ' Every key is read with Integer.Parse, the date included, so each must be a
                ' digit-only value. A DBNull or non-numeric key throws and is rewrapped by the
                ' Catch below.
                Dim K1_Data As Integer = Integer.Parse(dt("施設番号"))
                Dim K2_Data As Integer = Integer.Parse(dt("食種区分"))
                Dim K3_Data As Integer = Integer.Parse(dt("献立枝番"))
                Dim K4_Data As Integer = Integer.Parse(dt("献立日"))
                intK5_Data = Integer.Parse(dt("時間区分"))
                intK6_Data = Integer.Parse(dt("料理番号"))

                ''見出しが変わったら小計・総合計を出力して改ページ
                If (K1_Data <> intK1_Before) Or (K2_Data <> intK2_Before) Or (K3_Data <> intK3_Before) Or (K4_Data <> intK4_Before) Then

                    If intK1_Before <> -1 Then

                        ' Closing a group: a spacer line, the 小計 of the last meal time, its
                        ' addition to the total, and then the 合計 line. The block after Next
                        ' repeats this sequence for the final group.
                        srtPrintMeisai = Nothing
                        srtPrintMeisai.strKonSyokuNm = ""
                        arrPrintInfo.Add(srtPrintMeisai)
                        intMeisaiCnt += 1

                        '小計出力
                        srtPrintMeisai = Nothing
                        srtPrintMeisai.strKonSyokuNm = "　　　　　小　　計"
                        srtPrintMeisai.strHitori_g = Format(srtPrintSubMeisai.dblSubHitori_g, "#0.00")
                        srtPrintMeisai.strEnrgy_kcal = Format(srtPrintSubMeisai.dblSubEnrgy_kcal, "#0")
                        srtPrintMeisai.strHyou_1 = Format(srtPrintSubMeisai.dblSubHyou_1, "#0.0")
                        srtPrintMeisai.strHyou_2 = Format(srtPrintSubMeisai.dblSubHyou_2, "#0.0")
                        srtPrintMeisai.strHyou_3 = Format(srtPrintSubMeisai.dblSubHyou_3, "#0.0")
                        srtPrintMeisai.strHyou_4 = Format(srtPrintSubMeisai.dblSubHyou_4, "#0.0")
                        srtPrintMeisai.strHyou_5 = Format(srtPrintSubMeisai.dblSubHyou_5, "#0.0")
                        ' Only Hyou_6 is passed through fncHasuShori (sisyagonyu, 1) before
                        ' display, and that rounded value is what the total adds below. The other
                        ' columns are rounded only by Format, so their stored sums stay unrounded.
                        srtPrintSubMeisai.dblSubHyou_6 = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, srtPrintSubMeisai.dblSubHyou_6, 1)
                        srtPrintMeisai.strHyou_6 = Format(srtPrintSubMeisai.dblSubHyou_6, "#0.0")

                        srtPrintMeisai.strFuHyou_1 = Format(srtPrintSubMeisai.dblSubFuHyou_1, "#0.0")
                        srtPrintMeisai.strFuHyou_2 = Format(srtPrintSubMeisai.dblSubFuHyou_2, "#0.0")
                        srtPrintMeisai.strFuHyou_3 = Format(srtPrintSubMeisai.dblSubFuHyou_3, "#0.0")

                        ' Both flags make subOutputData draw lines above and below this row across
                        ' columns 1 to 12.
                        srtPrintMeisai.blnSetLineTop = True
                        srtPrintMeisai.blnSetLineBottom = True

                        arrPrintInfo.Add(srtPrintMeisai)
                        intMeisaiCnt += 1

                        srtPrintTotalMeisai.dblTotalHitori_g = srtPrintTotalMeisai.dblTotalHitori_g + srtPrintSubMeisai.dblSubHitori_g
                        srtPrintTotalMeisai.dblTotalEnrgy_kcal = srtPrintTotalMeisai.dblTotalEnrgy_kcal + srtPrintSubMeisai.dblSubEnrgy_kcal
                        srtPrintTotalMeisai.dblTotalHyou_1 = srtPrintTotalMeisai.dblTotalHyou_1 + srtPrintSubMeisai.dblSubHyou_1
                        srtPrintTotalMeisai.dblTotalHyou_2 = srtPrintTotalMeisai.dblTotalHyou_2 + srtPrintSubMeisai.dblSubHyou_2
                        srtPrintTotalMeisai.dblTotalHyou_3 = srtPrintTotalMeisai.dblTotalHyou_3 + srtPrintSubMeisai.dblSubHyou_3
                        srtPrintTotalMeisai.dblTotalHyou_4 = srtPrintTotalMeisai.dblTotalHyou_4 + srtPrintSubMeisai.dblSubHyou_4
                        srtPrintTotalMeisai.dblTotalHyou_5 = srtPrintTotalMeisai.dblTotalHyou_5 + srtPrintSubMeisai.dblSubHyou_5
                        srtPrintTotalMeisai.dblTotalHyou_6 = srtPrintTotalMeisai.dblTotalHyou_6 + srtPrintSubMeisai.dblSubHyou_6

                        srtPrintTotalMeisai.dblTotalFuHyou_1 = srtPrintTotalMeisai.dblTotalFuHyou_1 + srtPrintSubMeisai.dblSubFuHyou_1
                        srtPrintTotalMeisai.dblTotalFuHyou_2 = srtPrintTotalMeisai.dblTotalFuHyou_2 + srtPrintSubMeisai.dblSubFuHyou_2
                        srtPrintTotalMeisai.dblTotalFuHyou_3 = srtPrintTotalMeisai.dblTotalFuHyou_3 + srtPrintSubMeisai.dblSubFuHyou_3

                        '総合計出力
                        srtPrintMeisai = Nothing
                        srtPrintMeisai.strKonSyokuNm = "　　　　　合　　計"
                        srtPrintMeisai.strHitori_g = Format(srtPrintTotalMeisai.dblTotalHitori_g, "#0.00")
                        srtPrintMeisai.strEnrgy_kcal = Format(srtPrintTotalMeisai.dblTotalEnrgy_kcal, "#0")
                        srtPrintMeisai.strHyou_1 = Format(srtPrintTotalMeisai.dblTotalHyou_1, "#0.0")
                        srtPrintMeisai.strHyou_2 = Format(srtPrintTotalMeisai.dblTotalHyou_2, "#0.0")
                        srtPrintMeisai.strHyou_3 = Format(srtPrintTotalMeisai.dblTotalHyou_3, "#0.0")
                        srtPrintMeisai.strHyou_4 = Format(srtPrintTotalMeisai.dblTotalHyou_4, "#0.0")
                        srtPrintMeisai.strHyou_5 = Format(srtPrintTotalMeisai.dblTotalHyou_5, "#0.0")

                        srtPrintMeisai.strHyou_6 = Format(srtPrintTotalMeisai.dblTotalHyou_6, "#0.0")
                        srtPrintMeisai.strFuHyou_1 = Format(srtPrintTotalMeisai.dblTotalFuHyou_1, "#0.0")
                        srtPrintMeisai.strFuHyou_2 = Format(srtPrintTotalMeisai.dblTotalFuHyou_2, "#0.0")
                        srtPrintMeisai.strFuHyou_3 = Format(srtPrintTotalMeisai.dblTotalFuHyou_3, "#0.0")

                        srtPrintMeisai.blnSetLineTop = True
                        srtPrintMeisai.blnSetLineBottom = True

                        arrPrintInfo.Add(srtPrintMeisai)
                        intMeisaiCnt += 1

                        ' The flush order matters. subPageFormat first enlarges the template for
                        ' the line count, the header and detail lines are then written from
                        ' fncGetRowStart, and subNewPageLine receives the same count.
                        ' subNewPage("Sheet1") comes last, so the next group starts on a fresh
                        ' page.
                        Call subPageFormat(intMeisaiCnt)
                        Call subOutputDataHead(srtPrintHead)
                        Call subOutputData(arrPrintInfo)

                        Call subNewPageLine(6, c_list.col_max, c_list.row_max_m, intMeisaiCnt, 0, False)

                        Call subNewPage("Sheet1")

                        ' Resetting all six keys to -1 makes the current row act as the first row
                        ' of a new group. The meal-time block below then adds no spacer and no 小計,
                        ' and starts the list with the dated meal header whose strKonDate
                        ' subOutputData prints.
                        intK1_Before = -1
                        intK2_Before = -1
                        intK3_Before = -1
                        intK4_Before = -1
                        intK5_Before = -1
                        intK6_Before = -1
                        intMeisaiCnt = 0 ''初期化

                        ' Subtotal and total are cleared along with the list, so no sum carries
                        ' over from one page's group to the next.
                        arrPrintInfo.Clear()

                        '小計用
                        srtPrintSubMeisai = Nothing
                        srtPrintSubMeisai.dblSubHitori_g = 0
                        srtPrintSubMeisai.dblSubEnrgy_kcal = 0
                        srtPrintSubMeisai.dblSubHyou_1 = 0
                        srtPrintSubMeisai.dblSubHyou_2 = 0
                        srtPrintSubMeisai.dblSubHyou_3 = 0
                        srtPrintSubMeisai.dblSubHyou_4 = 0
                        srtPrintSubMeisai.dblSubHyou_5 = 0
                        srtPrintSubMeisai.dblSubHyou_6 = 0
                        srtPrintSubMeisai.dblSubFuHyou_1 = 0
                        srtPrintSubMeisai.dblSubFuHyou_2 = 0
                        srtPrintSubMeisai.dblSubFuHyou_3 = 0

                        '総合計用
                        srtPrintTotalMeisai = Nothing
                        srtPrintTotalMeisai.dblTotalHitori_g = 0
                        srtPrintTotalMeisai.dblTotalEnrgy_kcal = 0
                        srtPrintTotalMeisai.dblTotalHyou_1 = 0
                        srtPrintTotalMeisai.dblTotalHyou_2 = 0
                        srtPrintTotalMeisai.dblTotalHyou_3 = 0
                        srtPrintTotalMeisai.dblTotalHyou_4 = 0
                        srtPrintTotalMeisai.dblTotalHyou_5 = 0
                        srtPrintTotalMeisai.dblTotalHyou_6 = 0
                        srtPrintTotalMeisai.dblTotalFuHyou_1 = 0
                        srtPrintTotalMeisai.dblTotalFuHyou_2 = 0
                        srtPrintTotalMeisai.dblTotalFuHyou_3 = 0

                    End If
                End If

                '時間区分・料理番号が前レコードと違っていたら料理名出力
                If (intK5_Data <> intK5_Before) Or (intK6_Data <> intK6_Before) Then

                    '前レコードで食事が出力されていたら空行出力
                    If intK5_Before <> -1 Then

                        ' A spacer separates a new dish, or a new meal time, from the previous
                        ' ingredient lines. The first dish of a group has no spacer, because
                        ' K5_Before is still -1 there.
                        srtPrintMeisai = Nothing
                        srtPrintMeisai.strKonSyokuNm = ""
                        arrPrintInfo.Add(srtPrintMeisai)
                        intMeisaiCnt += 1
                    End If

                    If intK5_Data <> intK5_Before Then

                        '初回以外なら小計行出力後小計項目クリア
                        If intK5_Before <> -1 Then

                            ' This 小計 is built before the new meal header and before the current
                            ' row's values are added, so it covers only the previous meal time. It
                            ' is then added to the total and cleared.
                            srtPrintMeisai = Nothing
                            srtPrintMeisai.strKonSyokuNm = "　　　　　小　　計"
                            srtPrintMeisai.strHitori_g = Format(srtPrintSubMeisai.dblSubHitori_g, "#0.00")
                            srtPrintMeisai.strEnrgy_kcal = Format(srtPrintSubMeisai.dblSubEnrgy_kcal, "#0")
                            srtPrintMeisai.strHyou_1 = Format(srtPrintSubMeisai.dblSubHyou_1, "#0.0")
                            srtPrintMeisai.strHyou_2 = Format(srtPrintSubMeisai.dblSubHyou_2, "#0.0")
                            srtPrintMeisai.strHyou_3 = Format(srtPrintSubMeisai.dblSubHyou_3, "#0.0")
                            srtPrintMeisai.strHyou_4 = Format(srtPrintSubMeisai.dblSubHyou_4, "#0.0")
                            srtPrintMeisai.strHyou_5 = Format(srtPrintSubMeisai.dblSubHyou_5, "#0.0")
                            srtPrintSubMeisai.dblSubHyou_6 = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, srtPrintSubMeisai.dblSubHyou_6, 1)
                            srtPrintMeisai.strHyou_6 = Format(srtPrintSubMeisai.dblSubHyou_6, "#0.0")

                            srtPrintMeisai.strFuHyou_1 = Format(srtPrintSubMeisai.dblSubFuHyou_1, "#0.0")
                            srtPrintMeisai.strFuHyou_2 = Format(srtPrintSubMeisai.dblSubFuHyou_2, "#0.0")
                            srtPrintMeisai.strFuHyou_3 = Format(srtPrintSubMeisai.dblSubFuHyou_3, "#0.0")

                            srtPrintMeisai.blnSetLineTop = True
                            srtPrintMeisai.blnSetLineBottom = True

                            arrPrintInfo.Add(srtPrintMeisai)
                            intMeisaiCnt += 1

                            '総合計に加算
                            srtPrintTotalMeisai.dblTotalHitori_g = srtPrintTotalMeisai.dblTotalHitori_g + srtPrintSubMeisai.dblSubHitori_g
                            srtPrintTotalMeisai.dblTotalEnrgy_kcal = srtPrintTotalMeisai.dblTotalEnrgy_kcal + srtPrintSubMeisai.dblSubEnrgy_kcal
                            srtPrintTotalMeisai.dblTotalHyou_1 = srtPrintTotalMeisai.dblTotalHyou_1 + srtPrintSubMeisai.dblSubHyou_1
                            srtPrintTotalMeisai.dblTotalHyou_2 = srtPrintTotalMeisai.dblTotalHyou_2 + srtPrintSubMeisai.dblSubHyou_2
                            srtPrintTotalMeisai.dblTotalHyou_3 = srtPrintTotalMeisai.dblTotalHyou_3 + srtPrintSubMeisai.dblSubHyou_3
                            srtPrintTotalMeisai.dblTotalHyou_4 = srtPrintTotalMeisai.dblTotalHyou_4 + srtPrintSubMeisai.dblSubHyou_4
                            srtPrintTotalMeisai.dblTotalHyou_5 = srtPrintTotalMeisai.dblTotalHyou_5 + srtPrintSubMeisai.dblSubHyou_5
                            srtPrintTotalMeisai.dblTotalHyou_6 = srtPrintTotalMeisai.dblTotalHyou_6 + srtPrintSubMeisai.dblSubHyou_6

                            srtPrintTotalMeisai.dblTotalFuHyou_1 = srtPrintTotalMeisai.dblTotalFuHyou_1 + srtPrintSubMeisai.dblSubFuHyou_1
                            srtPrintTotalMeisai.dblTotalFuHyou_2 = srtPrintTotalMeisai.dblTotalFuHyou_2 + srtPrintSubMeisai.dblSubFuHyou_2
                            srtPrintTotalMeisai.dblTotalFuHyou_3 = srtPrintTotalMeisai.dblTotalFuHyou_3 + srtPrintSubMeisai.dblSubFuHyou_3

                            '小計項目クリア
                            srtPrintSubMeisai = Nothing
                            srtPrintSubMeisai.dblSubHitori_g = 0
                            srtPrintSubMeisai.dblSubEnrgy_kcal = 0
                            srtPrintSubMeisai.dblSubHyou_1 = 0
                            srtPrintSubMeisai.dblSubHyou_2 = 0
                            srtPrintSubMeisai.dblSubHyou_3 = 0
                            srtPrintSubMeisai.dblSubHyou_4 = 0
                            srtPrintSubMeisai.dblSubHyou_5 = 0
                            srtPrintSubMeisai.dblSubHyou_6 = 0
                            srtPrintSubMeisai.dblSubFuHyou_1 = 0
                            srtPrintSubMeisai.dblSubFuHyou_2 = 0
                            srtPrintSubMeisai.dblSubFuHyou_3 = 0

                        End If

                        '行出力
                        srtPrintMeisai = Nothing
                        ' Meal header line: the date formatted by pro_clsDate with the weekday in
                        ' brackets, and the formal meal-time name in ［ ］. A date change starts a
                        ' new group, so every header in one list carries the same date;
                        ' subOutputData prints only the first entry's strKonDate.
                        srtPrintMeisai.strKonDate = pro_clsDate.fncGetYmdJp(dt("献立日").ToString(), False, True) + " " + pro_clsDate.fncGetYoubiName(dt("献立日").ToString(), e_week_fmt.kakko)
                        srtPrintMeisai.strKonSyokuNm = "［" + dt("時間区分名正式").ToString() + "］"
                        arrPrintInfo.Add(srtPrintMeisai)
                        intMeisaiCnt += 1

                    End If

                    srtPrintMeisai = Nothing
                    ' Dish line: only the label, wrapped in ＜ ＞, is set; its number columns stay
                    ' Nothing and it has no borders.
                    srtPrintMeisai.strKonSyokuNm = "＜" + dt("料理名").ToString() + "＞"
                    arrPrintInfo.Add(srtPrintMeisai)
                    intMeisaiCnt += 1

                End If

                ' One ingredient line per data row, built fresh from Nothing so no value from the
                ' previous line leaks in.
                srtPrintMeisai = Nothing

                ''アレルギーマーク
                If pro_srtCdtn.blnAlrMark = True Then
                    If (Integer.Parse(dt("アレルギーフラグ")) = 1) Or (Integer.Parse(dt("複合食品アレルギーフラグ")) = 1) Then
                        srtPrintMeisai.strKonSyokuNm = "　★" + dt("呼び名").ToString()
                    Else
                        srtPrintMeisai.strKonSyokuNm = "　　" + dt("呼び名").ToString()
                    End If
                Else
                    srtPrintMeisai.strKonSyokuNm = "　　" + dt("呼び名").ToString()
                End If

                ''ROUND済みの値を使用
                srtPrintMeisai.strHitori_g = Format(Double.Parse(dt("ROUND一人分量g1")), "#0.00")
                srtPrintMeisai.strEnrgy_kcal = Format(Double.Parse(dt("ROUNDエネルギーkcal")), "#0")
                ' At most one diet column is filled, chosen by 糖尿区分: 1–6 go to Hyou_1–6 and 7–9 go
                ' to FuHyou_1–3. Category 6 shows "*" in place of a number, and any other value
                ' leaves all nine blank. IIf evaluates both of its arguments, so ROUNDエネルギーkcal表
                ' is parsed on every row whatever the category. Example: 糖尿区分 8 with
                ' ROUNDエネルギーkcal表 42.5 fills only strFuHyou_2, with "42.5".
                srtPrintMeisai.strHyou_1 = IIf(dt("糖尿区分") = 1, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strHyou_2 = IIf(dt("糖尿区分") = 2, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strHyou_3 = IIf(dt("糖尿区分") = 3, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strHyou_4 = IIf(dt("糖尿区分") = 4, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strHyou_5 = IIf(dt("糖尿区分") = 5, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strHyou_6 = IIf(dt("糖尿区分") = 6, "*", "")
                srtPrintMeisai.strFuHyou_1 = IIf(dt("糖尿区分") = 7, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strFuHyou_2 = IIf(dt("糖尿区分") = 8, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.strFuHyou_3 = IIf(dt("糖尿区分") = 9, Format(Double.Parse(dt("ROUNDエネルギーkcal表")), "#0.0"), "")
                srtPrintMeisai.blnSetLineTop = False
                srtPrintMeisai.blnSetLineBottom = False

                arrPrintInfo.Add(srtPrintMeisai)
                intMeisaiCnt += 1

                ''小計項目セット
                dblTmpHitori_g = (Double.Parse(dt("ROUND一人分量g1")))
                srtPrintSubMeisai.dblSubHitori_g = srtPrintSubMeisai.dblSubHitori_g + dblTmpHitori_g
                dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal")))
                srtPrintSubMeisai.dblSubEnrgy_kcal = srtPrintSubMeisai.dblSubEnrgy_kcal + dblTmpHitori_g

                ' Category 6 accumulates ROUND一人分量g1表 (grams) even though its lines show only "*";
                ' the other listed categories accumulate ROUNDエネルギーkcal表. A category outside 1–9
                ' adds nothing to any diet column, but its grams and energy still count above.
                Select Case dt("糖尿区分")
                    Case 1
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubHyou_1 = srtPrintSubMeisai.dblSubHyou_1 + dblTmpHitori_g
                    Case 2
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubHyou_2 = srtPrintSubMeisai.dblSubHyou_2 + dblTmpHitori_g
                    Case 3
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubHyou_3 = srtPrintSubMeisai.dblSubHyou_3 + dblTmpHitori_g
                    Case 4
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubHyou_4 = srtPrintSubMeisai.dblSubHyou_4 + dblTmpHitori_g
                    Case 5
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubHyou_5 = srtPrintSubMeisai.dblSubHyou_5 + dblTmpHitori_g
                    Case 6
                        dblTmpHitori_g = (Double.Parse(dt("ROUND一人分量g1表")))
                        srtPrintSubMeisai.dblSubHyou_6 = srtPrintSubMeisai.dblSubHyou_6 + dblTmpHitori_g
                    Case 7
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubFuHyou_1 = srtPrintSubMeisai.dblSubFuHyou_1 + dblTmpHitori_g
                    Case 8
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubFuHyou_2 = srtPrintSubMeisai.dblSubFuHyou_2 + dblTmpHitori_g
                    Case 9
                        dblTmpHitori_g = (Double.Parse(dt("ROUNDエネルギーkcal表")))
                        srtPrintSubMeisai.dblSubFuHyou_3 = srtPrintSubMeisai.dblSubFuHyou_3 + dblTmpHitori_g
                End Select


                ''同一見出しかを判定に利用
                intK1_Before = K1_Data
                intK2_Before = K2_Data
                intK3_Before = K3_Data
                intK4_Before = K4_Data
                intK5_Before = intK5_Data
                intK6_Before = intK6_Data

                ' When fncPrgrsBarCountUp returns False the method returns at once, and the lines
                ' gathered for the current group are neither totalled nor written.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            ''最後にあまり分を加える

            srtPrintMeisai = Nothing
            ' After the loop the last group is closed the same way as at a key change, but no new
            ' page follows. With an empty table the loop never runs, and the page still gets a
            ' spacer plus a 小計 and a 合計 of zeros ("0.00", "0", "0.0"), three lines in all.
            srtPrintMeisai.strKonSyokuNm = ""
            arrPrintInfo.Add(srtPrintMeisai)
            intMeisaiCnt += 1

            '小計出力
            srtPrintMeisai = Nothing
            srtPrintMeisai.strKonSyokuNm = "　　　　　小　　計"
            srtPrintMeisai.strHitori_g = Format(srtPrintSubMeisai.dblSubHitori_g, "#0.00")
            srtPrintMeisai.strEnrgy_kcal = Format(srtPrintSubMeisai.dblSubEnrgy_kcal, "#0")
            srtPrintMeisai.strHyou_1 = Format(srtPrintSubMeisai.dblSubHyou_1, "#0.0")
            srtPrintMeisai.strHyou_2 = Format(srtPrintSubMeisai.dblSubHyou_2, "#0.0")
            srtPrintMeisai.strHyou_3 = Format(srtPrintSubMeisai.dblSubHyou_3, "#0.0")
            srtPrintMeisai.strHyou_4 = Format(srtPrintSubMeisai.dblSubHyou_4, "#0.0")
            srtPrintMeisai.strHyou_5 = Format(srtPrintSubMeisai.dblSubHyou_5, "#0.0")
            srtPrintSubMeisai.dblSubHyou_6 = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, srtPrintSubMeisai.dblSubHyou_6, 1)
            srtPrintMeisai.strHyou_6 = Format(srtPrintSubMeisai.dblSubHyou_6, "#0.0")

            srtPrintMeisai.strFuHyou_1 = Format(srtPrintSubMeisai.dblSubFuHyou_1, "#0.0")
            srtPrintMeisai.strFuHyou_2 = Format(srtPrintSubMeisai.dblSubFuHyou_2, "#0.0")
            srtPrintMeisai.strFuHyou_3 = Format(srtPrintSubMeisai.dblSubFuHyou_3, "#0.0")

            srtPrintMeisai.blnSetLineTop = True
            srtPrintMeisai.blnSetLineBottom = True

            arrPrintInfo.Add(srtPrintMeisai)
            intMeisaiCnt += 1

            srtPrintTotalMeisai.dblTotalHitori_g = srtPrintTotalMeisai.dblTotalHitori_g + srtPrintSubMeisai.dblSubHitori_g
            srtPrintTotalMeisai.dblTotalEnrgy_kcal = srtPrintTotalMeisai.dblTotalEnrgy_kcal + srtPrintSubMeisai.dblSubEnrgy_kcal
            srtPrintTotalMeisai.dblTotalHyou_1 = srtPrintTotalMeisai.dblTotalHyou_1 + srtPrintSubMeisai.dblSubHyou_1
            srtPrintTotalMeisai.dblTotalHyou_2 = srtPrintTotalMeisai.dblTotalHyou_2 + srtPrintSubMeisai.dblSubHyou_2
            srtPrintTotalMeisai.dblTotalHyou_3 = srtPrintTotalMeisai.dblTotalHyou_3 + srtPrintSubMeisai.dblSubHyou_3
            srtPrintTotalMeisai.dblTotalHyou_4 = srtPrintTotalMeisai.dblTotalHyou_4 + srtPrintSubMeisai.dblSubHyou_4
            srtPrintTotalMeisai.dblTotalHyou_5 = srtPrintTotalMeisai.dblTotalHyou_5 + srtPrintSubMeisai.dblSubHyou_5
            srtPrintTotalMeisai.dblTotalHyou_6 = srtPrintTotalMeisai.dblTotalHyou_6 + srtPrintSubMeisai.dblSubHyou_6

            srtPrintTotalMeisai.dblTotalFuHyou_1 = srtPrintTotalMeisai.dblTotalFuHyou_1 + srtPrintSubMeisai.dblSubFuHyou_1
            srtPrintTotalMeisai.dblTotalFuHyou_2 = srtPrintTotalMeisai.dblTotalFuHyou_2 + srtPrintSubMeisai.dblSubFuHyou_2
            srtPrintTotalMeisai.dblTotalFuHyou_3 = srtPrintTotalMeisai.dblTotalFuHyou_3 + srtPrintSubMeisai.dblSubFuHyou_3

            '総合計出力
            srtPrintMeisai = Nothing
            srtPrintMeisai.strKonSyokuNm = "　　　　　合　　計"
            srtPrintMeisai.strHitori_g = Format(srtPrintTotalMeisai.dblTotalHitori_g, "#0.00")
            srtPrintMeisai.strEnrgy_kcal = Format(srtPrintTotalMeisai.dblTotalEnrgy_kcal, "#0")
            srtPrintMeisai.strHyou_1 = Format(srtPrintTotalMeisai.dblTotalHyou_1, "#0.0")
            srtPrintMeisai.strHyou_2 = Format(srtPrintTotalMeisai.dblTotalHyou_2, "#0.0")
            srtPrintMeisai.strHyou_3 = Format(srtPrintTotalMeisai.dblTotalHyou_3, "#0.0")
            srtPrintMeisai.strHyou_4 = Format(srtPrintTotalMeisai.dblTotalHyou_4, "#0.0")
            srtPrintMeisai.strHyou_5 = Format(srtPrintTotalMeisai.dblTotalHyou_5, "#0.0")
            srtPrintMeisai.strHyou_6 = Format(srtPrintTotalMeisai.dblTotalHyou_6, "#0.0")
            srtPrintMeisai.strFuHyou_1 = Format(srtPrintTotalMeisai.dblTotalFuHyou_1, "#0.0")
            srtPrintMeisai.strFuHyou_2 = Format(srtPrintTotalMeisai.dblTotalFuHyou_2, "#0.0")
            srtPrintMeisai.strFuHyou_3 = Format(srtPrintTotalMeisai.dblTotalFuHyou_3, "#0.0")

            srtPrintMeisai.blnSetLineTop = True
            srtPrintMeisai.blnSetLineBottom = True

            arrPrintInfo.Add(srtPrintMeisai)
            intMeisaiCnt += 1

            ' Same flush order as at a group change: grow the template, write the header and the
            ' lines, then pass the final count to subNewPageLine.
            Call subPageFormat(intMeisaiCnt)
            Call subOutputDataHead(srtPrintHead)
            Call subOutputData(arrPrintInfo)

            Call subNewPageLine(6, c_list.col_max, c_list.row_max_m, intMeisaiCnt, 0, False)

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' ヘッダー情報を印刷。
    ''' </summary>
    ''' <param name="prm_srtPrintHead"></param>
    ''' <remarks></remarks>
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)

        Dim strSetData As String = ""
        Dim intOutRow As Integer = 0
        Dim intHeadCnt As Integer = 0

        Try
            intHeadCnt = 1

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 明細情報を印刷。
    ''' </summary>
    ''' <param name="prm_arrPrintInfo"></param>
    ''' <remarks></remarks>
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)

        Dim srtPrintMeisai As srtPrintMeisai

        Dim strSetData As String = ""
        Dim dblTmpHitori_g As Double = 0
        Dim intCol As Integer = 0
        Dim intOutRow As Integer = 0
        Dim intOutCnt As Integer = 0

        Try
            ' Entries are written to consecutive rows starting at fncGetRowStart, one row per list
            ' element in list order. The rows added earlier by subPageFormat give room beyond the
            ' first 60.
            intOutRow = fncGetRowStart()
            intOutCnt = prm_arrPrintInfo.Count

            For intCnt As Integer = 1 To intOutCnt

                ' The list index is zero-based while intCnt counts from 1, so element intCnt − 1
                ' belongs to the current row.
                srtPrintMeisai = (prm_arrPrintInfo.Item(intCnt - 1))

                ''献立日出力
                If intCnt = 1 Then
                    intCol = 1
                    strSetData = srtPrintMeisai.strKonDate
                    subDataItemSet(intCol, 3, strSetData, False)
                End If

                ''食事
                intCol = 1
                strSetData = srtPrintMeisai.strKonSyokuNm
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                ''以下同様に出力

                '一人分量 g
                intCol = c_list_col.hitori_g
                strSetData = srtPrintMeisai.strHitori_g
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                ' エネルギーKCAL
                intCol = c_list_col.enrgy_kcal
                strSetData = srtPrintMeisai.strEnrgy_kcal
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '普通食
                intCol = c_list_col.hyou_1
                strSetData = srtPrintMeisai.strHyou_1
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '軟菜食
                intCol = c_list_col.hyou_2
                strSetData = srtPrintMeisai.strHyou_2
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                'ミキサー食
                intCol = c_list_col.hyou_3
                strSetData = srtPrintMeisai.strHyou_3
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '流動食
                intCol = c_list_col.hyou_4
                strSetData = srtPrintMeisai.strHyou_4
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '糖尿食
                intCol = c_list_col.hyou_5
                strSetData = srtPrintMeisai.strHyou_5
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '行事食
                intCol = c_list_col.hyou_6
                strSetData = srtPrintMeisai.strHyou_6
                ' A "*" in the event-meal column is centred before it is written; other values are
                ' written without any change of alignment.
                If strSetData = "*" Then Call subCellAlignHzn(intCol, intOutRow, intCol, intOutRow, e_alm_hzn.center)
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '高たんぱく 
                intCol = c_list_col.fuhyou_1
                strSetData = srtPrintMeisai.strFuHyou_1
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '脂質エネルギー控えめ
                intCol = c_list_col.fuhyou_2
                strSetData = srtPrintMeisai.strFuHyou_2
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                '食塩控えめ  
                intCol = c_list_col.fuhyou_3
                strSetData = srtPrintMeisai.strFuHyou_3
                Call subDataItemSet(intCol, intOutRow, strSetData, False)

                ' Only 小計 and 合計 lines have these flags set. Ingredient, dish, header and spacer
                ' lines leave them False or unset, so they get no borders from here.
                If srtPrintMeisai.blnSetLineTop = True Then
                    Call subSetLineTop(1, c_list_col.fuhyou_3, intOutRow, e_line.continuous, pro_GRID_LINE_COLOR, True)
                End If

                If srtPrintMeisai.blnSetLineBottom = True Then
                    Call subSetLineBottom(1, c_list_col.fuhyou_3, intOutRow, e_line.continuous, pro_GRID_LINE_COLOR, True)
                End If
                ' The row advances once per entry, so the n-th entry lands on start row + n − 1.
                intOutRow += 1

            Next

        Catch ex As ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

End Class
