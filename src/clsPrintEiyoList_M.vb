' Prints a monthly nutrient-value list. For each menu day it shows the day number and weekday, the
' day's dish names wrapped into lines, the per-person grams and the nutrient amounts, and it ends
' with footer totals, averages, standards and rates. A caller stores the school, branch, month,
' menu kind and leftover flag through subSetCondition. The clsBasePrint overrides then read that
' shared pri_srtCdtn to set the start row, load the instruction-amount nutrients, query the actual
' or planned dish table, write the header, and write the detail and footer. subOvrDataSet sizes
' the sheet with fncGetMeisaiCnt, which replays the same subEditRyoriNm wrapping the print loop
' uses, so both must agree on the rows each day takes. Nutrient sums build up through fncGetEiyo's
' ByRef totals and end in subSetFooter.
Imports AdvanceSoftware.VBReport7
Public Class clsPrintEiyoList_M
    Inherits clsBasePrint
    '------------------------------------------------------------------------------------------------------------
    '
    '   機能：印刷クラス栄養価一覧表(材料名表示/A4・材料名表示/A3)
    '
    '------------------------------------------------------------------------------------------------------------
    '--<定数>--
    Const conMaxRyoByte As Integer = 68

    '----クラス内変数----
    Private pri_srtSisituInfo() As clsShard.srtEiyoka                   ' 指示量栄養価配列

    ''' <summary>
    ''' Nutrient numbers whose instruction-amount values are loaded. Their order fixes the slot each
    ''' loaded record takes in pri_srtSisituInfo, and subSetFooter divides the slot 1 total by the
    ''' slot 0 total, so the order matters and at least two entries are needed.
    ''' </summary>
    Private pri_intSisituNoList() As Integer = {7, 8}                   ' 指示量栄養価のリスト
    ''' <summary>
    ''' VB runs instance field initializers in declaration order, so this reads the length (2 here)
    ''' of the list declared just above; placing it before that list would read Length on Nothing.
    ''' It sizes both pri_srtSisituInfo and the running instruction-amount total in subOvrDataSet.
    ''' </summary>
    Protected pro_intSisituCnt As Integer = pri_intSisituNoList.Length  ' 指示量栄養価の数

    ''' <summary>
    ''' Rebuilt by subGetSisituInfo from pri_intSisituNoList. IndexOf on it maps a loaded nutrient
    ''' number back to its slot, so records land in list order whatever order the query returns
    ''' them.
    ''' </summary>
    Private pri_SisitsuList As New ArrayList                ' 指示留栄養価番号のリスト

    ''' <summary>
    ''' Filled by subSetCondition and partly by subSetCdtnZanshoku. Every query, header item and
    ''' nutrient calculation below reads it, so it has to be set before printing starts.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn                          ' 検索条件

    ''' <summary>
    ''' Together with pro_intRowEndEiyoFmt and pro_intCol_eiyo_start, this bounds the block that
    ''' subPageFormat formats: rows 8 to 62, one column per nutrient, starting at column 8.
    ''' </summary>
    Protected pro_intRowStartItem As Integer = 8            ' データ開始行
    Protected pro_intRowMax As Integer = 50                 ' 1ページ最大行
    Protected pro_intRowEndEiyoFmt As Integer = 62          ' 栄養素列書式設定の終了行
    Protected pro_intCol_eiyo_start As Integer = 8          ' 栄養素開始列
    Protected pro_intCol_eiyo_interval As Integer = 1       ' 栄養素間隔

    '<<クラス内定数>>--
    Private Enum c_list
        row_start_header = 1                        ' ヘッダ開始行
        ''' <summary>
        ''' Passed to subSetRowStart in fncOvrInitBefore; the header's unit row is row 7, directly
        ''' above it.
        ''' </summary>
        row_start_item = 8                          ' データ開始行
        ''' <summary>
        ''' subSetFooter writes its first footer row at 58 plus any rows inserted beyond the 50 the
        ''' template holds.
        ''' </summary>
        row_start_footer = 58                       ' フッタ開始行
        ''' <summary>
        ''' subPageFormat compares the detail-line count with this. The same 50 and 58 also appear
        ''' as literals in subPageFormat and subSetFooter, so a template change has to move all of
        ''' them together.
        ''' </summary>
        row_max = 50                                ' 1ページ最大行（組数行を含む）
    End Enum

    '----<<クラス内定数>>
    Protected Enum c_list_col_com
        title = 6                   ' 帳票タイトル
        ''' <summary>
        ''' konday and shurui share column 1 but sit on header rows 2 and 3. In the detail rows,
        ''' konday holds the day number and konday + 1 the weekday name.
        ''' </summary>
        konday = 1                  ' 献立日
        shurui = 1                  ' 食種名
        eda = 4                     ' 食種名
        zanshoku = 6                ' 食種名
        school = 19                 ' 学校名
        printymd = 22               ' 印刷日

        ouin = 17                   ' 押印欄

        ryo_nm = 3                  ' 料理名

        ''' <summary>
        ''' Per-person grams go on the second row of each day block and on footer offsets +1 and +3
        ''' to +5.
        ''' </summary>
        hitorig = 7                 ' 使用量(1人分量）
        ''' <summary>
        ''' Nutrient i goes to column eiyo_start + i. The interval is handed only to the header
        ''' helpers; the detail and footer loops step one column at a time.
        ''' </summary>
        eiyo_start = 8              ' 栄養素開始行
        eiyo_interval = 1            ' 栄養素間隔

        '指示量関連
        hiritu = 4                  ' 純食廃棄率
    End Enum

    ''' <summary>
    ''' strDate keeps the year-month as passed in, while srtDate holds the first and last day of
    ''' that month in yyyyMMdd form.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim strDate As String                   ' 年月日内部コードFromTo
        Dim srtDate As CdtnSub_RangeDt          ' 検索範囲日付 From　To
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String             ' 献立名
        Dim intZanshoku As clsEnum.e_zanshoku
    End Structure
    ' ''---------------------------------------------------------------------
    ' ''   機能：コンストラクタ
    ' ''   引数：
    ' ''   戻値：なし
    ' ''---------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' Only hands the form to clsBasePrint; the conditions stay empty until subSetCondition
        ' runs.
        MyBase.New(prm_form)
    End Sub

    ' ''---------------------------------------------------------------------
    ' ''   機能：検索条件設定
    ' ''   引数：
    ' ''   戻値：なし
    ' ''---------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
                                ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, _
                                ByVal prm_strEdaNm As String, _
                                ByVal prm_strDate As String, _
                                ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                                ByVal prm_strKonKindNm As String, _
                                ByVal prm_intZanshoku As clsEnum.e_zanshoku _
                                )
        With pri_srtCdtn
            .srtSchool.intNo = prm_intSchoolNo
            .srtSchool.strNm = prm_strSchoolNm
            .srtEda.intNo = prm_intEdaNo
            .srtEda.strNm = prm_strEdaNm

            ' prm_strDate is used as yyyyMM. Appending "01" gives the first day in yyyyMMdd form,
            ' and fncGetMonthLastDay is asked for the end of the same month in the same format, so
            ' the range spans one whole month.
            .srtDate.strS = prm_strDate & "01"
            .srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd")

            ' The unconverted year-month is also kept, for the header date line and for
            ' fncGetCdtnDate.
            .strDate = prm_strDate

            .intKonKind = prm_intKonKind
            .strKonKindNm = prm_strKonKindNm
            ' The leftover flag drives both the leftover label in the header and the flag passed
            ' to every nutrient calculation.
            .intZanshoku = prm_intZanshoku
        End With

    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：オーバーライド関数 処理前条件設定
    '   引数：なし
    '   戻値：なし
    '----------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Every method here uses the same handler. A ThrowException gets this type and method name
        ' added to its route and is rethrown, and any other exception is wrapped in a new
        ' ThrowException with its message and the same location, so upstream code only sees
        ' ThrowException.
        Try
            '開始行設定
            subSetRowStart(c_list.row_start_item)

            '指示量栄養価参照設定
            subGetSisituInfo()
            ' Reaching here means the detail start row is 8 and pri_srtSisituInfo is loaded.
            ' subOvrDataSet relies on both, since fncGetEiyo's third call per day reads that
            ' array.
            Return True
        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    '   機能：オーバーライド関数 データテーブル取得関数
    '   引数：なし
    '   戻値：データテーブル
    '----------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim eumDataKind As clsEnum.e_data_kind

            ' strTable is passed to fncGetSqlWhere so that the where and order-by text is built
            ' against the table matching the chosen data kind.
            Dim strTable As String = ""
            Dim strWhere As String = ""

            ' Actual (jisseki) menus query the actual dish table through its parameter query;
            ' every other menu kind falls through to the planned table.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                eumDataKind = clsEnum.e_data_kind.p_Print3_jsk
                strTable = "T_献立実績料理" ' パラメータークエリー３
            Else
                eumDataKind = clsEnum.e_data_kind.p_Print3_yti
                strTable = "T_献立予定料理" ' パラメータークエリー３
            End If

            '検索条件(where及びorderBy句）取得
            strWhere = pro_clsPrintFunc.fncGetSqlWhere(strTable, _
                                                     pri_srtCdtn.srtSchool.intNo, _
                                                     pri_srtCdtn.srtEda.intNo, _
                                                     pri_srtCdtn.srtDate.strS, _
                                                     pri_srtCdtn.srtDate.strE)

            '検索結果及びレコード件数取得 2009/08/26
            Return pro_clsDb.fncGetTblData(eumDataKind, "", strWhere)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function


    '----------------------------------------------------------------------------------------
    '   機能：オーバーライド関数 ヘッダアイテムセット
    '   引数：なし
    '   戻値：なし
    '   備考：印刷する内容により適宜オーバーライドしてください
    '----------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 0
            Dim intCol As Integer = 0

            intRow = 0

            ' Row 1 holds the title and stamp box, row 2 the month in Japanese date form, and row
            ' 3 the print date, menu kind, branch name, leftover label and school. Nutrient names
            ' go on row 5 and units on row 7, just above detail row 8.
            intRow = 1                                            ' 1行目
            subHeadItemSetTitle(c_list_col_com.title, intRow, "")     ' 帳票タイトル 

            subHeadItemSetOuin(c_list_col_com.ouin, intRow, 1, 0)       ' 押印欄

            intRow += 1                                                                     ' 2行目
            subHeadItemSetItem(c_list_col_com.konday, intRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)                        ' 献立日
            intRow += 1                                                                     ' 3行目
            subHeadItemSetPrintDate(c_list_col_com.printymd, intRow)                   ' 印刷営業日
            subHeadItemSetItem(c_list_col_com.shurui, intRow, pri_srtCdtn.strKonKindNm, False)         ' 献立名(食種)
            subHeadItemSetItem(c_list_col_com.eda, intRow, pri_srtCdtn.srtEda.strNm, False)                      ' 表示献立区分
            ' The leftover label is printed only when the leftover flag is yes.
            If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then                                ' 残食
                subHeadItemSetItem(c_list_col_com.zanshoku, intRow, pro_conZanshoku, False)
            End If

            subHeadItemSetItem(c_list_col_com.school, intRow, pri_srtCdtn.srtSchool.strNm, False)                            ' 学校名

            ' 栄養素名
            intRow += 2
            subHeadItemSetEiyoNm(intRow, c_list_col_com.eiyo_start, c_list_col_com.eiyo_interval)
            ' 栄養素単位
            intRow += 2
            subHeadItemSetEiyoTani(intRow, c_list_col_com.eiyo_start, c_list_col_com.eiyo_interval)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：オーバーライド関数 データアイテムセット
    '   引数：なし
    '   戻値：なし
    '   備考：印刷する内容により適宜オーバーライドしてください
    '----------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' dbEiyoGou_Total collects the per-person grams over the month, while the three total
        ' arrays collect the gross, net and instruction-amount nutrient sums. All four are fed by
        ' fncGetEiyo through ByRef and handed to subSetFooter.
        Dim dbEiyoGou_Total As Double
        Dim dblEiyoGou_Daihyo() As Double
        Dim dblEiyoGou_Total() As Double
        Dim dblEiyoNetu_Daihyo() As Double
        Dim dblEiyoNetu_Total() As Double

        Dim sisitu_daihyo() As Double
        Dim sisitu_total() As Double
        Dim dblHitoriG As Double
        Dim intGenryoCnt As Integer
        Dim strKonDt As String
        Dim strKonDt2 As String
        Dim lngMeisaiCnt As Long
        Dim strOutRyoNm() As String
        Dim intOutRyoCnt As Integer
        Dim intRyoLine As Integer

        Try
            strKonDt = "" : strKonDt2 = ""
            lngMeisaiCnt = 0
            ReDim strOutRyoNm(0)
            intOutRyoCnt = 0
            intGenryoCnt = 0

            '初期化
            ReDim dblEiyoGou_Total(pro_intEiyoMax - 1)         ' メインデータ配列
            ' Totals are sized to the nutrient count and to pro_intSisituCnt, so fncGetEiyo's loop
            ' over each day's result stays within them.
            ReDim dblEiyoNetu_Total(pro_intEiyoMax - 1)
            ReDim sisitu_total(pro_intSisituCnt - 1)

            '1ページ目用処理書式設定（明細行数取得処理付き）
            lngMeisaiCnt = fncGetMeisaiCnt("献立日", prm_dt)

            ' The detail-line count is taken before any data is written, so subPageFormat can
            ' insert rows beyond the template's 50. The same count later places the footer.
            subPageFormat(prm_RowCnt:=lngMeisaiCnt)

            ' Rows must arrive grouped by 献立日, with each day's dish rows together. A day's block
            ' is written only when its closing row, where 料理番号 equals 料理数, is reached.
            For intRowCnt = 0 To prm_dt.Rows.Count - 1
                With prm_dt.Rows(intRowCnt)
                    '----- 判定用に献立日を退避 ----
                    strKonDt = .Item("献立日").ToString

                    '---- 献立日 曜日の編集 -----
                    If strKonDt <> strKonDt2 Then '（値の変わり目のみの印字）
                        ' strKonDt is yyyyMMdd, so Substring(6, 2) is the day of month, printed as
                        ' an integer ("05" prints as 5). The weekday name comes from the same
                        ' string. Both are written only on the first row of a new date.
                        subDataItemSet(c_list_col_com.konday, pro_intRowCnt, Integer.Parse(strKonDt.Substring(6, 2)), CType(&H70000000, xlColor))
                        subDataItemSet(c_list_col_com.konday + 1, pro_intRowCnt, pro_clsDate.fncGetYoubiName(System.DateTime.ParseExact(strKonDt, "yyyyMMdd", Nothing), clsEnum.e_week_fmt.str1), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

                        ' The dish-name buffer restarts for each date, so names from different
                        ' days never share a line.
                        ReDim strOutRyoNm(0)            ' 複数料理名をまとめる用文字列
                        strOutRyoNm(0) = ""             ' 複数料理名をまとめる用文字列
                        intOutRyoCnt = 0                ' 複数料理名をまとめる用文字列　1行目
                    End If

                    ' 料理名
                    subEditRyoriNm(prm_dt.Rows(intRowCnt), strOutRyoNm, intOutRyoCnt)

                    ' Nutrients come from fncGetKonEiyoka for a whole date, so they are computed
                    ' once per day. That happens on the closing row, after all of the day's names
                    ' are already in the buffer.
                    If .Item("料理番号") = .Item("料理数") Then
                        ' The gross call also fills dblHitoriG and adds it to dbEiyoGou_Total. The
                        ' net and instruction-amount calls pass literal zeros for those ByRef
                        ' arguments, so VB gives them temporaries and nothing is collected from
                        ' them.
                        dblEiyoGou_Daihyo = fncGetEiyo(pro_srtEiyoInfo, strKonDt, False, dblHitoriG, dblEiyoGou_Total, dbEiyoGou_Total)
                        ' 栄養素量取得 ネット(pro_sys_inf.netu=True)
                        dblEiyoNetu_Daihyo = fncGetEiyo(pro_srtEiyoInfo, strKonDt, pro_sys_inf.netu, 0, dblEiyoNetu_Total, 0)
                        ' 指示量栄養素量取得
                        sisitu_daihyo = fncGetEiyo(pri_srtSisituInfo, strKonDt, pro_sys_inf.netu, 0, sisitu_total, 0)


                        '<<1人g>>-----
                        subDataItemSet(c_list_col_com.hitorig, pro_intRowCnt + 1, dblHitoriG, CType(&H70000000, xlColor))

                        ' A day block's first row holds net values, written only in net mode and
                        ' only for nutrients whose netu_no is above zero. Its second row holds
                        ' gross values for every nutrient, beside the per-person grams.
                        For intEiyoCnt = 0 To pro_intEiyoMax - 1
                            '<<ネット>>-----
                            'ネットならば純栄養素のある栄養素のみ表示
                            If pro_sys_inf.netu Then
                                If pro_srtEiyoInfo(intEiyoCnt).netu_no > 0 Then
                                    subDataItemSet(c_list_col_com.eiyo_start + intEiyoCnt, pro_intRowCnt, dblEiyoNetu_Daihyo(intEiyoCnt), CType(&H70000000, xlColor))
                                End If
                            End If

                            subDataItemSet(c_list_col_com.eiyo_start + intEiyoCnt, pro_intRowCnt + 1, dblEiyoGou_Daihyo(intEiyoCnt), CType(&H70000000, xlColor))
                        Next

                        '---- <<料理毎処理>> ----
                        For intRyoLine = 0 To intOutRyoCnt
                            ' Each wrapped dish-name line takes one sheet row and advances the
                            ' shared row counter, so lines numbered 0 to n use n + 1 rows.
                            subDataItemSet(c_list_col_com.ryo_nm, pro_intRowCnt, strOutRyoNm(intRyoLine), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                            pro_intRowCnt = pro_intRowCnt + 1
                        Next

                        ' A day whose names fit on one line still takes two rows, because the
                        ' grams and gross values were written on pro_intRowCnt + 1. This matches
                        ' fncGetMeisaiCnt's minimum of two. A bottom border then goes under the
                        ' block's last row across columns 1 to 22.
                        If intOutRyoCnt = 0 Then pro_intRowCnt = pro_intRowCnt + 1

                        '行の幅をひろげたぶん下罫線を補正  2011/07/26 帳票テンプレートの変更対応
                        subSetLineBottom(1, 22, pro_intRowCnt - 1, _
                                         CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
                    End If

                    ' The date is saved after the closing-row work so that the next row's
                    ' comparison detects a day change. If fncPrgrsBarCountUp returns False, the
                    ' sub leaves at once and no footer is written.
                    strKonDt2 = strKonDt     ' 前データ保存

                    '進捗カウントアップ
                    If fncPrgrsBarCountUp() = False Then Exit Sub
                End With
            Next intRowCnt

            '----<フッタ処理>----
            subSetFooter(lngMeisaiCnt, dbEiyoGou_Total, dblEiyoGou_Total, dblEiyoNetu_Total, sisitu_total)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：表示する明細数の計算(料理数での計算）
    '
    '   引数：prm_strKey    :キー項目名称(ex.献立日)
    '         prm_dt        :対象データテーブル
    '
    '      戻値：明細出力行数（料理数で換算)
    '----------------------------------------------------------------------------------------
    Protected Function fncGetMeisaiCnt(ByVal prm_strKey As String, _
                                       ByVal prm_dt As DataTable _
                                        ) As Long
        ' Counts the rows the detail area will take by running the same subEditRyoriNm wrapping as
        ' subOvrDataSet: one row per name line, with a minimum of two per key group. Example: a
        ' day whose names fit one line counts 2 and a day wrapping onto three lines counts 3, so
        ' those two days give 5.
        Dim lngCnt As Long = 0                  ' 明細数
        Dim strItemName As String               ' 項目名
        Dim strPreKey As String                 ' 前検索キー（献立日）
        Dim strRyoNmLine() As String            ' 複数料理名をまとめる用文字列
        Dim intMeisaiCnt As Integer             ' 料理数
        Dim intRyoLine As Integer


        Try
            '初期化
            strItemName = ""
            strPreKey = ""
            ReDim strRyoNmLine(0)
            intRyoLine = 0
            intMeisaiCnt = 0

            ' A group is closed when the key value changes. Its count is added only if a previous
            ' group exists, and the last group is added after the loop ends.
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                With prm_dt.Rows(i)

                    '----- 判定用に献立日を退避 ----
                    strItemName = .Item(prm_strKey).ToString      ' 比較キー項目の値を取得

                    '---- 献立日単位のレコード数を累計 -----
                    If strItemName <> strPreKey Then '（値の変わり目のみの印字）

                        If strPreKey <> "" Then     ' 初回でない場合
                            ' 内容行
                            lngCnt = lngCnt + If(intRyoLine = 0, intRyoLine + 2, intRyoLine + 1)
                        End If

                        ReDim strRyoNmLine(0)
                        strRyoNmLine(0) = ""        ' 複数料理名をまとめる用文字列　初期化
                        intRyoLine = 0              ' 複数料理名行カウンタ

                    End If

                    ' 料理名
                    subEditRyoriNm(prm_dt.Rows(i), strRyoNmLine, intRyoLine)

                    strPreKey = strItemName     ' 前データ保存

                End With

            Next


            '---- 献立日単位のレコード数を累計 -----
            lngCnt = lngCnt + If(intRyoLine = 0, intRyoLine + 2, intRyoLine + 1)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        ' An empty table skips the loop but still gets the final addition, so the result is then
        ' 2, not 0.
        Return lngCnt
    End Function

    '-------------------------------------------------------------------------------
    '　機能：料理名称の編集
    '　引数：dtRow      :I 現在行データ
    '       strRyoNm    :I-O 料理名を格納する文字列
    '       intRyoLine  :I-O 料理名を格納している行数
    '　戻値：無し
    '-------------------------------------------------------------------------------
    Protected Sub subEditRyoriNm(ByVal dtRow As DataRow, ByRef strRyoNm() As String, _
                                 ByRef intRyoLine As Integer)
        ' Appends one dish name to the line currently being filled. Wrapping is decided by byte
        ' length from fncGetLenB against conMaxRyoByte (68). intRyoLine is the index of that line
        ' and grows by one on each wrap.
        Dim intByte As Integer
        Dim strOutStr As String
        Try
            '--- 料理名領域のサイズから継続行を判定 ---
            intByte = 0
            strOutStr = ""
            ' An empty current line means this is the line's first name, so no separator is added.
            ' Otherwise ", " is prepended and its 2 bytes are counted.
            If strRyoNm(intRyoLine) = "" Then
                '--- 1行目の先頭ならば"," は無し ----
                intByte = pro_clsCom.fncGetLenB(dtRow("料理名").ToString)
                strOutStr = dtRow("料理名").ToString
            Else
                '--- 2件目以降ならば"," がつく ----
                intByte = pro_clsCom.fncGetLenB(dtRow("料理名").ToString) + 2 ' "," ＆スペースがつく
                strOutStr = ", " & dtRow("料理名").ToString
            End If
            ' Example: a 60-byte line plus a 6-byte name needs 60 + 6 + 2 = 68, which still fits;
            ' an 8-byte name needs 70 and starts a new line.
            If pro_clsCom.fncGetLenB(strRyoNm(intRyoLine)) + intByte <= conMaxRyoByte Then ' 料理名領域に今回の料理名が収まった場合
                strRyoNm(intRyoLine) &= strOutStr
            Else
                ' 料理名領域に今回の料理名が収まらない場合は次の行へ
                intRyoLine = intRyoLine + 1
                ' The array grows by one and the new line starts with the bare name, with no
                ' separator. A name over 68 bytes met on an empty line also lands here, which
                ' leaves that line empty and puts the name alone on the next one.
                ReDim Preserve strRyoNm(intRyoLine)
                strRyoNm(intRyoLine) = dtRow("料理名").ToString
            End If
        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    ''----------------------------------------------------------------------------------------
    ''   機能：1ページ目の書式設定
    ''   引数：prm_RowCnt  明細出力行数
    ''   戻値：なし
    ''----------------------------------------------------------------------------------------
    Protected Sub subPageFormat(ByVal prm_RowCnt As Long)
        Try
            '---- 栄養素列の書式設定（桁数） ----
            For i As Integer = 0 To pro_intEiyoMax - 1
                ' Sets the decimal digits of each nutrient column over rows 8 to 62 from that
                ' nutrient's deci_keta, before any rows are inserted.
                subCellFormat(pro_intCol_eiyo_start + i, pro_intRowStartItem, pro_intCol_eiyo_start + i, pro_intRowEndEiyoFmt, pro_srtEiyoInfo(i).deci_keta)
            Next i

            ' データ件数が50件まではテンプレート取得しているので挿入の必要はない
            If prm_RowCnt > c_list.row_max Then
                ' The template already has 50 detail rows, so one copied row is inserted per line
                ' beyond that. For example, 57 lines loop from 51 to 57 and insert 7 rows.
                For l As Long = 50 + 1 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next l
            End If

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：栄養価計算（計算後、小数桁数を設定し、合計値に加算）
    '   PARAM:prm_strEiyoInfo：栄養価情報
    '         prm_strDate  :献立日
    '         prm_blnNetu:　ネット計算フラグ
    '         prm_hitoriBunG(参照)：　ひとり分g数
    '         prm_TotalEiyo(参照)：　栄養素量合計
    '         prm_TotalhitoriBunG(参照)：　ひとり分g数　合計
    '
    '   戻値：栄養素量の配列(要素数は栄養素数)
    '----------------------------------------------------------------------------------------
    Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, _
                                ByVal prm_strDate As String, _
                                ByVal prm_blnNetu As Boolean, _
                                Optional ByRef prm_hitoriBunG As Double = 0, _
                                Optional ByRef prm_TotalEiyo() As Double = Nothing, _
                                Optional ByRef prm_TotalhitoriBunG As Double = 0 _
                                ) As Double()
        Dim dblEiyo() As Double
        Dim dblEiyoW() As Double
        Dim intCnt As Integer
        ' prm_hitoriBunG is passed on to fncGetKonEiyoka and afterwards added to
        ' prm_TotalhitoriBunG. The printed day values are fncEiyoDecKetaFormat's result, rounded
        ' to each nutrient's digits.
        Try
            '栄養価計算関数を呼び出し
            dblEiyoW = pro_clsCom.fncGetKonEiyoka(prm_strEiyoInfo, _
                                           pri_srtCdtn.srtSchool.intNo, _
                                           pro_timeKbn, _
                                           pro_shokushuKbn, _
                                           pri_srtCdtn.srtEda.intNo, _
                                           prm_strDate, _
                                           -1, _
                                           prm_blnNetu, _
                                           prm_hitoriBunG, _
                                           pri_srtCdtn.intKonKind, _
                                           pri_srtCdtn.intZanshoku, _
                                           "")

            '栄養素量小数桁数設定
            dblEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyoW, _
                                                            prm_strEiyoInfo, _
                                                            Nothing)

            ' 栄養価使用量合計値計算
            If IsNothing(prm_TotalhitoriBunG) = False And IsNothing(prm_hitoriBunG) = False Then prm_TotalhitoriBunG = prm_TotalhitoriBunG + prm_hitoriBunG
            ' 栄養素量合計値計算

            If IsNothing(prm_TotalEiyo) = False Then
                ' Raw day values are added, then the whole total goes through fncEiyoDecKetaFormat
                ' again and replaces the caller's array through ByRef. Each day therefore adds raw
                ' values to a total already formatted after the previous day. The total needs at
                ' least as many elements as the day result.
                For intCnt = 0 To dblEiyoW.Length - 1
                    prm_TotalEiyo(intCnt) += dblEiyoW(intCnt)
                Next intCnt
                '合計アリのため再度小数桁合わせ
                prm_TotalEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(prm_TotalEiyo, _
                                                        prm_strEiyoInfo, _
                                                        Nothing)
            End If

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        Return dblEiyo
    End Function


    ''-----------------------------------------------------------------------------------------
    ''   機能：フッタセット
    ''   PARAM:prm_MeisaiCnt：明細数（料理行数でありデータテーブル回し数ではない)
    ''         prm_TotalHitoriG：ひとり分ｇ数　合計
    ''         prm_TotalEiyo : 栄養素量　合計
    ''         prm_TotalEiyoNetu: ネット時栄養素量　合計
    ''         prm_TotalSisitu：　指示量栄養素量　合計
    '----------------------------------------------------------------------------------------
    Protected Sub subSetFooter(ByVal prm_MeisaiCnt As Long, _
                                       ByVal prm_TotalHitoriG As Double, _
                                       ByVal prm_TotalEiyo() As Double, _
                                       ByVal prm_TotalEiyoNetu() As Double, _
                                       ByVal prm_TotalSisitu() As Double)
        Dim dblTmpAve As Double
        Dim dblTmp As Double
        Dim dblKijun() As Double
        Dim dblKnrRit As Double
        Dim intIdxOfst As Integer
        Dim lngKon_cnt As Long
        Dim strTgtYmd As String

        Try
            '◆初期値設定
            intIdxOfst = 0
            dblTmpAve = 0   '平均
            dblKnrRit = 0  '使用率
            strTgtYmd = pri_srtCdtn.strDate
            ' The month's menu count is the divisor for every average in the footer.
            lngKon_cnt = fncOvrGetKonCnt()


            ' Footer rows start at 58 and move down by each row inserted beyond 50; with 57 detail
            ' lines the base is 58 + 7 = 65. Offsets from the base are +0 net total, +1 gross
            ' total, +2 net average and the yield, +3 average, +4 standard and +5 sufficiency
            ' rate.
            If prm_MeisaiCnt > 50 Then
                intIdxOfst = 58 + (prm_MeisaiCnt - 50)
            Else
                intIdxOfst = 58
            End If

            '基準量
            dblKijun = fncOvrGetKijun(dblTmp)

            ' fncOvrGetKijun returns one standard per nutrient and also sets dblTmp, which the
            ' following rows print as the per-person gram standard.
            subDataItemSet(c_list_col_com.hitorig, intIdxOfst + 1, prm_TotalHitoriG, CType(&H70000000, xlColor))                        ' 使用量（ひとり）

            ' Per-person grams are averaged to 2 decimals, while nutrient averages use each
            ' nutrient's deci_keta.
            dblTmpAve = pro_clsPrintFunc.fncGetHeikin(prm_TotalHitoriG, lngKon_cnt, 2)
            subDataItemSet(c_list_col_com.hitorig, intIdxOfst + 3, dblTmpAve, CType(&H70000000, xlColor))                           ' 平均	

            subDataItemSet(c_list_col_com.hitorig, intIdxOfst + 4, dblTmp, CType(&H70000000, xlColor))                              ' 充足基準量

            dblKnrRit = pro_clsPrintFunc.fncGetJusokuRitu(dblTmpAve, dblTmp)                        ' 充足率	
            subDataItemSet(c_list_col_com.hitorig, intIdxOfst + 5, dblKnrRit, CType(&H70000000, xlColor))

            '----------------------------------------------------------------------------------------
            '　栄養価(%)の計算と表示
            '----------------------------------------------------------------------------------------
            For i As Integer = 0 To pro_intEiyoMax - 1
                '総使用量
                subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 1, prm_TotalEiyo(i), CType(&H70000000, xlColor))
                'ひとり分
                dblTmpAve = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyo(i), lngKon_cnt, pro_srtEiyoInfo(i).deci_keta)
                subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 3, dblTmpAve, CType(&H70000000, xlColor))               ' 平均	
                '基準量
                subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 4, dblKijun(i), CType(&H70000000, xlColor))             ' 充足基準量
                '使用率
                dblKnrRit = pro_clsPrintFunc.fncGetJusokuRitu(dblTmpAve, dblKijun(i))                        ' 充足率	
                subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 5, dblKnrRit, CType(&H70000000, xlColor))

                '---- 栄養素量（ネット）----
                '  ネットなら純栄養素の有無（netu_no　0:なし）により表示
                If pro_sys_inf.netu = True Then
                    ' In net mode, a nutrient with a netu_no prints its net total and net average
                    ' on offsets +0 and +2. Its sufficiency rate, already written from the gross
                    ' average, is then overwritten with the rate from the net average.
                    If pro_srtEiyoInfo(i).netu_no > 0 Then  ' 純栄養素があるなら
                        subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 0, prm_TotalEiyoNetu(i), CType(&H70000000, xlColor))           ' 栄養素量

                        dblTmpAve = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyoNetu(i), lngKon_cnt, pro_srtEiyoInfo(i).deci_keta)
                        subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 2, dblTmpAve, CType(&H70000000, xlColor))               ' 平均	

                        '充足率はネットの平均で置換え 2012/04/27
                        dblKnrRit = pro_clsPrintFunc.fncGetJusokuRitu(dblTmpAve, dblKijun(i))                        ' 充足率	
                        subDataItemSet(c_list_col_com.eiyo_start + i, intIdxOfst + 5, dblKnrRit, CType(&H70000000, xlColor))
                    End If
                End If
            Next ' intEiyoCnt

            '----<指示量歩留り(%)の計算と表示>--------------------------------------------------------------
            ' 指示量栄養価に数字が入っている場合のみ計算
            If (prm_TotalSisitu(0) <> 0) And (prm_TotalSisitu(1) <> 0) Then
                ' Yield is the slot 1 total over the slot 0 total, times 100, rounded to 2
                ' decimals with mode sisyagonyu; totals of 200 and 150 give 75. If either total is
                ' zero, the division is skipped and 0 is printed.
                dblKnrRit = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalSisitu(1) / prm_TotalSisitu(0) * 100, 2)
            Else
                dblKnrRit = 0
            End If
            ' The yield is written in the hiritu column on footer offset +2.
            subDataItemSet(c_list_col_com.hiritu, intIdxOfst + 2, dblKnrRit, CType(&H70000000, xlColor))                    ' 歩留り

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：指示量栄養価参照 
    '
    '   戻り：pri_srtSisituInfo()：指示量栄養価（クラス内変数に格納）
    '----------------------------------------------------------------------------------------
    Private Sub subGetSisituInfo()
        ' Loads the nutrient-master records for the numbers in pri_intSisituNoList into
        ' pri_srtSisituInfo, one slot per listed number, in list order.
        Dim sret As clsShard.srtEiyoka          ' 栄養価
        Dim strWhere As String = ""
        Dim strSisituNo As String = ""
        Dim intSisituKo As Integer
        Dim intSisituNo As Integer
        Dim dt As DataTable
        Dim intCntMax As Integer
        Dim intCnt2 As Integer
        Dim intPos As Integer

        Try
            '---- 栄養価設定 ----
            pri_srtSisituInfo = Nothing
            ' The array is re-created and the lookup list cleared on every call, so a repeated
            ' init does not stack duplicate numbers in pri_SisitsuList.
            ReDim pri_srtSisituInfo(pro_intSisituCnt - 1)
            pri_SisitsuList.Clear()

            '---- 栄養素情報（栄養価）取得用where文作成 ----
            strSisituNo = ""
            ' 栄養価番号をカンマ区切りに
            intSisituKo = 0
            ' Builds the comma list for the IN clause ("7,8" for the shown list) while filling
            ' pri_SisitsuList in the same order.
            For Each intSisituNo In pri_intSisituNoList
                If intSisituKo <> 0 Then
                    strSisituNo &= ","
                End If
                strSisituNo &= intSisituNo
                pri_SisitsuList.Add(intSisituNo)

                intSisituKo += 1
            Next

            '---- 栄養素情報（栄養価）取得 ----
            strWhere = ""
            ' Only listed numbers can come back, so IndexOf below finds a slot for every returned
            ' row.
            strWhere = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine

            strWhere = String.Format(strWhere, strSisituNo)
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", strWhere)

            Try
                '---- データが取得できなかった場合はエラー -----
                If dt.Rows.Count = 0 Then
                    ' No rows at all shows a warning and throws PrintException. A partial result
                    ' leaves the missing slots at their default value.
                    fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "栄養価", False)
                    Throw New PrintException()
                End If
                intCntMax = dt.Rows.Count
                For intCnt2 = 0 To intCntMax - 1
                    sret = Nothing                                          ' １件分の栄養価情報
                    sret.no = CInt(dt.Rows(intCnt2).Item("栄養価番号"))       ' 栄養価番号
                    ' Spaces are stripped from the name before it is stored.
                    sret.name = dt.Rows(intCnt2).Item("名称").ToString.Replace(" ", "") ' 名称
                    sret.tani = dt.Rows(intCnt2).Item("表示単位").ToString    ' 表示単位
                    sret.deci_keta = CInt(dt.Rows(intCnt2).Item("小数桁"))     ' 小数桁
                    sret.netu_no = CInt(dt.Rows(intCnt2).Item("熱損耗番号"))   ' 熱損耗番号
                    sret.netu_ritu = CDec(dt.Rows(intCnt2).Item("熱損耗率"))    ' 熱損耗率

                    ' Rows returned as 8 then 7 still go to slots 1 and 0, following their
                    ' position in the list.
                    intPos = pri_SisitsuList.IndexOf(sret.no)

                    '---- クラス内変数（指示量栄養価配列）に取得データ格納 ----
                    pri_srtSisituInfo(intPos) = sret

                Next
            Finally
                ' Disposes the table whether the mapping finished or threw.
                If Not dt Is Nothing Then dt.Dispose()
            End Try

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------------
    '   機能：献立数カウント処理
    '   引数：なし
    '   戻値：献立数
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncOvrGetKonCnt() As Integer
        ' Being Overridable, a derived class can replace this count. Here it is counted over the
        ' school, the branch, the whole-month range and the menu kind stored by subSetCondition,
        ' and subSetFooter divides every total by it.
        Try
            ' 献立数の計算
            Return pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, _
                                                    pri_srtCdtn.srtEda.intNo, _
                                                    pri_srtCdtn.srtDate.strS, _
                                                    pri_srtCdtn.srtDate.strE, _
                                                    pri_srtCdtn.intKonKind)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    '   機能：基準量設定処理
    '   引数：prm_hitoriBunG(参照)：ひとり分
    '   戻値：栄養素ごとの基準量
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncOvrGetKijun(ByRef prm_hitoriBunG As Double) As Double()
        Try
            ' prm_hitoriBunG is passed by reference, and subSetFooter prints it as the gram
            ' standard. The returned array holds one standard per entry of pro_srtEiyoInfo,
            ' indexed like the nutrient totals.
            Return pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, Nothing, prm_hitoriBunG, 0)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function


    '----------------------------------------------------------------------------------------
    '   機能：検索条件 学校情報の取得
    '   引数：なし
    '   戻値：CdtnSub_No
    '----------------------------------------------------------------------------------------
    Protected Function fncGetCdtnSchool() As CdtnSub_No
        ' These Protected accessors expose parts of the Private pri_srtCdtn to derived classes.
        Return pri_srtCdtn.srtSchool
    End Function
    '----------------------------------------------------------------------------------------
    '   機能：検索条件 枝番情報の取得
    '   引数：なし
    '   戻値：CdtnSub_No
    '----------------------------------------------------------------------------------------
    Protected Function fncGetCdtnEda() As CdtnSub_No
        Return pri_srtCdtn.srtEda
    End Function

    '----------------------------------------------------------------------------------------
    '   機能：検索条件 検索日(年月)情報の取得
    '   引数：なし
    '   戻値：年月
    '----------------------------------------------------------------------------------------
    Protected Function fncGetCdtnDate() As String
        ' Returns the year-month as passed to subSetCondition, not the yyyyMMdd range.
        Return pri_srtCdtn.strDate
    End Function
    '----------------------------------------------------------------------------------------
    '   機能：検索条件 残食情報の設定
    '   引数：prm_intZanshoku 残食
    '   戻値：なし
    '----------------------------------------------------------------------------------------
    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As clsEnum.e_zanshoku)
        ' Changes only the leftover flag, which feeds the header label and every later
        ' fncGetKonEiyoka call.
        pri_srtCdtn.intZanshoku = prm_intZanshoku
    End Sub
    '----------------------------------------------------------------------------------------
    '   機能：クラス内変数　指示量栄養価の取得
    '   引数：なし
    '   戻値：指示量栄養価配列
    '----------------------------------------------------------------------------------------
    Protected Function fncGetSisituInfo() As clsShard.srtEiyoka()

        ' Returns the array itself, so changes to its elements reach fncGetEiyo's
        ' instruction-amount calculation. It is Nothing until subGetSisituInfo has run.
        Return pri_srtSisituInfo

    End Function


End Class
