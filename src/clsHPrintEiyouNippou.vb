' Prints a daily nutrition report with one sheet per menu date, built from food rows selected by
' facility, date range, job type, selection and menu kind. subSetCondition stores these choices in
' pri_srtCdtn, and the query, header, detail and footer steps all read them from there.
' subOvrDataSet groups consecutive rows by date, time category and dish into pri_ListPrintInfo and
' counts the sheet rows they will need. At each date change, subPageFormat sizes the sheet and
' subOutputData writes the date, the detail lines with a subtotal after each time category, and
' the totals footer; then a new page is started. Subtotals feed both the footer totals and the
' ratio helper, whose sums are cleared after each footer.
Option Strict On
Public Class clsHPrintEiyouNippou
    Inherits clsBasePrint

    '****************************************
    '*  共通に使用するExcelファイル入出力
    '****************************************
#Region "定数定義"
    'マッピングは元黒帳の栄養日報を参照
    'ヘッダ項目の位置等はすべて0ベース
    'ヘッダ項目
    Private Enum c_header_col
        ''' <summary>
        ''' title and shokushu share column 5, and shisetsu and konday share column 1. The header
        ''' still works because title is written on row 1 and shokushu on row 3.
        ''' </summary>
        title = 5
        shisetsu = 1
        konday = 1
        shurui = 3
        shokushu = 5
        sel = 9
        print_date = 18         '出力日
        ouin = 14
        ''' <summary>
        ''' Passed to subHeadItemSetOuin as the column offset, next to the ouin column 14 on header
        ''' row 1.
        ''' </summary>
        ouin_offx = 1           '応員数をグラフにする場合の列オフセット
    End Enum

    'フッタ項目
    Private Enum c_footer_col
        ''' <summary>
        ''' Columns on the footer's ratio row, five rows below the footer start, that receive
        ''' fncGetRatio(1) through fncGetRatio(5) in this order.
        ''' </summary>
        kokumotsu = 5   '穀物エネルギー                        
        tansuikabutsu = 8   '炭水化物エネルギー                 
        shishitsu = 11  '脂質エネルギー                        
        tanpaku_d = 14  '蛋白質エネルギー(日本人食事摂取基準)   
        shishitsu_d = 17 '脂質エネルギー(日本人食事摂取)        
    End Enum

    'リスト固有
    Private Enum c_list
        ''' <summary>
        ''' row_start_item (8) is set as the row start in fncOvrInitBefore. row_max (55) is the
        ''' detail row count above which subPageFormat inserts rows. row_start_footer (63) is the
        ''' lowest row the footer may start on. col_max (18) is the right edge of every border
        ''' drawn.
        ''' </summary>
        row_start_header = 1         'ヘッダー項目の開始行
        row_start_header_m = 5         'ヘッダー項目の開始行
        row_start_item = 8         '明細行の開始行
        row_start_footer = 63        'フッターの開始行
        row_max = 55          '1シートあたりの行数
        col_max = 18          '列の最大    
    End Enum

    '料理時間区分以外の列位置    
    Private Enum c_list_col
        ''' <summary>
        ''' Nutrient number i is written to column eiyo_start + i * 1, so the first nutrient goes in
        ''' column 3, right after the name in column 1 and the grams in column 2.
        ''' </summary>
        ryo_nm = 1       '料理名列
        hitorig = 2      '一人当量(g)列
        eiyo_start = 3   '栄養素の開始列
        eiyo_interval = 1   '栄養素の間隔
    End Enum
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Builds the WHERE clause for the data query and is also handed to the ratio helper in the
    ''' constructor.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Accumulates nutrient sums per time category through subSumEiyo, returns the footer ratios,
    ''' and is cleared after each date's footer.
    ''' </summary>
    Private pri_clsPrintFuncEiyoHiritu As clsPrintFuncEiyoHiritu       '領域限定

    '領域限定
    Private Structure srtCdtn
        ''' <summary>
        ''' Filled only by subSetCondition. The numbers drive the query, the nutrient lookups and
        ''' the reference values, and the names are only printed in the header.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No            '施設番号ー施設名
        Dim srtDate As CdtnSub_RangeDt          '開始日～終了日
        Dim srtShokushu As CdtnSub_No            '職種番号ー職種名
        Dim srtEda As CdtnSub_No
        ''' <summary>
        ''' Chooses the data kind and the table name in fncOvrGetDataTable, adds the lot filter when
        ''' it is the planned kind, and is passed on to the nutrient and ratio calculations.
        ''' </summary>
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
        Dim blnAlrMark As Boolean              'アレルギー品目マークをつけるかどうか
    End Structure
    Private pri_srtCdtn As srtCdtn


    '******************'
    '各行の印字用データ'  
    '******************'
    '時間区分、料理、食品の拡張
    '印字種類の区分
    Private Enum c_data_kbn
        tmk = 1     '時間区分
        ryo = 2     '料理
        shn = 3     '食品
    End Enum

    '各行毎の印字用情報
    '共通(料理、食品の印字に使用)
    Private Structure srtPrintFooterInfo
        ''' <summary>
        ''' Running totals for one date: each time-category subtotal adds its grams and nutrient
        ''' values here, and subSetFooter prints them.
        ''' </summary>
        Dim dblHitoriBunG As Double
        Dim dblEiyoSum() As Double
    End Structure
    Private Structure srtPrintInfo
        ''' <summary>
        ''' Only the fields each kind needs are filled. A time-category entry gets intTimeKbn. A
        ''' dish entry gets intTimeKbn and intRyoNo. A food entry gets grams, shnKey, the heat-loss
        ''' flag and the allergy flag.
        ''' </summary>
        Dim intKbn As c_data_kbn        '区分
        Dim strKonNm As String          '献立名     
        Dim blnAlrFlg As Boolean        'アレルギーフラグ
        Dim dblHitoriBunG As Double       '一人当量
        Dim shnKey As srtShnKey         '食品のコード等
        Dim blnNetsuFlg As Boolean      '熱損耗フラグ
        Dim intTimeKbn As Integer       '時間区分
        Dim intRyoNo As Integer         '料理番号
    End Structure
    ''' <summary>
    ''' Holds the entries of the date being collected, in print order. It is cleared on each date
    ''' change after the previous date has been printed.
    ''' </summary>
    Private pri_ListPrintInfo As New ArrayList
#End Region

#Region "関数・サブルーチン"

    '*********************
    '*　コンストラクタ　*
    '*********************
    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        'クラスの生成
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pri_clsPrintFuncEiyoHiritu = New clsPrintFuncEiyoHiritu(Me.pro_clsHPrintFunc)

    End Sub

    '*************************
    '*　印刷する条件を取得　　*
    '*************************
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer _
                               , ByVal prm_strShisetsuNm As String _
                               , ByVal prm_strDateS As String _
                               , ByVal prm_strDateE As String _
                               , ByVal prm_intShokushuNo As Integer _
                               , ByVal prm_strShokushuNm As String _
                               , ByVal prm_intSelNo As Integer _
                               , ByVal prm_strSelNm As String _
                               , ByVal prm_intKonKind As clsEnum.e_kon_kind _
                               , ByVal prm_strKonKindNm As String _
                               , ByVal prm_blnAlrMark As Boolean _
                               )

        ' Only stores the values. Nothing is printed until the data, header and output overrides
        ' read pri_srtCdtn.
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
        pri_srtCdtn.blnAlrMark = prm_blnAlrMark

    End Sub

    '********************
    '*　印刷元初期処理　*
    '********************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'ドキュメントとシートの初期処理
            'デフォルトの開始行位置を設定 
            Call subSetRowStart(c_list.row_start_item)
            ' The row start set just above to row_start_item (8) is the base that subPageFormat
            ' and the closing-border check in subOutputListShoukeiData read back through
            ' fncGetRowStart. The ratio helper is initialised with False.
            Call pri_clsPrintFuncEiyoHiritu.subSetInit(False)

            Return True

        Catch ex As ThrowException
            ' A ThrowException gets this type and method appended to its route and is rethrown.
            ' Any other exception is wrapped in a new ThrowException carrying the same location.
            ' Every method here repeats this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


    '初期処理などで印刷用データを取り出す場合にコールされる。
    '*************************************************
    '*　印刷データのテーブルを取り出す（仮想関数をオーバーライド）　*
    '*************************************************
    '19990119 食品のデータ取得仕様変更
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Dim intDtKbn As clsEnum.e_data_kind
            Dim strDtTbl_kon_x_shn As String
            Dim strSQL_kon_x_shn As String

            ' Only the jisseki kind reads p_Print2_jsk; every other kind, including yotei, reads
            ' p_Print2_yti.
            intDtKbn = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki _
                         , clsEnum.e_data_kind.p_Print2_jsk _
                         , clsEnum.e_data_kind.p_Print2_yti), clsEnum.e_data_kind)


            '今後、他の区分にも適用する可能性があるのでテーブル名を変数にしている
            strDtTbl_kon_x_shn = "T_献立" + pro_strKonKind(pri_srtCdtn.intKonKind) + "食品"
            ' The table name is "T_献立" plus the text pro_strKonKind returns for the kind plus
            ' "食品". The WHERE clause is built from the facility number, start and end dates, job
            ' type number and selection number.
            strSQL_kon_x_shn = pro_clsHPrintFunc.fncGetSqlWhere(strDtTbl_kon_x_shn _
                                               , pri_srtCdtn.srtShisetsu.intNo _
                                               , pri_srtCdtn.srtDate.strS _
                                               , pri_srtCdtn.srtDate.strE _
                                               , pri_srtCdtn.srtShokushu.intNo _
                                               , pri_srtCdtn.srtEda.intNo _
                                               )
            ' For the planned kind only, rows are limited to lot number 0, qualified with the
            ' table name. The finished clause is passed to fncGetTblData with an empty second
            ' argument.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                '2014/08/05 応員数は別テーブルから 
                strSQL_kon_x_shn = strSQL_kon_x_shn + " AND (" + strDtTbl_kon_x_shn + _
                                    ".ロット番号 = 0)" + Environment.NewLine

            End If

            'データ取得
            Return pro_clsDb.fncGetTblData(intDtKbn _
                                            , "" _
                                          , strSQL_kon_x_shn _
                                         )


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    '*******************************
    '*　印刷元ヘッダー項目セット　*
    '*******************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 0
            Dim intCol As Integer = 0
            '印刷条件の出力
            intCol = 0
            ' Row 1 holds the title and staff count. Row 2 holds the facility. Row 3 holds the
            ' print date, menu kind, job type and selection. Rows 4 and 6 are skipped so that
            ' nutrient names land on row 5 and units on row 7, from column 3 one column apart.
            intRow = 1

            'タイトル:栄養日報
            subHeadItemSetTitle(c_header_col.title, intRow, "")

            '応員数合計:じゃまになる場合は削除
            subHeadItemSetOuin(c_header_col.ouin, intRow, c_header_col.ouin_offx)

            '２行目
            intRow = intRow + 1
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pri_srtCdtn.srtShisetsu.strNm)
            intRow = intRow + 1
            '　 出力日: 20160329 変更　印刷元に委譲
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)
            ' Column 1 of this row is left empty here; subOutputData later writes the menu date
            ' there.
            subHeadItemSetItem(c_header_col.shurui, intRow, pri_srtCdtn.strKonKindNm)
            subHeadItemSetItem(c_header_col.shokushu, intRow, pri_srtCdtn.srtShokushu.strNm)
            subHeadItemSetItem(c_header_col.sel, intRow, pri_srtCdtn.srtEda.strNm)

            intRow = intRow + 2
            subHeadItemSetEiyoNm(intRow, c_list_col.eiyo_start _
                                 , c_list_col.eiyo_interval)
            intRow = intRow + 2
            subHeadItemSetEiyoTani(intRow, c_list_col.eiyo_start _
                                   , c_list_col.eiyo_interval)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '************************************
    '*　印刷元データをセット　*
    '************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Each row is one food. Group changes are detected only against the previous row, so rows
        ' must arrive ordered by date, time category and dish, or a group will print more than
        ' once. The last date is formatted and printed after the loop.
        Try
            Dim strDateB As String = "" '前の行の日付
            Dim intTimeKbnB As Integer = -1
            Dim intRyoNoB As Integer = -1
            ' Estimated rows for the current date. A time category counts 2 because it prints a
            ' heading row and, later, a subtotal row. Each dish and each food counts 1.
            Dim lngDetailCount As Long = 0  '印字行数のカウント(料理、時間区分含む)
            Dim srtPrintInfo As New srtPrintInfo       '印字データ

            '1レコード分の処理(1レコードは一食品)
            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(ii)
                Dim strDate As String
                Dim intTimeKbn As Integer   '時間区分
                Dim intRyoNo As Integer     '料理番号            

                strDate = dr("献立日").ToString

                ' The time category and dish number are read through CStr and Integer.Parse, so a
                ' non-numeric value throws and reaches the caller wrapped in a ThrowException.
                intTimeKbn = Integer.Parse(CStr(dr("時間区分")))
                intRyoNo = Integer.Parse(CStr(dr("料理番号")))

                'リストデータ印字            
                If strDate <> strDateB Or intTimeKbn <> intTimeKbnB Or intRyoNo <> intRyoNoB Then

                    ' On a new date, the collected list of the previous date is formatted and
                    ' printed before being cleared. The first row skips the printing because
                    ' strDateB is still "".
                    If strDate <> strDateB Then
                        If strDateB <> "" Then  '初回は印字無し
                            '改ページ時の処理
                            Call subPageFormat(lngDetailCount)

                            '印字処理
                            Call subOutputData(strDateB)

                            ' The new sheet starts after the previous date's output, so each date
                            ' gets its own page.
                            Call subNewPage("Sheet1")
                        End If
                        ' Resetting to -1 forces a time-category heading and a dish heading for
                        ' the first row of the new date, even if its numbers match the last row of
                        ' the previous date.
                        intTimeKbnB = -1
                        intRyoNoB = -1
                        lngDetailCount = 0

                        '印字データのクリア
                        pri_ListPrintInfo.Clear()
                    End If

                    If strDate <> strDateB Or intTimeKbn <> intTimeKbnB Then

                        ' A time-category heading is added when the date or the time category
                        ' changes, but not when only the dish changes.
                        srtPrintInfo = fncCreatePrintInfo(dr.Item("時間区分名正式").ToString _
                                                     , c_data_kbn.tmk)
                        'キーに使う番号の付加
                        srtPrintInfo.intTimeKbn = intTimeKbn
                        'ヘッダ項目を印字配列にセット
                        pri_ListPrintInfo.Add(srtPrintInfo)

                        '時間区分(印字計算約２行分と仮定)
                        lngDetailCount = lngDetailCount + 2
                    End If

                    '料理名がかわったら
                    srtPrintInfo = fncCreatePrintInfo(dr.Item("料理名").ToString _
                                                 , c_data_kbn.ryo)
                    'キーに使う番号の付加
                    srtPrintInfo.intTimeKbn = intTimeKbn
                    ' Dish entries keep both keys so that subOutputListData can fetch dish-level
                    ' nutrients through fncGetEiyo.
                    srtPrintInfo.intRyoNo = intRyoNo

                    pri_ListPrintInfo.Add(srtPrintInfo)
                    ' Example: one date, time category 1, dish 1 with foods A and B, then dish 2
                    ' with food C. The list becomes heading, dish, A, B, dish, C, and the count
                    ' ends at 2+1+1+1+1+1 = 7.
                    lngDetailCount = lngDetailCount + 1                    '料理
                End If

                'データリード
                srtPrintInfo = fncCreatePrintInfo(dr.Item("呼び名").ToString _
                                            , c_data_kbn.shn)

                srtPrintInfo.dblHitoriBunG = Double.Parse(CStr(dr.Item("一人分量g")))
                ' The key that fncGetEiyoka uses later for this food's nutrients is its group,
                ' code and branch.
                srtPrintInfo.shnKey = fncCreateShnKey(dr)  ' 栄養価計算用
                ' Boolean.Parse accepts only "True" or "False" text (any case, spaces trimmed);
                ' other text throws.
                srtPrintInfo.blnNetsuFlg = Boolean.Parse(CStr(dr.Item("熱損耗フラグ")))
                srtPrintInfo.blnAlrFlg = False
                ' The allergy mark is set when either the food flag or the compound-food flag
                ' equals 1. It is printed only if subSetCondition asked for marks.
                If Integer.Parse(CStr(dr.Item("アレルギーフラグ"))) = 1 Or Integer.Parse(CStr(dr.Item("複合食品アレルギーフラグ"))) = 1 Then srtPrintInfo.blnAlrFlg = True
                pri_ListPrintInfo.Add(srtPrintInfo)
                lngDetailCount = lngDetailCount + 1

                ' Remembered for the change checks on the next row.
                strDateB = strDate
                intTimeKbnB = intTimeKbn
                intRyoNoB = intRyoNo

                ' When the progress count-up returns False, the method returns at once, and the
                ' date still in the list is neither formatted nor printed.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

            '改ページ時の処理
            Call subPageFormat(lngDetailCount)
            '印字処理
            Call subOutputData(strDateB)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only the kind and the printed name are set. All other fields keep their default zero, False
    ''' or Nothing until the caller fills them.
    ''' </summary>
    Private Function fncCreatePrintInfo(ByVal prm_strKonNm As String _
                                   , ByVal prm_intKbn As c_data_kbn) As srtPrintInfo
        Try
            Dim srtPrintInfo As New srtPrintInfo
            With srtPrintInfo
                .intKbn = prm_intKbn
                .strKonNm = prm_strKonNm
            End With

            Return srtPrintInfo


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Sets the decimal places of every nutrient column from row_start_item through one row below
    ''' row_start_footer. When more rows are estimated than the sheet holds, rows are inserted by
    ''' copying.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)
        Try
            Dim intCnt As Integer
            Dim lngRowCnt As Long
            For intCnt = 0 To pro_intEiyoMax - 1
                'セルの書式設定
                Call subCellFormat(c_list_col.eiyo_start + intCnt, c_list.row_start_item _
                                  , c_list_col.eiyo_start + intCnt, c_list.row_start_footer + 1 _
                                  , pro_srtEiyoInfo(intCnt).deci_keta)
            Next

            '行のコピー
            If prm_RowCnt > c_list.row_max Then
                ' Example: with an estimate of 60 and row_max 55, the loop runs for 56 through 60,
                ' inserting 5 copied rows. Each one copies the row just below the row start, so
                ' the detail area grows before printing.
                For lngRowCnt = c_list.row_max + 1 To prm_RowCnt
                    Call subRowInsertCopied(fncGetRowStart() + 1 _
                                          , fncGetRowStart() + 2)
                Next
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Private Sub subOutputData(ByVal prm_strDate As String)
        Try
            Dim srtFooterInfo As New srtPrintFooterInfo
            ' One slot per nutrient, all starting at 0. The menu date is then written in Japanese
            ' form in column 1 of row 3, the header row that holds the conditions.
            srtFooterInfo.dblEiyoSum = New Double(pro_intEiyoMax - 1) {}

            '献立日
            subDataItemSet(c_list_col.ryo_nm, 3 _
                         , pro_clsDate.fncGetYmdJp(prm_strDate, True, True), False)


            '明細出力
            Call subOutputListData(prm_strDate, srtFooterInfo)

            '合計
            Call subSetFooter(srtFooterInfo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '************************************
    '*　明細部の出力　*
    '************************************
    Private Sub subOutputListData(ByVal prm_strDate As String _
                                  , ByRef prm_srtPrintFooterInfo As srtPrintFooterInfo)
        Try
            Dim strKonNm As String = ""
            Dim blnHakai As Boolean = False
            Dim intKbnBk As Integer = -1
            Dim srtPrint As srtPrintInfo
            Dim dblEiyo() As Double
            '表示データの出力
            For Each srtPrint In pri_ListPrintInfo
                ' A new time-category entry first closes the previous category with its subtotal
                ' row. The very first heading has no previous category (intKbnBk is -1), so it
                ' skips this.
                If srtPrint.intKbn = c_data_kbn.tmk And intKbnBk <> -1 Then
                    Call subOutputListShoukeiData(prm_strDate, intKbnBk, prm_srtPrintFooterInfo, False)
                End If

                ' A dish row gets a top border across columns 1 to 18 and a bottom border from the
                ' grams column onward. This separates each dish block.
                If srtPrint.intKbn = c_data_kbn.ryo Then
                    '料理行なら罫線を引く
                    Call subSetLineTop(c_list_col.ryo_nm _
                    , c_list.col_max _
                    , pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin _
                    , AdvanceSoftware.VBReport7.xlColor.Black, True)

                    Call subSetLineBottom(c_list_col.hitorig _
                       , c_list.col_max _
                       , pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin _
                       , AdvanceSoftware.VBReport7.xlColor.Black, True)

                End If
                ' Names of all three kinds go in column 1.
                Dim intColNo As Integer = 1
                '定型を加工して出力
                Select Case srtPrint.intKbn
                    ' Headings print as ＜name＞, dishes as 【name】, and foods with a one-character
                    ' prefix. The prefix is a full-width space unless an allergy mark applies.
                    Case Is = c_data_kbn.tmk
                        strKonNm = "＜" + srtPrint.strKonNm + "＞"

                    Case Is = c_data_kbn.ryo
                        strKonNm = "【" + srtPrint.strKonNm + "】"

                    Case Is = c_data_kbn.shn
                        Dim strMark As String
                        strMark = "　"
                        ' The mark needs both the print option from subSetCondition and the food's
                        ' own allergy flag.
                        If pri_srtCdtn.blnAlrMark And srtPrint.blnAlrFlg Then
                            strMark = pub_strAryMark
                        End If
                        strKonNm = strMark + srtPrint.strKonNm

                End Select


                Call subDataItemSet(intColNo, pro_intRowCnt _
                                  , strKonNm, blnHakai _
                                )
                '食品は一人分量
                If srtPrint.intKbn = c_data_kbn.shn Then
                    ' Only food rows show their own per-person grams. Dish rows leave the grams
                    ' column empty.
                    Call subDataItemSet(c_list_col.hitorig _
                                      , pro_intRowCnt _
                                      , srtPrint.dblHitoriBunG)
                End If

                '栄養計算
                Dim intIdx As Integer
                ' Time-category headings get no nutrient values; the subtotal row carries them.
                ' When pro_srtEiyoInfo is Nothing, the array stays empty and no nutrients are
                ' written.
                If srtPrint.intKbn = c_data_kbn.ryo _
                    Or srtPrint.intKbn = c_data_kbn.shn Then
                    ReDim dblEiyo(-1)
                    If Not pro_srtEiyoInfo Is Nothing Then
                        '栄養取得
                        If srtPrint.intKbn = c_data_kbn.shn Then
                            '食品
                            dblEiyo = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo _
                              , CStr(srtPrint.shnKey.intGun) _
                              , CStr(srtPrint.shnKey.intCode) _
                              , srtPrint.shnKey.strEda _
                              , srtPrint.dblHitoriBunG _
                              , srtPrint.blnNetsuFlg _
                              , pro_sys_inf.netu, "" _
                             )
                        Else
                            '料理 
                            dblEiyo = fncGetEiyo(prm_strDate _
                                                , srtPrint.intTimeKbn _
                                                , srtPrint.intRyoNo _
                                                )
                        End If

                        'データを設定
                        For intIdx = 0 To pro_intEiyoMax - 1
                            ' Foods get values scaled from their grams, with the heat-loss flag.
                            ' Dishes get values from fncGetEiyo for their date, time category and
                            ' dish number.
                            Call subDataItemSet(c_list_col.eiyo_start + intIdx _
                                                , pro_intRowCnt, dblEiyo(intIdx))
                        Next
                    End If
                End If

                ' Remembered after the heading is printed, so the next heading, or the end of the
                ' list, knows which category to subtotal.
                If srtPrint.intKbn = c_data_kbn.tmk Then
                    intKbnBk = srtPrint.intTimeKbn
                End If

                ' Each entry uses exactly one row, in list order.
                pro_intRowCnt = pro_intRowCnt + 1
            Next
            ' The last time category is subtotalled with the end flag set, which decides its
            ' closing bottom border.
            Call subOutputListShoukeiData(prm_strDate, intKbnBk, prm_srtPrintFooterInfo, True)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one subtotal row for a time category. The row's grams and nutrients are added into
    ''' the footer totals and the ratio helper, and the row pointer moves down one.
    ''' </summary>
    Private Sub subOutputListShoukeiData(ByVal prm_strDate As String _
                                      , ByVal prm_intTimeKbn As Integer _
                                      , ByRef prm_srtPrintFooterInfo As srtPrintFooterInfo _
                                      , Optional ByVal prm_blnEnd As Boolean = False _
                                      )
        Try
            Dim strWork As String = ""
            Dim intColNo As Integer = 1
            Dim blnBreak As Boolean
            Dim dblHitoriBunG As Double
            Dim dblEiyo() As Double
            Dim intIdx As Integer


            strWork = ""
            intColNo = 1

            '小計
            strWork = "小　計"
            Call subCellAlignHzn(intColNo, pro_intRowCnt _
                         , intColNo, pro_intRowCnt _
                         , clsEnum.e_alm_hzn.center _
                         )
            Call subDataItemSet(intColNo, pro_intRowCnt _
                        , strWork, False)

            ' The dish number is left at its default of -1. The category's per-person grams come
            ' back through the ByRef argument.
            dblEiyo = fncGetEiyo(prm_strDate, prm_intTimeKbn, _
                                 , dblHitoriBunG)

            '1人あたりg
            Call subDataItemSet(c_list_col.hitorig, pro_intRowCnt, dblHitoriBunG)
            ' Footer totals add the values returned by fncGetEiyo, which have already passed
            ' through the decimal formatting step.
            prm_srtPrintFooterInfo.dblHitoriBunG = prm_srtPrintFooterInfo.dblHitoriBunG + dblHitoriBunG

            For intIdx = 0 To pro_intEiyoMax - 1
                'データを設定
                Call subDataItemSet(c_list_col.eiyo_start + intIdx, pro_intRowCnt, dblEiyo(intIdx))

                ' Example: subtotals of 250.5 and 310.0 for one nutrient leave 560.5 in the footer
                ' sum for that date.
                prm_srtPrintFooterInfo.dblEiyoSum(intIdx) = prm_srtPrintFooterInfo.dblEiyoSum(intIdx) + dblEiyo(intIdx)
            Next

            '合計の集計
            Call pri_clsPrintFuncEiyoHiritu.subSumEiyo(pri_srtCdtn.srtShisetsu.intNo, prm_strDate, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_intTimeKbn, pri_srtCdtn.intKonKind)

            '罫線
            Call subSetLineTop(c_list_col.ryo_nm, c_list.col_max _
                               , pro_intRowCnt _
                               , AdvanceSoftware.VBReport7.BorderStyle.Thin _
                               , AdvanceSoftware.VBReport7.xlColor.Black, True)

            '最後の料理の場合、下の罫線を実施
            blnBreak = False
            ' Middle categories always get a bottom border. The last one gets it only while the
            ' rows used on the sheet stay below row_max.
            If prm_blnEnd = False Then
                blnBreak = True
            Else
                ' Example: with the row start at 8 and the pointer at 40, 32 rows are used, which
                ' is below 55, so the bottom border is drawn.
                If pro_intRowCnt - fncGetRowStart() < c_list.row_max Then
                    blnBreak = True
                End If
            End If

            If blnBreak = True Then
                Call subSetLineBottom(c_list_col.ryo_nm, c_list.col_max _
                                  , pro_intRowCnt _
                                  , AdvanceSoftware.VBReport7.BorderStyle.Thin _
                                  , AdvanceSoftware.VBReport7.xlColor.Black, True)
            End If
            pro_intRowCnt = pro_intRowCnt + 1

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the stored facility, job type, selection and menu kind. A dish number of -1 is the
    ''' value the subtotal passes, and the per-person grams are returned through prm_hitoriBunG.
    ''' </summary>
    Private Function fncGetEiyo(ByVal prm_strDate As String _
                               , ByVal prm_intTimeKbn As Integer _
                               , Optional ByVal prm_intRyoNo As Integer = -1 _
                               , Optional ByRef prm_hitoriBunG As Double = 0 _
                               ) As Double()
        Dim dblEiyo() As Double
        Try
            dblEiyo = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo _
                                                       , pri_srtCdtn.srtShisetsu.intNo _
                                                       , prm_intTimeKbn _
                                                       , pri_srtCdtn.srtShokushu.intNo _
                                                       , pri_srtCdtn.srtEda.intNo _
                                                       , prm_strDate _
                                                       , prm_intRyoNo _
                                                       , pro_sys_inf.netu _
                                                       , prm_hitoriBunG _
                                                       , pri_srtCdtn.intKonKind _
                                                       )

            ' The raw values go through the decimal formatting helper with the same nutrient info
            ' before being returned.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function


    ''' <summary>
    ''' Writes three rows of totals: the date totals, the reference values, and the fulfilment rate
    ''' of totals against references. Five balance ratios follow five rows below. Then the ratio
    ''' helper's sums are cleared for the next date.
    ''' </summary>
    Private Sub subSetFooter(ByVal prm_srtPrintFooterInfo As srtPrintFooterInfo)
        Try
            Dim intRow As Integer = 0
            Dim dblHitoriBunG_Kijun As Double
            Dim dblEiyoka_Kijun() As Double
            Dim dblHiritu As Double = 0.0R
            Dim intRow_Hiritu As Integer
            Dim intCur As Integer

            'フッター部　--------------------------------
            If pro_intRowCnt < c_list.row_start_footer Then
                ' The footer never starts above row 63. Example: with the pointer at 50 it uses
                ' 63, 64 and 65 plus 68 for ratios; with the pointer at 70 it uses 70, 71, 72 and
                ' 75.
                intRow = c_list.row_start_footer
            Else
                intRow = pro_intRowCnt
            End If


            '基準値取得 
            dblEiyoka_Kijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo _
                                                    , pri_srtCdtn.srtShisetsu.intNo _
                                                    , Nothing _
                                                    , dblHitoriBunG_Kijun _
                                                    , pri_srtCdtn.srtShokushu.intNo)


            ' Grams column: row 0 is the sum of subtotal grams, row 1 is the reference grams
            ' returned by fncGetKijun through its ByRef argument, and row 2 is their fulfilment
            ' rate.
            subDataItemSet(c_list_col.hitorig, intRow, prm_srtPrintFooterInfo.dblHitoriBunG)
            subDataItemSet(c_list_col.hitorig, intRow + 1, dblHitoriBunG_Kijun)

            dblHiritu = pro_clsPrintFunc.fncGetJusokuRitu(prm_srtPrintFooterInfo.dblHitoriBunG, CDec(dblHitoriBunG_Kijun))
            subDataItemSet(c_list_col.hitorig, intRow + 2, dblHiritu)


            ' Each nutrient column receives the same three rows, comparing the summed subtotals
            ' with the reference array. The reference is converted with CDec before the rate is
            ' computed.
            For intCur = 0 To pro_intEiyoMax - 1
                Call subDataItemSet(c_list_col.eiyo_start + intCur, intRow _
                                  , prm_srtPrintFooterInfo.dblEiyoSum(intCur))

                '基準値
                Call subDataItemSet(c_list_col.eiyo_start + intCur, intRow + 1 _
                                   , dblEiyoka_Kijun(intCur))

                '充足率
                dblHiritu = pro_clsPrintFunc.fncGetJusokuRitu(prm_srtPrintFooterInfo.dblEiyoSum(intCur), CDec(dblEiyoka_Kijun(intCur)))
                Call subDataItemSet(c_list_col.eiyo_start + intCur, intRow + 2 _
                                    , dblHiritu)
            Next

            '栄養素バランス部のフッタ
            intRow_Hiritu = intRow + 5
            '栄養素比率
            '穀物エネルギー
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(1)
            ' The ratios come from sums that subSumEiyo collected once per time category during
            ' this date's subtotals.
            Call subDataItemSet(c_footer_col.kokumotsu, intRow_Hiritu, dblHiritu)
            '炭水化物
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            Call subDataItemSet(c_footer_col.tansuikabutsu, intRow_Hiritu, dblHiritu)
            '脂質
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            Call subDataItemSet(c_footer_col.shishitsu, intRow_Hiritu, dblHiritu)
            '蛋白質エネルギー
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)
            Call subDataItemSet(c_footer_col.tanpaku_d, intRow_Hiritu, dblHiritu)
            '脂質エネルギー
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(5)
            Call subDataItemSet(c_footer_col.shishitsu_d, intRow_Hiritu, dblHiritu)
            ' Clearing here keeps one date's ratio sums out of the next date's footer.
            ' subOvrDataSet calls subOutputData once per date.
            pri_clsPrintFuncEiyoHiritu.subSumEiyoClear()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                           , System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex _
                                         , System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString _
                                         , System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region

End Class
