' Builds a monthly spreadsheet report of how much of each food composition item is used on each
' menu day, with monthly totals, daily averages and ratios to a base value. subSetCondition stores
' the school, branch, month and food code range, and every hook below reads them. fncOvrInitBefore
' must run before the other hooks, because it fills the day and item counts and sizes the buffers
' they index. subOvrDataSet groups the menu food rows by date and saves one amount array per day
' through subSaveSesshuData. subOutputData then writes the day headers, one row per item and a
' converted-headcount footer.
Option Explicit On

Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum
Imports AdvanceSoftware.VBReport7
Imports System.Math

'ClassComment*********************************************************************
'関 数 名：clsPrintSesshuList_M       （クラス）
'機能説明：ＭＳＥＸＣＥＬのX日分の主な食品の使用量を出力するクラス
'作 成 日：2013/05/09
'**********************************************************************************
Public Class clsPrintSesshuList_M
    Inherits clsBasePrint


#Region "定数定義"
    ''' <summary>
    ''' Template positions: 5 is the day header row, 7 is the first item row, 32 item rows and 22
    ''' day columns fit before rows or columns must be copied, and the name, day and sum columns
    ''' start at 1, 2 and 24.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        row_max = 32
        day_max = 22
    End Enum
    Protected Enum c_list_col
        shnksi_nm = 1
        day_start = 2
        sum_start = 24
    End Enum
#End Region

#Region "構造体定義"
    ''' <summary>
    ''' Holds the report conditions. strDate is the month as yyyyMM, and srtDate is that month's
    ''' first and last day as yyyyMMdd.
    ''' </summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public strDate As String
        Public srtDate As CdtnSub_RangeDt
        Public intKonKind As e_kon_kind
        Public strKonKindNm As String
        Public intZanshoku As e_zanshoku
        Public srtShnKsiCd As CdtnSub_RangeNo
        Public intShnKsiGrpCd As Integer
    End Structure
#End Region

#Region "変数宣言"

    '以下フィールドメンバーに格納する
    '出力日数
    Private pri_intOutputDayCnt As Integer
    '出力行数
    Private pri_intOutputCnt As Integer
    '基準個付番号
    Private pri_intBaseKozukeNo As Integer
    '献立食品数
    Protected pro_intShnKsiAllCnt As Integer

    'パラメータフィールド
    Private pri_srtCdtn As srtCdtn
    '食品数
    Protected pro_intShnKsiCdList() As Integer
    '食品格納
    Protected pro_ListShnKsi As New Collections.Hashtable
    '献立日
    Private pri_ListKonDate As New ArrayList
    '指定期間分の主な食品の使用量"
    Private pri_ListSessyuRyou As New ArrayList
    '指定日付の主な食品の使用量合計
    Private pri_decListSesshuTotal() As Decimal
    '日別の主な食品の使用量合計
    Protected pro_decListSesshuTotalDay() As Decimal
    '出力する食品数
    Private pri_srtListShnKsi() As srtShnKsi

    '出力用フィールド
    'Mcell列の出力
    Protected pro_blnMonthSum As Boolean = True
    '換算人数列の出力
    Protected pro_blnKanzanNinSum As Boolean = True

#End Region

#Region "エクセル出力レイアウト"
    ''' <summary>
    ''' These are the layout numbers the methods read, and derived reports may change them. The
    ''' footer row is pro_intRowStartItem + pro_intRowMax, which is 39 with these values.
    ''' </summary>
    Protected pro_intRowStartHeaderM As Integer = 5
    Protected pro_intRowStartItem As Integer = 7
    Protected pro_intRowMax As Integer = 32
    Protected pro_intDayMax As Integer = 22

    Protected pro_intCol_shnksi_nm As Integer = 1
    Protected pro_intCol_day_start As Integer = 2
    Protected pro_intCol_sum_start As Integer = 24

#End Region

#Region "コンストラクタ"
    'ClassComment*********************************************************************
    '関 数 名：clsPrintSesshuList_M
    '機能説明：コンストラクタ
    '引　　数：フォーム
    '戻 り 値：なし
    '**********************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The form is handed straight to clsBasePrint, and no other state is set here.
        MyBase.New(prm_form)
    End Sub
