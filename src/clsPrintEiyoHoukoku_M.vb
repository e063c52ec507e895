' Builds a monthly nutrition report for one school and branch. subSetCondition stores the month
' and options. fncOvrInitBefore sizes the working arrays and loads food-group and ratio-nutrient
' data, and fncOvrGetDataTable fetches the month's menu food rows. subOvrDataSet walks those rows
' grouped by menu date, adding up food-group amounts and row costs, and at each change of date
' folds that day's nutrients and meal counts into month totals. subOutputData then writes averages
' per serving day into fixed report cells. All steps share the private fields, so subSetCondition
' must run before the overrides, and pri_decKingaku must be read by subAddShokusuData before it is
' reset for the next date.
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.SheetView
Imports FarPoint.Win.Spread.Model

Public Class clsPrintEiyoHoukoku_M
    Inherits clsBasePrint

    ''' <summary>
    ''' Fixed report row positions. The food-group area has two blocks of cells; the second,
    ''' starting at row 22, is used once the first holds shnksi_max groups.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1 'ヘッダ部開始行
        row_eiyo = 6         '栄養部開始行
        row_shnksi_1 = 14     '食品群別使用量（１行目）開始行
        row_shnksi_2 = 22     '食品群別使用量（２行目）開始行
        row_shokusu = 32      '食数部
        row_school = 36       '学校名

    End Enum
    ''' <summary>
    ''' Report column positions and spacings. shokusu_start 3 plus 13 grades at span 2 puts the last
    ''' grade at column 27, just before shokusu_gokei at 29.
    ''' </summary>
    Protected Enum c_list_col
        eiyo_start = 4        '栄養価開始列
        eiyo_span = 3         '栄養価間隔
        shnksi_start = 1         '食品群別使用量（１行目）開始列
        shnksi_span = 3    '食品群１の間隔
        shnksi_max = 16     '食品群の数
        shokusu_start = 3     '食数開始列
        shokusu_span = 2      '食数間隔
        shokusu_gokei = 29    '合計
        shokusu_kanzan = 32   '完了
        hiritu_koku = 36      '穀類，芋類，砂糖類比
        hiritu_tan = 40       'たんぱく質比
        hiritu_sisitu = 44       '脂質比
        hiritu_doubututan = 48   '動物性たんぱく質比
    End Enum

    '学校情報
    Private pri_intDayCnt As Integer    '給食実施回数

    '食品群関連
    Private pri_intBaseKozukeNo As Integer  '基本食品群の小付番号
    ''' <summary>
    ''' Number of food groups reported by fncGetShnKsiInfo; it bounds every loop over
    ''' pri_intShnKsiCdList and pri_srtListShnKsi.
    ''' </summary>
    Private pri_intShnKsiAllCnt As Integer  '食品群数
    Private pri_intEiyoSpan As Integer      '栄養出力時の間隔
    Private pri_intShnKsiCdList() As Integer '食品群コードのリスト
    ''' <summary>
    ''' Keyed by food-group code. subCalcSesshuRyou receives it for each counted row, and
    ''' subSaveSesshuData later reads its entries in pri_intShnKsiCdList order.
    ''' </summary>
    Private pri_ListShnKsi As New Hashtable '食品群情報のリスト
    ''' <summary>
    ''' The same entries as pri_ListShnKsi, laid out by position for printing; filled only after all
    ''' rows are processed.
    ''' </summary>
    Private pri_srtListShnKsi() As srtShnKsi  '食品群情報（印刷用）

    '比率関連
    Private pri_intHirituNoList() As Integer = {1, 3, 4, 7}   '使用する栄養価番号の配列
    ''' <summary>
    ''' Evaluates to 4, because field initializers run in declaration order and pri_intHirituNoList
    ''' comes first. Positions 0 to 3 of every ratio array correspond to nutrient numbers 1, 3, 4
    ''' and 7, in that order.
    ''' </summary>
    Private pri_intHirituCnt As Integer = pri_intHirituNoList.Length 'つかう栄養価数
    Private pri_srtHirituInfo() As clsShard.srtEiyoka   'つかう栄養価情報
    ''' <summary>
    ''' Holds the same numbers as pri_intHirituNoList, so subGetHirituInfo can turn a master row's
    ''' nutrient number into its array position with IndexOf.
    ''' </summary>
    Private pri_HirituList As New ArrayList 'つかう栄養価番号の配列（番号をキーとし、配列インデックスを取るのに使用する）

    '栄養価集計用
    Private pri_dblHitoriG As Double '一人分量の合計
    ''' <summary>
    ''' Month sums of each day's nutrient values fetched with the heat-loss flag False, one slot per
    ''' pro_srtEiyoInfo entry.
    ''' </summary>
    Private pri_dblEiyoka() As Double '栄養価
    ''' <summary>
    ''' Month sums fetched with the heat-loss flag taken from pro_sys_inf.netu. When that setting is
    ''' off, the call arguments are the same as for pri_dblEiyoka.
    ''' </summary>
    Private pri_dblEiyokaNetu() As Double '熱量損耗系栄養価

    '食数情報
    Private pri_srtShokusu As srtShokuInfo

    '比率計算用（熱量，エネルギーのP,F,C比）
    Private pri_dblEiyo_Shu() As Double  '修正可能な栄養価修（たんぱく質，脂質，炭水化物計算用の栄養価集計）
    ''' <summary>
    ''' Both arrays are indexed like pri_intHirituNoList. pri_dblEiyo_Shu sums the regular per-day
    ''' values and pri_dblEiyo_Koku the values from fncGetKokuruiEiyoka; subSetHirituData divides
    ''' one slot by another.
    ''' </summary>
    Private pri_dblEiyo_Koku() As Double  '修正可能な栄養価国（たんぱく質，脂質，炭水化物計算用の栄養価集計）

    'ｺｽﾄ情報
    Private pri_decKingaku As Decimal '栄養日誌記載者の拡大版の添付コストの金額に消費税・追加消費税を含めたもの

    ''' <summary>
    ''' Report conditions set by subSetCondition and read by every later step.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------

    Public Sub subSetCondition(
       ByVal prm_intSchoolNo As Integer,
       ByVal prm_strSchoolNm As String,
       ByVal prm_intEdaNo As Integer,
       ByVal prm_strEdaNm As String,
       ByVal prm_strDate As String,
       ByVal prm_intKonKind As clsEnum.e_kon_kind,
       ByVal prm_strKonKindNm As String,
       ByVal prm_intZanshoku As clsEnum.e_zanshoku,
       ByVal prm_intYoushiki As Integer
       )

        ' Only stores values; nothing is queried until the overrides run, so this call must come
        ' first.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm

        '月単位なので、年月とする
        pri_srtCdtn.strDate = prm_strDate
        ' prm_strDate is a year-month string. Appending 01 gives the first day as yyyyMMdd, and
        ' the month's last day is built in the same format, so the queries cover the whole month.
        pri_srtCdtn.srtDate.strS = prm_strDate + "01"
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd") '月末日をセット

        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        pri_srtCdtn.intZanshoku = prm_intZanshoku
        pri_srtCdtn.intYoushiki = prm_intYoushiki

    End Sub

    '------------------------------------------------------------------------------------------------------------------------

    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Loads the month's menu count and food-group data and sizes every accumulator before any
        ' data row is read. subOvrDataSet and the output routines index these arrays directly.
        Try
            '学校に関連する情報の取得・セット
            pri_intDayCnt = pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.intKonKind)

            '食品群関連の情報取得・セット
            pri_intShnKsiAllCnt = pro_clsPrintFunc.fncGetShnKsiInfo(0, pri_srtCdtn.srtSchool.intNo, pri_ListShnKsi, pri_intShnKsiCdList, pri_intBaseKozukeNo, -1, 9999, -1)
            ' One slot per food group. With zero groups this gives an empty array, and the later
            ' loops do nothing.
            ReDim pri_srtListShnKsi(pri_intShnKsiAllCnt - 1)


            '食品群に関するでーた。
            If pro_intEiyoMax > 0 Then
                ' One slot per nutrient in pro_srtEiyoInfo, so subAddEiyoData can add each day's
                ' values position by position.
                ReDim pri_dblEiyoka(pro_intEiyoMax - 1)
                ReDim pri_dblEiyokaNetu(pro_intEiyoMax - 1)
            End If

            '使用する栄養価を取得
            subGetHirituInfo()

            ' Sized to 4, matching pri_srtHirituInfo, so the arrays fncGetEiyo returns for the
            ' ratio nutrients line up slot for slot.
            If pri_intHirituCnt > 0 Then
                ReDim pri_dblEiyo_Shu(pri_intHirituCnt - 1)
                ReDim pri_dblEiyo_Koku(pri_intHirituCnt - 1)
            End If

            ' Fourteen slots, 0 to 13. Slot 0 holds the all-grades totals and slots 1 to 13 one
            ' grade each, matching pls_srtShokusu in subAddShokusuData, which indexes by grade
            ' number.
            ReDim pri_srtShokusu.srtShokusu(13)

            ReDim pri_srtShokusu.dec_tanka(13)

            ' Layout 0 spaces nutrient columns 3 apart and any other layout 2 apart. For example,
            ' the nutrient at index 2 lands at column 4+2×3=10 or 4+2×2=8.
            If pri_srtCdtn.intYoushiki = 0 Then
                pri_intEiyoSpan = 3
            Else
                pri_intEiyoSpan = 2
            End If

            fncOvrInitBefore = True

        Catch ex As clsShard.ThrowException
            ' Exceptions already of the shared type get this method's class and name appended to
            ' their call path and are rethrown. Any other exception is wrapped into that type with
            ' the same location, so callers see one exception type. The other methods follow the
            ' same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '------------------------------------------------------------------------------------------------------------------------

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        ' Returns every food row of the month for the stored school and branch. It reads the
        ' actual-results table for jisseki and the planned table otherwise; subOvrDataSet decides
        ' later which rows count.
        Try
            Dim intTblNo As clsEnum.e_data_kind     '使用テーブル
            Dim strWhr As String = ""  'SQLのｗｈｅｒｅ部

            Dim pls_strWhr As String
            Dim tbl_name As String

            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                intTblNo = clsEnum.e_data_kind.p_Print2_jsk
                tbl_name = "T_献立実績食品"
            Else
                intTblNo = clsEnum.e_data_kind.p_Print2_yti
                tbl_name = "T_献立予定食品"
            End If

            '検索範囲表示文字列
            pls_strWhr = pro_clsPrintFunc.fncGetSqlWhere(tbl_name, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' This text is appended to fncGetSqlWhere's result with no leading space, so that
            ' result must end in whitespace. It keeps ordinary rows and individually assigned rows
            ' whose 個付番号 is not 0; of the latter, subOvrDataSet uses only those matching
            ' pri_intBaseKozukeNo.
            strWhr = pls_strWhr & "AND (" & tbl_name & ".個付フラグ = 0 OR (" & tbl_name & ".個付フラグ = 1 AND " & tbl_name & ".個付番号 <> 0))" & Environment.NewLine
            '# 2020.03　栄養日誌週間給与 / (frmEiyoNisi_W)と同じコードにする（仕様変更）
            '↑と同じ条件をつける

            Return pro_clsDb.fncGetTblData(intTblNo, "", strWhr, "", "", "", 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '------------------------------------------------------------------------------------------------------------------------

    Protected Overrides Sub subOvrHeadItemSet()

        ' Writes the fixed header cells: title on row 1; year-month, kind name, branch name and,
        ' when leftovers are applied, the leftover label on row 3; nutrient names and units on
        ' rows 6 and 7; school and nutritionist on rows 36 and 37.
        Try
            Dim intY As Integer

            'タイトル部出力
            intY = c_list.row_start_header
            subHeadItemSetTitle(17, intY, "")

            'ヘッダー情報出力
            intY = 3

            Dim strFromNenGetu As String = pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True)
            subHeadItemSetItem(1, intY, strFromNenGetu, False)                '給食実施日
            subHeadItemSetItem(7, intY, pri_srtCdtn.strKonKindNm, False) '献立種別
            subHeadItemSetItem(13, intY, pri_srtCdtn.srtEda.strNm, False)  '枝番名称


            ' The leftover label at column 19 appears only under the same switch that makes
            ' subOvrDataSet reduce per-person amounts for leftovers.
            If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                subHeadItemSetItem(19, intY, pro_conZanshoku, False)
            End If

            '作成日　レポート用に表示があるため残しておく
            subHeadItemSetPrintDate(51, intY)

            '頁数を印字（改頁レポート用）
            subHeadItemSetOuin(39, 1, 4, 0)

            '栄養価名出力
            intY = c_list.row_eiyo
            ' Names and units use the same start column and pri_intEiyoSpan as subPageFormat and
            ' subSetEiyoData, so headings stay above their values.
            Dim intX = c_list_col.eiyo_start
            subHeadItemSetEiyoNm(intY, intX, pri_intEiyoSpan)

            '栄養価単位出力
            intY = intY + 1
            subHeadItemSetEiyoTani(intY, intX, pri_intEiyoSpan)

            '学校・栄養士名の出力
            subHeadItemSetItem(37, c_list.row_school, pri_srtCdtn.srtSchool.strNm, False)
            subHeadItemSetItem(39, c_list.row_school + 1, pro_sys_inf.eiyoushi, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Sub subPageFormat()

        ' Applies each nutrient's decimal-digit setting to its value column, starting at column 4
        ' and stepping by pri_intEiyoSpan. It covers rows 8 to 10, where subSetEiyoData writes the
        ' nutrient values and standards.
        Try
            Dim ixEiyoka As Integer
            For ixEiyoka = 0 To pro_intEiyoMax - 1
                subCellFormat(c_list_col.eiyo_start + ixEiyoka * pri_intEiyoSpan, c_list.row_eiyo + 2, c_list_col.eiyo_start + ixEiyoka * pri_intEiyoSpan, 10, pro_srtEiyoInfo(ixEiyoka).deci_keta)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        ' Rows are handled as one stream grouped by 献立日. Day totals for nutrients and meal counts
        ' are fetched only when the date changes, and once more after the loop. Rows must
        ' therefore arrive ordered by date; a date appearing in two separate runs would be folded
        ' in twice.
        Try
            Dim strOldDate As String = ""
            Dim srtShnKey As srtShnKey

            Dim strNewDate As String = ""
            Dim ixItem As Integer

            '列を設定
            subPageFormat()

            Dim dtRow As DataRow

            '1行づつ表示データを作成
            For ixItem = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(ixItem)

                strNewDate = dtRow("献立日").ToString
                ' The flush runs before the current row is processed, so pri_decKingaku still
                ' holds only the previous date's cost when subAddShokusuData divides it into unit
                ' prices. Resetting it afterwards starts the new date at 0. The empty-string check
                ' skips the flush on the first row.
                If strOldDate <> strNewDate And strOldDate <> "" Then
                    '献立日が変わったので,栄養価と材料の印刷を行う。
                    '前回までの集計データを印刷
                    subAddEiyoData(strOldDate)
                    subAddShokusuData(strOldDate)
                    pri_decKingaku = 0
                End If

                ' Only ordinary rows and individually assigned rows carrying the base number feed
                ' amounts and cost. Other individually assigned rows just move the date tracker
                ' below.
                If (dtRow("個付フラグ") = False Or (dtRow("個付フラグ") = True And Int32.Parse(dtRow("個付番号")) = pri_intBaseKozukeNo)) Then
                    '基本食品群対象データなので、印刷処理

                    '食品群コードをKey情報にセット
                    srtShnKey = fncCreateShnKey(dtRow)

                    Dim pls_dblHitoriG As Decimal

                    '一人分量
                    pls_dblHitoriG = Decimal.Parse(dtRow("一人分量g"))

                    '残食率
                    If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                        '残食を計算する場合
                        pls_dblHitoriG = Decimal.Parse(pro_clsPrintFunc.fncGetZanshoku(Double.Parse(pls_dblHitoriG), Decimal.Parse(dtRow("残食率"))))
                    End If

                    Dim pls_新食品構成コード As Integer
                    Dim pls_戻し率 As Decimal
                    Dim pls_密度調整 As Integer

                    pls_新食品構成コード = Integer.Parse(dtRow("食品構成コード"))
                    pls_戻し率 = Decimal.Parse(dtRow("戻し率"))
                    pls_密度調整 = Integer.Parse(dtRow("複合食品存在フラグ"))

                    ' Adds this row's amount into the matching food-group entry of pri_ListShnKsi,
                    ' using the row's food-structure code, rehydration rate and composite flag.
                    ' The amount is already reduced for leftovers when that option is on.
                    pro_clsPrintFunc.subCalcSesshuRyou(pri_ListShnKsi, srtShnKey, pls_dblHitoriG, pls_新食品構成コード, pls_戻し率, pls_密度調整)
                    ' Month total of per-person grams, averaged over pri_intDayCnt in
                    ' subSetEiyoData.
                    pri_dblHitoriG = pri_dblHitoriG + pls_dblHitoriG

                    '金額集計
                    subAddKingaku(dtRow)

                End If

                ' Updated for every row, including skipped ones, so a date made up only of
                ' non-counted rows still triggers a flush.
                strOldDate = dtRow("献立日").ToString

                '取消がおされたら終了
                If fncPrgrsBarCountUp() = False Then
                    ' Cancelling returns without the final flush or any data output.
                    Exit Sub
                End If

            Next ixItem

            ' Folds in the last date, which no date change follows.
            subAddEiyoData(strOldDate)
            subAddShokusuData(strOldDate)

            '食品群別使用量用の情報を作成
            subSaveSesshuData()

            'すべてのレコード取得後の処理

            'レポートにデータ出力
            subOutputData()


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------------------
    '印刷用配列をつくる
    Private Sub subSaveSesshuData()

        Dim intShnKey As Integer
        Dim ixListCd As Integer
        Dim ixListCurr As Integer

        Dim sltListShnKsiEach As srtShnKsi '食品群印刷情報1件分

        Try

            ' Copies the food groups out of the hashtable in pri_intShnKsiCdList order, so print
            ' order follows that list rather than the hashtable's own order. ixListCurr always
            ' equals ixListCd here.
            ixListCurr = 0

            '食品群別に繰り返し
            For ixListCd = 0 To pri_intShnKsiAllCnt - 1
                intShnKey = pri_intShnKsiCdList(ixListCd)

                '食品群一覧より該当食品群情報取得
                sltListShnKsiEach = pri_ListShnKsi(intShnKey)
                pri_srtListShnKsi(ixListCurr) = sltListShnKsiEach
                ixListCurr = ixListCurr + 1
            Next ixListCd


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '---------------------------------------------------------------------------------------------------------------

    Private Sub subOutputData()
        ' Runs only after all rows and the final flush, because each writer divides month totals
        ' by pri_intDayCnt.
        Try
            '栄養価データ
            subSetEiyoData()

            '食品群別使用量
            subSetSesshuData()

            '食数
            subSetShokusuData()

            '栄養価比率
            subSetHirituData()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Sub subSetEiyoData()

        Try
            ' The array returned by fncGetKijun supplies row 10's per-nutrient standard values.
            ' pls_Kijun, passed into that call, is what column 1 of row 10 shows.
            Dim pls_dblKijun() As Double
            Dim pls_Kijun As Double

            '栄養価基準値情報を取得
            pls_dblKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, Nothing, pls_Kijun, 0)

            Dim ixEiyoka As Integer
            Dim pls_dblEiyokaHeikin() As Double   '栄養価の平均値
            Dim pls_dblEiyokaHeikinNetu() As Double   '熱量栄養価いかの平均値
            Dim dblHitoriGHeikin As Double       '一人分量

            ReDim pls_dblEiyokaHeikin(pro_intEiyoMax - 1)
            ReDim pls_dblEiyokaHeikinNetu(pro_intEiyoMax - 1)
            ' The month's gram total averaged over serving days through fncGetHeikin.
            dblHitoriGHeikin = pro_clsPrintFunc.fncGetHeikin(pri_dblHitoriG, pri_intDayCnt, 2)

            '栄養価計算
            For ixEiyoka = 0 To pro_intEiyoMax - 1
                ' pls_dblEiyokaHeikin takes the heat-loss totals and pls_dblEiyokaHeikinNetu the
                ' plain totals, so row 8 below shows heat-loss averages and row 9 plain ones. For
                ' example, a plain total of 18000 over 20 days prints 900 in row 9.
                pls_dblEiyokaHeikin(ixEiyoka) = pri_dblEiyokaNetu(ixEiyoka) / pri_intDayCnt
                pls_dblEiyokaHeikinNetu(ixEiyoka) = pri_dblEiyoka(ixEiyoka) / pri_intDayCnt
            Next ixEiyoka

            Dim pls_strValue() As Double   '栄養価の表示値
            Dim pls_strNetuValue() As Double   '熱量系栄養価の表示値

            '栄養価値の表示値を獲得
            pls_strValue = pro_clsPrintFunc.fncEiyoDecKetaFormat(pls_dblEiyokaHeikin, pro_srtEiyoInfo, Nothing)
            ' Both averages are reformatted to each nutrient's decimal digits, on top of the
            ' per-day formatting already applied in fncGetEiyo.
            pls_strNetuValue = pro_clsPrintFunc.fncEiyoDecKetaFormat(pls_dblEiyokaHeikinNetu, pro_srtEiyoInfo, Nothing)

            Dim intX As Integer   '出力列
            Dim intY As Integer   '出力行

            '一人分量
            intX = 1
            intY = 9
            ' Column 1 holds grams on row 9 and the energy standard on row 10. Nutrient columns
            ' start at 4, so the two never collide.
            subDataItemSet(intX, intY, dblHitoriGHeikin, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            'エネルギー基準値
            intY = 10
            subDataItemSet(intX, intY, pls_Kijun, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '栄養価出力開始
            For ixEiyoka = 0 To pro_intEiyoMax - 1
                '栄養価の列数を決定
                intX = c_list_col.eiyo_start + (ixEiyoka * pri_intEiyoSpan)

                '熱量損耗率を使用する栄養価で、熱量損耗率がある場合に出力
                intY = 8
                ' Row 8 is filled only when heat loss is enabled system-wide and this nutrient has
                ' a heat-loss number; otherwise that cell stays blank.
                If pro_sys_inf.netu Then
                    If pro_srtEiyoInfo(ixEiyoka).netu_no > 0 Then
                        subDataItemSet(intX, intY, pls_strValue(ixEiyoka), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                    End If
                End If

                intY = 9
                subDataItemSet(intX, intY, pls_strNetuValue(ixEiyoka), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                intY = 10
                subDataItemSet(intX, intY, pls_dblKijun(ixEiyoka), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            Next ixEiyoka

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Sub subSetSesshuData()

        Dim intRow As Integer   '現在の行位置
        Dim intCol As Integer '表示列
        Dim dec1Group As Decimal 'その他について1列目に表示する実食数値

        Dim dec1TotalBase As Decimal  '合計の小付食数（１列目のみ）

        Dim dec2TotalJisshoku As Decimal '合計の小付実食数（２列目のみ）

        Dim ixShnksi As Integer

        Try
            Dim sltShnKsi As srtShnKsi

            ' Groups 0 to 15 go in the block starting at row 14 and the rest in the block at row
            ' 22, each group 3 columns wide. Group 0 sits at column 1, group 15 at column 46, and
            ' group 16 back at column 1 on row 22. Each group's name goes on the block's first
            ' row, its day average on the sixth and decBase on the seventh.
            intRow = c_list.row_shnksi_1

            '食品群に繰り返し

            Dim jj As Integer = 0

            For ixShnksi = 0 To pri_intShnKsiAllCnt - 1
                '現在出力位置の情報を取得
                sltShnKsi = pri_srtListShnKsi(ixShnksi)

                'ある列数を超えたら2段目に出す
                If ixShnksi = c_list_col.shnksi_max Then
                    intRow = c_list.row_shnksi_2
                    jj = 0
                End If

                intCol = c_list_col.shnksi_start + (jj * c_list_col.shnksi_span)
                subDataItemSet(intCol, intRow, sltShnKsi.strNm, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                '1列目表示分
                dec1Group = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, sltShnKsi.decTotal / pri_intDayCnt, 2)
                subDataItemSet(intCol, intRow + 5, dec1Group, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                'Total集計
                dec2TotalJisshoku = dec2TotalJisshoku + sltShnKsi.decTotal

                '小付食数出力
                subDataItemSet(intCol, intRow + 6, sltShnKsi.decBase, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                'Total集計
                dec1TotalBase = dec1TotalBase + sltShnKsi.decBase

                jj = jj + 1
            Next ixShnksi

            '2列目の表示行列を決定
            intCol = c_list.row_shnksi_2 + 27

            '2列目は全てを集計するため、全計１列目を表示
            dec1Group = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dec2TotalJisshoku / pri_intDayCnt, 2)
            subDataItemSet(intCol, 27, dec1Group, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
            subDataItemSet(intCol, 28, dec1TotalBase, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Sub subSetShokusuData()

        Dim row_start As Integer  '食数部行開始位置
        Dim decSyokusu As Decimal
        Dim intRow As Integer
        Dim intCol As Integer


        Try
            intRow = c_list.row_shokusu
            row_start = intRow

            '実食数
            subDataItemSet(32, intRow - 1, pri_intDayCnt, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            Dim ixColumn As Integer
            Dim ixCurr As Integer

            ixColumn = 0

            ' Slot 0 is skipped, and unnamed grades leave no gap. If only grades 1, 2 and 4 are
            ' named, they fill columns 3, 5 and 7. Each grade uses rows 32 to 34 for name, served
            ' count and average unit price.
            For ixCurr = 1 To pri_srtShokusu.srtShokusu.Length - 1

                If pri_srtShokusu.srtShokusu(ixCurr).strGakunen_nm <> "" Then
                    intRow = row_start
                    intCol = c_list_col.shokusu_start + (ixColumn * c_list_col.shokusu_span)

                    '学年名
                    subDataItemSet(intCol, intRow, pri_srtShokusu.srtShokusu(ixCurr).strGakunen_nm, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                    '実食数
                    subDataItemSet(intCol, intRow + 1, pri_srtShokusu.srtShokusu(ixCurr).intJitu_nin, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                    '単価
                    decSyokusu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_srtShokusu.dec_tanka(ixCurr) / pri_intDayCnt, 2)
                    ' dec_tanka holds the sum of per-day unit prices, so dividing by pri_intDayCnt
                    ' gives the average daily unit price.
                    subDataItemSet(intCol, intRow + 2, decSyokusu, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                    ixColumn = ixColumn + 1

                End If
            Next ixCurr

            '合計値
            subDataItemSet(c_list_col.shokusu_gokei, row_start + 1, pri_srtShokusu.srtShokusu(0).intJitu_nin, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '単価
            decSyokusu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_srtShokusu.dec_jitu_tanka / pri_intDayCnt, 2)
            ' The total and completion columns are 29 and 32. Counts from slot 0 print as summed,
            ' while both unit prices are sums of daily prices averaged over pri_intDayCnt.
            subDataItemSet(c_list_col.shokusu_gokei, row_start + 2, decSyokusu, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '完了チェック
            subDataItemSet(c_list_col.shokusu_kanzan, row_start + 1, pri_srtShokusu.srtShokusu(0).dblKan_nin, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            '単価
            decSyokusu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_srtShokusu.dec_kan_tanka / pri_intDayCnt, 2)
            subDataItemSet(c_list_col.shokusu_kanzan, row_start + 2, decSyokusu, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Private Sub subSetHirituData()

        Try
            Dim intRow As Integer

            Dim dblHirituVal As Double

            ' All four ratios go on row 33. Positions 0 to 3 are nutrient numbers 1, 3, 4 and 7.
            ' The first three ratios come from fncGetCalRatio against position 0's month sum, and
            ' the first uses the fncGetKokuruiEiyoka sum as its numerator.
            intRow = c_list.row_shokusu + 1

            dblHirituVal = pro_clsPrintFunc.fncGetCalRatio(pri_dblEiyo_Koku(0), pri_dblEiyo_Shu(0), clsEnum.e_cal_ratio_kbn.kokurui)
            subDataItemSet(c_list_col.hiritu_koku, intRow, dblHirituVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            dblHirituVal = pro_clsPrintFunc.fncGetCalRatio(pri_dblEiyo_Shu(1), pri_dblEiyo_Shu(0), clsEnum.e_cal_ratio_kbn.tanpaku)
            subDataItemSet(c_list_col.hiritu_tan, intRow, dblHirituVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            dblHirituVal = pro_clsPrintFunc.fncGetCalRatio(pri_dblEiyo_Shu(3), pri_dblEiyo_Shu(0), clsEnum.e_cal_ratio_kbn.sisitu)
            subDataItemSet(c_list_col.hiritu_sisitu, intRow, dblHirituVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))


            ' Position 2 over position 1 as a percentage, rounded to one decimal; for example, 12
            ' and 30 give 40.0. If either sum is 0, the code prints 0 instead of dividing.
            If pri_dblEiyo_Shu(2) <> 0 And pri_dblEiyo_Shu(1) <> 0 Then
                dblHirituVal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_dblEiyo_Shu(2) / pri_dblEiyo_Shu(1) * 100, 1)
            Else
                dblHirituVal = 0
            End If
            subDataItemSet(c_list_col.hiritu_doubututan, intRow, dblHirituVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    '献立日の栄養価集計を行う
    Private Sub subAddEiyoData(ByVal prm_strDate As String)

        ' Fetches the whole date's nutrient values, one call per variant, and adds them to the
        ' month sums. The two variants differ only in the heat-loss flag taken from
        ' pro_sys_inf.netu.
        Try
            Dim pls_dblEiyoka() As Double   '栄養価
            Dim pls_dblEiyokaNetu() As Double   '熱量栄養価

            '## 2009.02.10 Update 栄養価をとる際に熱量損耗率を１件づつ行うのを止める
            '栄養価をとる処理をここでまとめて行う
            pls_dblEiyoka = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, False)
            pls_dblEiyokaNetu = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, pro_sys_inf.netu)
            Dim ixEiyoka As Integer
            For ixEiyoka = 0 To pls_dblEiyoka.Length - 1
                pri_dblEiyoka(ixEiyoka) += pls_dblEiyoka(ixEiyoka)
                pri_dblEiyokaNetu(ixEiyoka) += pls_dblEiyokaNetu(ixEiyoka)
            Next ixEiyoka


            '復活させた栄養価（栄養価比率用)
            '復活させた栄養価は食事毎に栄養価が変わるため、食事毎にその値を取る必要がある
            Dim pls_dblEiyoka_H() As Double
            Dim pls_dblEiyoka_kokurui() As Double

            ' The second call, with prm_kokurui True, goes through fncGetKokuruiEiyoka. Both
            ' results are indexed like pri_intHirituNoList and summed into pri_dblEiyo_Shu and
            ' pri_dblEiyo_Koku.
            pls_dblEiyoka_H = fncGetEiyo(pri_srtHirituInfo, prm_strDate, False)
            pls_dblEiyoka_kokurui = fncGetEiyo(pri_srtHirituInfo, prm_strDate, False, True)

            Dim ixHirituEiyoka As Integer
            For ixHirituEiyoka = 0 To pls_dblEiyoka_H.Length - 1
                pri_dblEiyo_Shu(ixHirituEiyoka) += pls_dblEiyoka_H(ixHirituEiyoka)
                pri_dblEiyo_Koku(ixHirituEiyoka) += pls_dblEiyoka_kokurui(ixHirituEiyoka)
            Next ixHirituEiyoka

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka,
                                ByVal prm_strDate As String,
                                ByVal prm_blnNetu As Boolean,
                                Optional ByRef prm_kokurui As Boolean = False) As Double()

        ' Both branches query one date for the stored school, branch, kind and leftover setting,
        ' with -1 in the same argument position. The result is formatted to each nutrient's
        ' decimal digits, so month sums are sums of already formatted daily values.
        Try
            Dim pls_dblEiyo() As Double

            '検量線栄養価を含めない
            If prm_kokurui = False Then
                pls_dblEiyo = pro_clsCom.fncGetKonEiyoka(prm_strEiyoInfo, pri_srtCdtn.srtSchool.intNo,
                       pro_timeKbn,
                       pro_shokushuKbn,
                       pri_srtCdtn.srtEda.intNo,
                       prm_strDate,
                       -1, prm_blnNetu, 0, pri_srtCdtn.intKonKind, pri_srtCdtn.intZanshoku, "")
            Else
                pls_dblEiyo = pro_clsCom.fncGetKokuruiEiyoka(prm_strEiyoInfo,
                       pri_srtCdtn.srtSchool.intNo,
                       pro_timeKbn,
                       pro_shokushuKbn,
                       pri_srtCdtn.srtEda.intNo,
                       prm_strDate,
                       -1, prm_blnNetu, pri_srtCdtn.intKonKind, pri_srtCdtn.intZanshoku)
            End If

            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(pls_dblEiyo, prm_strEiyoInfo, Nothing)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function


    '-----------------------------------------------------------------------------
    Private Sub subAddShokusuData(ByVal prm_strDate As String)

        ' Folds one date's meal counts and cost into pri_srtShokusu. It must run before
        ' pri_decKingaku is reset, because every unit price here divides that date's cost.
        Try
            Dim pls_srtShokusu() As srtShokusu
            Dim srtShs() As clsShard.srtShs
            Dim dec_tanka As Decimal
            Dim jisseki_dec_tanka As Decimal
            Dim kanryo_dec_tanka As Decimal

            ReDim pls_srtShokusu(13)

            ' Each entry's gakunen_no indexes pls_srtShokusu directly, so it must lie between 0
            ' and 13. Slot 0 is read below as the date's all-grades totals.
            srtShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_strDate, pri_srtCdtn.intKonKind)

            Dim intGradeNo As Integer

            Dim ix As Integer

            '実際に返された項目数だけ繰り返し
            For ix = 0 To srtShs.Length - 1

                intGradeNo = srtShs(ix).gakunen_no

                ' Names are taken only when non-empty and counts are added, so several entries for
                ' one grade combine. The rate below is overwritten, so the last entry for a grade
                ' decides it.
                If srtShs(ix).gakunen_name <> "" Then
                    pls_srtShokusu(intGradeNo).strGakunen_nm = srtShs(ix).gakunen_name
                End If

                '実食数
                pls_srtShokusu(intGradeNo).intJitu_nin += srtShs(ix).jitu_nin

                '完了チェック数
                pls_srtShokusu(intGradeNo).dblKan_nin += CDbl(srtShs(ix).kan_nin)

                '完了率(0or100)
                pls_srtShokusu(intGradeNo).decKan_ritu = srtShs(ix).kan_ritu
            Next ix

            ' Date-level prices are cost over completions and cost over served count, each rounded
            ' to 2 places; a zero count leaves that price at 0. For example, a cost of 30000 with
            ' 300 served gives 100.00.
            If pls_srtShokusu(0).dblKan_nin > 0 Then
                kanryo_dec_tanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKingaku / pls_srtShokusu(0).dblKan_nin, 2)
            End If
            If pls_srtShokusu(0).intJitu_nin > 0 Then
                jisseki_dec_tanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKingaku / pls_srtShokusu(0).intJitu_nin, 2)
            End If

            Dim koumoku_end As Integer

            koumoku_end = 0

            ' Covers grade slots 1 to 13 only; unnamed grades add nothing. A grade's name is
            ' stored the first time any date supplies one.
            For ix = 1 To pls_srtShokusu.Length - 1

                If pls_srtShokusu(ix).strGakunen_nm <> "" Then

                    If pri_srtShokusu.srtShokusu(ix).strGakunen_nm = "" Then
                        pri_srtShokusu.srtShokusu(ix).strGakunen_nm = pls_srtShokusu(ix).strGakunen_nm
                    End If

                    '実食数（小計）
                    pri_srtShokusu.srtShokusu(ix).intJitu_nin += pls_srtShokusu(ix).intJitu_nin

                    ' Reset for each grade, so a grade without a price does not inherit the
                    ' previous grade's value.
                    dec_tanka = Nothing
                    '実食数がある場合は，単価を取得
                    If pls_srtShokusu(ix).intJitu_nin > 0 And pls_srtShokusu(0).dblKan_nin > 0 Then
                        dec_tanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_decKingaku / pls_srtShokusu(0).dblKan_nin * pls_srtShokusu(ix).decKan_ritu, 2)
                    End If

                    '単価に日付の単価を加算
                    pri_srtShokusu.dec_tanka(ix) += dec_tanka


                    koumoku_end = koumoku_end + 1

                End If

            Next

            '実施回数
            pri_srtShokusu.srtShokusu(0).intJitu_nin += pls_srtShokusu(0).intJitu_nin
            ' Slot 0's counts and the two date-level prices accumulate over the month in the same
            ' way as the grade values.
            pri_srtShokusu.dec_jitu_tanka += jisseki_dec_tanka
            '完了回数
            pri_srtShokusu.srtShokusu(0).dblKan_nin += pls_srtShokusu(0).dblKan_nin
            pri_srtShokusu.dec_kan_tanka += kanryo_dec_tanka


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------------------------
    'コスト情報の取得 
    Private Sub subAddKingaku(ByVal prm_dtRow As DataRow)

        ' Adds one row's cost, plus any extra amount, to pri_decKingaku, the running cost of the
        ' current date.
        Try
            Dim dec_Ryou_Tanka As Decimal   '数量分の金額
            Dim dec_Soufu_Tanka As Decimal   '数量分の金額
            Dim dec_Kingaku As Decimal

            Dim pls_dblSesshu_Ryo As Double

            '各テーブルから単価，数量をSum関数で取得
            dec_Ryou_Tanka = 0
            dec_Kingaku = 0
            dec_Soufu_Tanka = 0
            pls_dblSesshu_Ryo = 0

            If prm_dtRow("個付フラグ") = False Then
                '1行毎の集計
                If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                    '実績の場合

                    If prm_dtRow("納品量単位") = prm_dtRow("使用量単位") Then
                        dec_Ryou_Tanka = prm_dtRow("単価")
                    Else
                        ' With differing units on actual results, the price per usage unit is 単価 ×
                        ' 実績使用量換算 / 納品量換算, rounded to 2 places; for example, 200 with factors 1
                        ' and 1000 gives 0.20. A non-positive delivery unit or a zero delivery
                        ' factor yields 0 instead of dividing.
                        If prm_dtRow("納品量単位") > 0 Then
                            If prm_dtRow("納品量換算") <> 0 Then
                                '納品量単位と使用量単位が異なる場合の単価は
                                '単価×使用量換算/納品量換算で計算する
                                dec_Ryou_Tanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow("単価") * prm_dtRow("実績使用量換算") / prm_dtRow("納品量換算"), 2)
                            Else
                                dec_Ryou_Tanka = 0
                            End If
                        Else
                            dec_Ryou_Tanka = 0
                        End If
                    End If

                Else
                    '予定の場合
                    dec_Ryou_Tanka = prm_dtRow("単価")
                End If

                pls_dblSesshu_Ryo = Double.Parse(prm_dtRow("使用量"))

                ' Cost is quantity times price, rounded to 2 places; for example, 使用量 500 at 0.20
                ' gives 100.00. Planned menus use 単価 directly, without conversion.
                dec_Kingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pls_dblSesshu_Ryo * dec_Ryou_Tanka, 2)

                '外税の場合，消費税額を計算する
                If prm_dtRow("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                    ' サーバーより消費税率を取得
                    dec_Soufu_Tanka = pro_clsPrintFunc.fncGetTax(dec_Kingaku, clsEnum.e_hasu_mode.kirisute, 2, Integer.Parse(prm_dtRow("消費税率区分")))
                End If
            Else
                'レコードが個付けフラグの場合
                '献立内容は選択した食品構成を使用する
                '献立種別により，使用量の単価を選択する（ユーティリティ関数）
                dec_Kingaku = pro_clsPrintFunc.fncGetKozukeKin(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, prm_dtRow("献立日"), prm_dtRow("連番"), pri_srtCdtn.intKonKind, dec_Soufu_Tanka)
            End If

            ' For individually assigned rows, the cost comes from fncGetKozukeKin, with
            ' dec_Soufu_Tanka passed as its last argument. For ordinary rows, the extra amount is
            ' the external tax cut to 2 places, and it stays 0 for other tax classes.
            pri_decKingaku += dec_Kingaku + dec_Soufu_Tanka


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '---------------------------------------------------------------------------------------------------

    Private Sub subGetHirituInfo()

        Try
            Dim ixHirituList As Integer           '栄養価

            Dim srtHiritu_str As clsShard.srtEiyoka

            Dim dtEiyo As DataTable  '栄養価マスターの取得

            Dim pls_HirituList As String '栄養価リスト（WHEREに使用）

            Dim ixIndex As Integer

            ' Rebuilt on each call, so pri_srtHirituInfo and pri_HirituList start empty and are
            ' refilled in pri_intHirituNoList order.
            Erase pri_srtHirituInfo
            ReDim pri_srtHirituInfo(pri_intHirituCnt - 1)

            pri_HirituList.Clear()

            pls_HirituList = ""
            ixIndex = 0

            ' Builds the comma list for the IN clause, giving 1,3,4,7, and records each number in
            ' pri_HirituList for the lookup below.
            For Each HirituList_str As Integer In pri_intHirituNoList
                If ixIndex <> 0 Then
                    pls_HirituList = pls_HirituList & ","
                End If
                pls_HirituList = pls_HirituList & HirituList_str

                pri_HirituList.Add(HirituList_str)

                ixIndex = ixIndex + 1

            Next
            Dim strWhr As String = ""


            strWhr = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine
            strWhr = String.Format(strWhr, pls_HirituList)


            'マスター情報を取得
            dtEiyo = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", strWhr, "", "", "", 0)

            Using dtEiyo
                ' If no master rows match, a message is shown and PrintException is raised, which
                ' stops initialisation.
                If dtEiyo.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "栄養価", False)
                    Throw New PrintException
                End If
                Dim ix As Integer
                For ix = 0 To dtEiyo.Rows.Count - 1

                    ' Cleared for each row so no field carries over from the previous master row.
                    ' Each row is stored at its number's position in pri_HirituList, so database
                    ' row order does not matter. A number missing from the master leaves its slot
                    ' at default values.
                    srtHiritu_str = Nothing

                    'マスター情報を栄養価集計クラスのデータ（栄養価）内にセット
                    srtHiritu_str.no = dtEiyo.Rows(ix)("栄養価番号")
                    srtHiritu_str.name = dtEiyo.Rows(ix)("名称").ToString.Replace(" ", "")
                    srtHiritu_str.tani = dtEiyo.Rows(ix)("表示単位").ToString
                    srtHiritu_str.deci_keta = dtEiyo.Rows(ix)("小数桁")
                    srtHiritu_str.netu_no = dtEiyo.Rows(ix)("熱損耗番号")
                    srtHiritu_str.netu_ritu = dtEiyo.Rows(ix)("熱損耗率")

                    '設定順位を獲得
                    ixHirituList = pri_HirituList.IndexOf(srtHiritu_str.no)

                    '指定順位に集計用の栄養価情報を設定
                    pri_srtHirituInfo(ixHirituList) = srtHiritu_str
                Next
            End Using
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' strDate keeps the year-month for the header, while srtDate holds the first and last day used
    ''' by the queries.
    ''' </summary>
    Private Structure srtCdtn  '検索条件
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public strDate As String
        Public srtDate As CdtnSub_RangeDt
        Public intKonKind As clsEnum.e_kon_kind
        Public strKonKindNm As String
        Public intZanshoku As clsEnum.e_zanshoku
        Public intYoushiki As Integer
    End Structure

    ''' <summary>
    ''' Month accumulators for meal counts. Slot 0 of srtShokusu is the all-grades total, dec_tanka
    ''' holds summed daily unit prices per grade, and the two scalars hold summed date-level prices
    ''' for served and completed counts.
    ''' </summary>
    Private Structure srtShokuInfo
        Public srtShokusu() As srtShokusu  '学年別食数情報
        Public dec_tanka() As Decimal   '単価
        Public dec_jitu_tanka As Decimal
        Public dec_kan_tanka As Decimal
    End Structure

End Class