#End Region

#Region "サブルーチン"

    '################################################################################
    '機能：クラス変数に値を詰めるサブルーチン
    '　　　第一引数：学校№
    '　　　第二引数：学校名
    '　　　第三引数：枝№
    '　　　第四引数：枝名
    '　　　第五引数：指定日
    '　　　第六引数：「予定」or「実績」フラグ
    '　　　第七引数：「予定」or「実績」
    '　　　第八引数：残食率で計算するか否かのフラグ
    '　　　第九引数：対象食品名S
    '　　　第十引数：対象食品名E
    '################################################################################
    Public Sub subSetCondition( _
                                ByVal prm_intSchoolNo As Integer, _
                                ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, _
                                ByVal prm_strEdaNm As String, _
                                ByVal prm_strDate As String, _
                                ByVal prm_intKonKind As e_kon_kind, _
                                ByVal prm_strKonKindNm As String, _
                                ByVal prm_intZanshoku As e_zanshoku, _
                                ByVal prm_intShnKsiCdS As Integer, _
                                ByVal prm_intShnKsiCdE As Integer, _
                                Optional ByVal prm_intShnKsiGrpCd As Integer = 0 _
                                )

        '学校№
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        '学校名
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        '枝№
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        '枝名
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        '指定年月
        pri_srtCdtn.strDate = prm_strDate
        '指定開始日S
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"
        '指定終了日E
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, e_date_type.text, "yyyyMMdd")
        '指定献立区分
        pri_srtCdtn.intKonKind = prm_intKonKind
        '指定献立区分名
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        '残食区分
        pri_srtCdtn.intZanshoku = prm_intZanshoku
        '指定食品コードS
        pri_srtCdtn.srtShnKsiCd.intS = prm_intShnKsiCdS
        '指定食品コードE
        pri_srtCdtn.srtShnKsiCd.intE = prm_intShnKsiCdE
        'オプション引数(食品群コード)
        pri_srtCdtn.intShnKsiGrpCd = prm_intShnKsiGrpCd

    End Sub

    '################################################################################
    '機能：各種情報を取得するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################

    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Steps run in a fixed order. subSetInitBuffer needs both pri_intOutputDayCnt and
        ' pri_intOutputCnt, so it runs last.
        Try

            ' Sets where item rows begin, so pro_intRowCnt starts at row 7 for the first food
            ' name.
            subSetRowStart(pro_intRowStartItem)

            '出力日数の取得
            pri_intOutputDayCnt = fncOvrGetKonCnt()
            '食品情報の取得
            pro_intShnKsiAllCnt = fncOvrGetShnKsiInfo()
            '食品項目の取得
            pri_intOutputCnt = pro_clsPrintFunc.funGetShnKsiCdCount(pri_srtCdtn.intShnKsiGrpCd, _
                                                               pri_srtCdtn.srtShnKsiCd.intS, _
                                                               pri_srtCdtn.srtShnKsiCd.intE
                                                               )
            '初期設定
            subSetInitBuffer()

            ' Every failure is thrown, so True is the only value this hook returns.
            Return True
        Catch ex As ThrowException
            ' Adds this method to the route of a ThrowException that was already wrapped, then
            ' rethrows it unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Wraps any other exception once, recording this class and method, so callers only
            ' handle ThrowException.
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '################################################################################
    '機能：各種情報を取得するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overridable Function fncOvrGetKonCnt() As Integer
        Try
            ' The count covers the whole month range for one school, branch and menu kind. It sets
            ' how many day columns are copied, sizes the per-day totals and is the divisor for
            ' every daily average.
            Return pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.intKonKind)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '################################################################################
    '機能：各種情報を取得するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overridable Function fncOvrGetShnKsiInfo() As Integer
        Try
            ' Fills pro_ListShnKsi, pro_intShnKsiCdList and pri_intBaseKozukeNo for later use. The
            ' returned count bounds the loop over pro_intShnKsiCdList in subSaveSesshuData. The -1
            ' and 9999 are the same defaults that subSetTargetShnKsi uses.
            Return pro_clsPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.intShnKsiGrpCd, _
                                                     pri_srtCdtn.srtSchool.intNo, _
                                                     pro_ListShnKsi, _
                                                     pro_intShnKsiCdList, _
                                                     pri_intBaseKozukeNo, _
                                                     -1, _
                                                     9999, _
                                                     -1
                                                    )
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '################################################################################
    '機能：各種情報を取得するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try

            Dim enmDataKind As e_data_kind
            Dim strTblKondate As String = ""
            Dim strTblShn As String = ""

            'sql文を設定
            'sql文（where句）を作成
            If pri_srtCdtn.intKonKind = e_kon_kind.jisseki Then

                ' Only jisseki selects the actual-result table and data kind. Every other menu
                ' kind falls to the planned table.
                enmDataKind = e_data_kind.p_Print2_jsk
                strTblShn = "T_献立実績食品"

            Else

                enmDataKind = e_data_kind.p_Print2_yti
                strTblShn = "T_献立予定食品"

            End If

            ' The table name is passed so that the shared WHERE text and the extra condition below
            ' name the same food table.
            strTblKondate = pro_clsPrintFunc.fncGetSqlWhere(strTblShn, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, _
                                                             pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            ' At SQL level this keeps rows with 個付フラグ 0 and flagged rows whose 個付番号 is not 0.
            ' subOvrDataSet then narrows flagged rows to pri_intBaseKozukeNo.
            strTblKondate = strTblKondate & "" _
                          & "AND (" & strTblShn & ".個付フラグ = 0 " _
                          & "OR (" & strTblShn & ".個付フラグ = 1 " _
                                   & "AND " & strTblShn & ".個付番号 <> 0))" & Environment.NewLine

            Return pro_clsDb.fncGetTblData(enmDataKind, "", strTblKondate, "", "", "")

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '################################################################################
    '機能：ヘッダー項目の出力するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer

            'タイトルを設定
            intRow = 1
            ' The title goes at column 8 of row 1, and every other header item is written to row
            ' 3.
            subHeadItemSetTitle(8, intRow, "")

            'ヘッダー項目へデータ設定
            intRow = 3
            ' The month is formatted from strDate, which holds only year and month.
            subHeadItemSetItem(1, intRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)
            subHeadItemSetItem(3, intRow, pri_srtCdtn.strKonKindNm, False)
            subHeadItemSetItem(6, intRow, pri_srtCdtn.srtEda.strNm, False)
            '残食
            If pri_srtCdtn.intZanshoku = e_zanshoku.yes Then
                ' The leftover label appears only when amounts are reduced by 残食率, so the sheet
                ' shows which basis was used.
                subHeadItemSetItem(10, intRow, pro_conZanshoku, False)
            End If
            subHeadItemSetItem(24, intRow, pri_srtCdtn.srtSchool.strNm, False)
            subHeadItemSetPrintDate(27, intRow)

            Call subHeadItemSetOuin(21, 1, 10, 0)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '################################################################################
    '機能：基底クラスのページフォーマットをカスタマイズするサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overrides Sub subOvrPageFormat()
        Try
            '日数が規定値を超える場合は列をコピーする
            If pri_intOutputDayCnt > pro_intDayMax Then

                ' Each day beyond pro_intDayMax inserts one more copied column. For example, 25
                ' days against 22 gives three copies, which subOutputData matches by moving the
                ' sum column right by 3.
                For intCol As Integer = (pro_intDayMax + 1) To pri_intOutputDayCnt
                    'データとフォーマット（罫線など）をコピー
                    subColumnInsertCopied(12, 13)
                Next

            End If

            '行数が規定値を超える場合は行をコピーする
            If pri_intOutputCnt > pro_intRowMax Then

                ' Each item beyond pro_intRowMax copies one row just under the row start. For
                ' example, 35 items gives three copies, and the footer then follows the last item
                ' row.
                For intRow As Integer = (pro_intRowMax + 1) To pri_intOutputCnt
                    'データとフォーマット（罫線など）をコピー
                    subRowInsertCopied(1 + Me.fncGetRowStart, 2 + Me.fncGetRowStart)
                Next
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '################################################################################
    '機能：データテーブルを取得し、シートにデータを設定するサブルーチン
    '引数：なし
    '戻値：なし
    '################################################################################
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim srtShnKsiCd As srtShnKey
            ' The previous row's menu date. An empty value means no day has begun, so the first
            ' row does not trigger a save.
            Dim strKonDatePre As String = ""
            Dim dstrow As DataRow

            '全件分データを処理する
            For intRow As Integer = 0 To prm_dt.Rows.Count - 1

                'ワークテーブル内のデータを取得
                dstrow = prm_dt.Rows(intRow)

                Dim strKonDate As String
                ' Rows for one date must arrive together. A date whose rows were split would be
                ' saved as two separate days.
                strKonDate = dstrow.Item("献立日").ToString
                'キーブレークが発生するか判断
                If strKonDate <> strKonDatePre Then

                    'ブレークが発生した場合
                    If strKonDatePre <> "" Then
                        '主な食品使用量格納処理
                        Call subSaveSesshuData(Int32.Parse(strKonDatePre.Substring(6, 2)))
                    End If

                    '献立比率クリア
                    Call pro_clsPrintFunc.subClearShnKsiValue(pro_ListShnKsi)

                    'ブレークキーを更新
                    strKonDatePre = strKonDate
                End If

                '抽出条件追加後
                If dstrow.Item("個付フラグ") = False Or _
                   dstrow.Item("個付フラグ") = True And _
                       Int32.Parse(CStr(dstrow.Item("個付番号"))) = pri_intBaseKozukeNo Then

                    '食品キーを作成
                    srtShnKsiCd = fncCreateShnKey(dstrow)

                    'データ取得
                    Dim decShnRyou As Decimal = Decimal.Parse(CStr(dstrow.Item("一人分量g")))
                    ' When leftovers are on, the per-person grams are replaced by fncGetZanshoku's
                    ' result for that amount and the row's 残食率 before they are added up.
                    If pri_srtCdtn.intZanshoku = e_zanshoku.yes Then
                        decShnRyou = Decimal.Parse(CStr(pro_clsPrintFunc.fncGetZanshoku(Double.Parse(CStr(decShnRyou)), Decimal.Parse(CStr(dstrow.Item("残食率"))))))
                    End If
                    Dim intShnKsi As Integer = Int32.Parse(CStr(dstrow.Item("食品構成コード")))
                    Dim decModRitu As Decimal = Decimal.Parse(CStr(dstrow.Item("戻し率")))
                    Dim intFkugouFlg As Integer = Int32.Parse(CStr(dstrow.Item("複合食品存在フラグ")))
                    '献立比率格納処理
                    Call pro_clsPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, srtShnKsiCd, decShnRyou, intShnKsi, decModRitu, intFkugouFlg)


                End If

                'プログレスバーカウントUP
                If fncPrgrsBarCountUp() = False Then Exit Sub

            Next

            '最終ブレーク時の処理
            If strKonDatePre <> "" Then
                '主な食品使用量格納処理
                Call subSaveSesshuData(Int32.Parse(strKonDatePre.Substring(6, 2)))
            End If

            'EXCELに書き込み
            subOutputData()


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    '################################################################################
    '機能：献立日を対象とした献立比率の集計
    '　　　第一引数：対象献立日
    '戻値：なし
    '################################################################################
    Protected Sub subSaveSesshuData(ByVal prm_intKonDay As Integer)
        ' If a code is missing from the hashtable, the lookup returns Nothing. That converts to a
        ' structure with default values, so the code counts as a zero amount.
        Dim srtShnKsi As New srtShnKsi

        Try

            '主な食品使用量格納
            Dim decRyou() As Decimal
            ' One slot per output item. The number of codes inside the range must not be larger
            ' than pri_intOutputCnt, because intCnt indexes this array and both per-item buffers.
            ReDim decRyou(Me.pri_intOutputCnt - 1)
            Dim intCnt As Integer = 0

            '全献立対象食品数分の処理
            For intShnKsi As Integer = 0 To (Me.pro_intShnKsiAllCnt - 1)


                ' Codes are taken in pro_intShnKsiCdList order. A code's slot is its position
                ' among the in-range codes, so row order on the sheet follows that list.
                Dim intTargetShnKsiCd As Integer = Me.pro_intShnKsiCdList(intShnKsi)
                '対象食品コードの場合
                If intTargetShnKsiCd >= Me.pri_srtCdtn.srtShnKsiCd.intS And intTargetShnKsiCd <= Me.pri_srtCdtn.srtShnKsiCd.intE Then

                    '作業用変数に献立比率を格納
                    srtShnKsi = CType(Me.pro_ListShnKsi(intTargetShnKsiCd), srtShnKsi)

                    'データがない場合は食品名を取得する
                    If Me.pri_ListSessyuRyou.Count = 0 Then
                        'カウントを基に出力対象食品名を格納
                        Me.pri_srtListShnKsi(intCnt) = srtShnKsi
                    End If

                    '献立ごとに対象の食品使用量を設定する
                    decRyou(intCnt) = srtShnKsi.decTotal

                    '使用量の合計を加算する
                    Me.pri_decListSesshuTotal(intCnt) += srtShnKsi.decTotal

                    ' Advances only for in-range codes, so the slots stay packed with no gaps.
                    intCnt = intCnt + 1

                End If

            Next
            'List項目に追加
            Me.pri_ListSessyuRyou.Add(decRyou)
            ' The day number is appended in step with the amount array, keeping both lists
            ' index-aligned for the header, data and footer writers.
            Me.pri_ListKonDate.Add(prm_intKonDay)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '################################################################################
    '機能：ＥＸＣＥＬに出力する処理
    '　　　第一引数：なし
    '戻値：なし
    '################################################################################
    Protected Sub subOutputData()

        Try
            Call subOvrSetListHeader()
            ' Locates the monthly sum column. For example, 25 days gives 24 + 3 = 27. When
            ' pro_blnMonthSum is False it moves back one, so the average lands where the sum would
            ' have been.
            Dim intColSumM As Integer = pro_intCol_sum_start
            If pri_intOutputDayCnt > pro_intDayMax Then
                intColSumM = intColSumM + (pri_intOutputDayCnt - pro_intDayMax)
            End If
            If pro_blnMonthSum = False Then
                intColSumM = intColSumM - 1
            End If
            Call subSetListData(intColSumM)
            Call subSetListFooter(intColSumM)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the days that were saved, one column each from column 2. A counted day with no
    ''' rows gets no header.
    ''' </summary>
    Protected Overridable Sub subOvrSetListHeader()
        Try
            Dim intCol As Integer
            Dim intRow As Integer
            Dim strDate As String
            Dim datDate As Date
            intCol = pro_intCol_day_start
            For Each intKonDate As Integer In pri_ListKonDate
                intRow = pro_intRowStartHeaderM
                'DAY
                subDataItemSet(intCol, intRow, intKonDate)
                intRow = pro_intRowStartHeaderM + 1
                '(曜)
                strDate = pri_srtCdtn.strDate & intKonDate.ToString("00")
                ' Rebuilds the full date from the yyyyMM month and the two-digit day so that the
                ' weekday can be looked up.
                datDate = DateTime.ParseExact(strDate, "yyyyMMdd", Nothing)
                subDataItemSet(intCol, intRow, "(" & pro_clsDate.fncGetYoubiName(datDate, e_week_fmt.str1) & ")", False)
                intCol = intCol + 1
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '################################################################################
    '機能：ＥＸＣＥＬにデータを設定する
    '　　　第一引数：合計列
    '戻値：なし
    '################################################################################
    Private Sub subSetListData(ByVal prm_intColSumM As Integer)

        Try
            Dim intCol As Integer
            Dim decRyou As Decimal
            Dim srtShnKsi As srtShnKsi
            Dim decRyouSw As Decimal
            Dim decRitu As Decimal

            ' pro_intRowCnt is the sheet row and advances once per item, while intRow indexes the
            ' per-item arrays.
            For intRow As Integer = 0 To pri_intOutputCnt - 1

                ' Name and base value come from the structures captured on the first saved day.
                srtShnKsi = pri_srtListShnKsi(intRow)
                intCol = pro_intCol_shnksi_nm

                '食品名の設定
                subDataItemSet(intCol, pro_intRowCnt, srtShnKsi.strNm, False)

                '「日」の分だけ出力
                intCol = pro_intCol_day_start

                For intDayCnt As Integer = 0 To pri_ListSessyuRyou.Count - 1
                    ' Reads every saved day in pri_ListSessyuRyou, matching the date headers
                    ' written from pri_ListKonDate; a counted day with no rows has no entry.
                    Dim oData() As Decimal = DirectCast(pri_ListSessyuRyou(intDayCnt), Decimal())
                    decRyou = oData(intRow)
                    '主な食品の使用量を設定する
                    subDataItemSet(intCol, pro_intRowCnt, CType(decRyou, Double))

                    '使用量の合計を日限定に設定
                    Me.pro_decListSesshuTotalDay(intDayCnt) += decRyou

                    intCol = intCol + 1
                Next

                'M列を出力
                intCol = prm_intColSumM
                decRyouSw = Me.pri_decListSesshuTotal(intRow)

                'フィールドデータを設定
                If pro_blnMonthSum = True Then
                    subDataItemSet(intCol, pro_intRowCnt, CType(decRyouSw, Double))
                End If

                '日平均値
                intCol = prm_intColSumM + 1
                ' Divides by the counted days, not the saved days, so days with no rows lower the
                ' average. A zero day count makes this division throw, and the Catch below wraps
                ' it.
                decRitu = decRyouSw / Me.pri_intOutputDayCnt
                decRitu = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decRitu, 2)
                subDataItemSet(intCol, pro_intRowCnt, CType(decRitu, Double))
                ' The rounded average is kept so that the ratio below uses the figure shown on the
                ' sheet.
                decRyouSw = decRitu

                '基準値
                intCol = prm_intColSumM + 2
                subDataItemSet(intCol, pro_intRowCnt, CType(srtShnKsi.decBase, Double))

                '対基準割合
                intCol = prm_intColSumM + 3
                ' Setting Nothing makes a Decimal 0, so a base value of 0 or less writes 0 instead
                ' of dividing.
                decRitu = Nothing
                If srtShnKsi.decBase > 0 Then
                    ' For example, an average of 15.53 against a base of 20 gives 77.65 before
                    ' fncHasuShori is applied with 1.
                    decRitu = decRyouSw / srtShnKsi.decBase * 100
                End If
                decRitu = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decRitu, 1)
                subDataItemSet(intCol, pro_intRowCnt, CType(decRitu, Double))

                '出力行を加算
                pro_intRowCnt = pro_intRowCnt + 1

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '################################################################################
    '機能：ＥＸＣＥＬにデータを設定する
    '　　　第一引数：合計列
    '戻値：なし
    '################################################################################
    Protected Overridable Sub subSetListFooter(ByVal prm_intColSumM As Integer)
        Try
            Dim intRow As Integer
            Dim decKanzan As Decimal
            Dim decKanzanH As Decimal
            '換算人数列の出力
            If pro_blnKanzanNinSum = False Then
                ' With the flag off, no footer is written and the item rows end the sheet.
                Exit Sub
            End If
            Dim intCol As Integer
            ' The footer sits on the first row after the template's item area, row 39 with the
            ' default layout, unless the items ran past it. For example, 35 items end at row 42,
            ' and the footer goes there.
            If pro_intRowCnt < pro_intRowStartItem + pro_intRowMax Then
                intRow = pro_intRowStartItem + pro_intRowMax
            Else
                intRow = pro_intRowCnt
            End If
            intCol = 1
            subCellAlignHzn(intCol, intRow, intCol, intRow, e_alm_hzn.center)
            subDataItemSet(intCol, intRow, "換　算　人", False)
            intCol = 2
            decKanzanH = 0
            For Each intKonDay As Integer In pri_ListKonDate
                Dim strHizuke As String = pri_srtCdtn.strDate & intKonDay.ToString("00")
                ' Only the first returned element's kan_nin is used for each saved day.
                Dim srsShs() As srtShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, strHizuke, pri_srtCdtn.intKonKind)
                decKanzan = srsShs(0).kan_nin
                subDataItemSet(intCol, intRow, CType(decKanzan, Double))
                decKanzanH = decKanzanH + decKanzan
                intCol = intCol + 1
            Next
            intCol = prm_intColSumM
            ' The headcount total goes in the monthly sum column, and its average goes one column
            ' right, matching the item rows.
            subDataItemSet(intCol, intRow, CType(decKanzanH, Double))
            'M列
            intCol = prm_intColSumM + 1
            ' The average uses the counted days, like the item averages, so both divide by the
            ' same number.
            decKanzan = decKanzanH / Me.pri_intOutputDayCnt
            decKanzan = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decKanzan, 2)
            subDataItemSet(intCol, intRow, CType(decKanzan, Double))

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

#Region "ゲッター"

    Protected Function fncGetCdtnSchool() As CdtnSub_No
        ' The getters give derived reports read access to the stored conditions without exposing
        ' the whole structure.
        Return Me.pri_srtCdtn.srtSchool
    End Function

    Protected Function fncGetCdtnEda() As CdtnSub_No
        Return Me.pri_srtCdtn.srtEda
    End Function

    Protected Function fncGetCdtnDate() As String
        Return Me.pri_srtCdtn.strDate
    End Function

    Protected Function fncGetCdtnShnKsiGrpCd() As Integer
        Return Me.pri_srtCdtn.intShnKsiGrpCd
    End Function

#End Region

#Region "セッター"

    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As e_zanshoku)
        ' Derived reports can change the leftover setting after subSetCondition. It must change
        ' before subOvrDataSet runs for it to take effect.
        Me.pri_srtCdtn.intZanshoku = prm_intZanshoku
    End Sub

    Protected Sub subSetCdtnDate(ByVal prm_strDate As String)
        Me.pri_srtCdtn.strDate = prm_strDate
    End Sub

    '################################################################################
    '機能：検索食品範囲を変更する
    '引数：食品範囲開始コード
    '引数：食品範囲終了コード
    '戻値：なし
    '################################################################################

    Protected Sub subSetTargetShnKsi(Optional ByVal prm_intS As Integer = -1, _
                                     Optional ByVal prm_intE As Integer = 9999)
        ' The defaults -1 and 9999 are the same range passed in fncOvrGetShnKsiInfo. The range
        ' filters codes in subSaveSesshuData, so the number of codes inside it must fit
        ' pri_intOutputCnt.
        Me.pri_srtCdtn.srtShnKsiCd.intS = prm_intS
        Me.pri_srtCdtn.srtShnKsiCd.intE = prm_intE
    End Sub

    Protected Sub subSetOutputDayCnt(ByVal prm_intOutputDayCnt As e_zanshoku)
        ' A changed day count moves the column copies, the sum column position, the per-day buffer
        ' size and the average divisor together.
        Me.pri_intOutputDayCnt = prm_intOutputDayCnt
    End Sub

    Protected Function fncGetOutputDayCnt() As Integer
        Return Me.pri_intOutputDayCnt
    End Function

    ''' <summary>
    ''' Call this before subSetInitBuffer, because that method sizes the item arrays from this
    ''' count.
    ''' </summary>
    Protected Sub subSetOutputCnt(ByVal prm_intOutputCnt As Integer)
        Me.pri_intOutputCnt = prm_intOutputCnt
    End Sub

    Protected Function fncGetListKonDate() As ArrayList
        ' Returns the live list of saved day numbers, in the same order as the amount arrays.
        Return Me.pri_ListKonDate
    End Function

    ''' <summary>
    ''' A count of 0 makes a ReDim upper bound of -1, which gives empty arrays and not an error.
    ''' </summary>
    Protected Sub subSetInitBuffer()
        '表示項目の初期化
        ReDim pri_srtListShnKsi(pri_intOutputCnt - 1)
        '日付指定の主な食品使用量の初期化
        ReDim pri_decListSesshuTotal(pri_intOutputCnt - 1)
        '日別の主な食品使用量の計算
        ReDim pro_decListSesshuTotalDay(pri_intOutputDayCnt - 1)
    End Sub

#End Region

End Class
