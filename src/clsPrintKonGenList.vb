' Prints a list of menus with their dishes: one row per menu, one column group per dish, and an
' average nutrition footer. The caller first sets the plan, branch and month through
' subSetCondition. fncOvrInitBefore must run before subOvrDataSet, because it sets the dish count
' and the menu count, fills pro_strKonDtAry and totals nutrition, and the layout reads all of
' these. Menus are split into blocks of 23 rows and dishes into sheets of 8, so each block is
' printed once per horizontal sheet. The menu list, the dish count, the row data and the nutrition
' lookup all use the same filter values from pro_srtCdtn.
Imports System.Reflection

Public Class clsPrintKonGenList
    Inherits clsBasePrint

    'コンボの条件---------------------------------------------
    Protected Structure srtCdtn
        ''' <summary>
        ''' subSetCondition fills srtKonGen, srtEda and strDate. These values feed the SQL filter,
        ''' the header text and the nutrition lookup.
        ''' </summary>
        Public srtKonGen As CdtnSub_No          '献立原案名
        Public srtSchool As CdtnSub_No          '学校
        Public srtEda As CdtnSub_No             '献立枝番 
        ''' <summary>
        ''' Inserted quoted into the SQL filter against 献立年月, and converted by fncGetYmdJp for the
        ''' header date.
        ''' </summary>
        Public strDate As String                '年月 yyyy/mm/dd
        Public srtDate As CdtnSub_RangeDt       '期間
    End Structure '-----------------------------------------------

    'クラスを簡単に使う ------------------
    Private pri_intYokoPage As Integer      '横の枚数
    ''' <summary>
    ''' Highest 料理番号 returned by fncGetOutputInfo. It sizes the second dimension of the dish grid
    ''' and sets how many horizontal sheets are needed.
    ''' </summary>
    Private pri_intMaxRyoNo As Integer      '最大料理登録数
    ''' <summary>
    ''' Number of menus collected into pro_strKonDtAry. It is also the divisor for the footer
    ''' averages and the progress bar maximum.
    ''' </summary>
    Private pri_intOutputCnt As Integer     '出力件数
    '--------------------------------------

    'クラス内で共通で使う一般プロパティ -------------------------------------------
    Protected pro_data_kind As clsEnum.e_data_kind                  'データ種別
    ''' <summary>
    ''' Running nutrition totals across all menus. fncOvrInitBefore sizes them to pro_intEiyoMax,
    ''' and fncCalcEiyoData divides them by the menu count.
    ''' </summary>
    Protected pro_dblEiyokaNetu() As Double                         '栄養価(熱量)
    ''' <summary>
    ''' Menu numbers in the order first met in the query result, stored as strings. The index of
    ''' each number is its row index in the dish grid.
    ''' </summary>
    Protected pro_strKonDtAry() As String                           '献立データ
    Protected pro_srtCdtn As srtCdtn                                '条件
    '-------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------
    ' 機能      : コントラクタ
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.new(prm_form)

        ' p_Print6 selects the per-dish rows, which are used both for the menu count and for the
        ' page data. p_Print7 is used only for the MAX query.
        pro_data_kind = clsEnum.e_data_kind.p_Print6

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : 各画面の印刷処理で使用する条件をセットする
    '
    ' 返り値    : 
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intKonGenNo As Integer, ByVal prm_strKonGenNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String)

        ' Only the plan, branch and date are set here. They must be set before printing, because
        ' fncGetSqlWhere, the header and fncGetEiyoData all read them.
        pro_srtCdtn.srtKonGen.intNo = prm_intKonGenNo
        pro_srtCdtn.srtKonGen.strNm = prm_strKonGenNm

        pro_srtCdtn.srtEda.intNo = prm_intEdaNo
        pro_srtCdtn.srtEda.strNm = prm_strEdaNm

        pro_srtCdtn.strDate = prm_strDate

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : ｸﾗｽコンストラクタの内容
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 汎用性を持たせる為に返り値あり
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            subSetRowStart(c_list.row_start_item) '項目行設定
            ' Order matters here. The dish count is checked first, then 出力件数 fills
            ' pro_strKonDtAry, which the nutrition loop below and subOvrDataSet both read.
            pri_intMaxRyoNo = fncGetOutputInfo("最大料理番号") '出力する献立を取得して件数と料理数を取得
            If pri_intMaxRyoNo = 0 Then
                '料理がなければエラー
                Return False
            End If

            '印刷する献立数を取得
            pri_intOutputCnt = fncGetOutputInfo("出力件数")
            If pri_intOutputCnt = 0 Then
                'データがなければエラー
                Return False
            End If

            ' Whole sheets of 8 dishes, rounded up. For example, 10 dishes give 10 / 8 = 1.25, so
            ' there are 2 horizontal sheets.
            pri_intYokoPage = Math.Ceiling(pri_intMaxRyoNo / c_list.max_ryo_cnt) '横のページ数

            subPrgrsBarSetMaxValue(pri_intOutputCnt)

            'でーた
            If pro_intEiyoMax > 0 Then
                ' Allocated only when nutrition items exist. ReDim sets every element to 0, so
                ' subAddEiyoData can add into it directly.
                ReDim pro_dblEiyokaNetu(pro_intEiyoMax - 1)
            End If

            '栄養化の数字
            For ii As Integer = 0 To pro_strKonDtAry.Length - 1

                '栄養化（栄養価))数値を加算してゆく
                subAddEiyoData(pro_strKonDtAry(ii))


            Next

            '正常終了
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries a call path, so this method's type and name are
            ' appended and the exception is rethrown unchanged. Any other exception is wrapped
            ' once with the same location. Every method in this class follows this pattern.
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : teble kara data wo syutoku
    '
    ' 返り値    : data tabel
    '
    ' 機能説明  : honbudeno syori
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            'データソース作成
            Dim sqlWhere As String = fncGetSqlWhere() '条件

            ' An empty field list is passed, so the columns come from what p_Print6 defines.
            ' subSetRyoriInfo needs 献立番号, 料理番号 and 料理名 from this table.
            Dim dt As DataTable = pro_clsDb.fncGetTblData(pro_data_kind, "", sqlWhere)

            '以下、印刷したいデータをSELECT
            Return dt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : 必要なデータを取得
    '
    ' 返り値    : tukatta hi suu
    '
    ' 機能説明  : 
    '             
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncGetOutputInfo(ByVal prm_strInfo As String) As Integer
        Try

            Dim strField As String = ""

            ' Both counts use the same filter as the page data, so the counts match the rows
            ' printed later.
            Dim strSqlWhere As String = fncGetSqlWhere()
            Dim dt As DataTable
            Dim iCnt As Integer
            Select Case prm_strInfo
                Case "最大料理番号"
                    'select文作成               
                    strField = "MAX(T_献立基本料理.料理番号) AS 取得数" '対象フィールドに()がある場合エイリアス必須

                    ' p_Print7 with an explicit field list returns one row holding the MAX value.
                    ' A NULL there means no dish matched the filter.
                    dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print7, strField, strSqlWhere)
                    Try
                        If IsDBNull(dt.Rows(0)("取得数")) Then
                            '料理１件もなし
                            iCnt = 0
                        Else
                            iCnt = Integer.Parse(dt.Rows(0)("取得数"))
                        End If
                    Finally
                        If dt IsNot Nothing Then
                            dt.Dispose()
                        End If
                    End Try
                Case "出力件数"
                    Dim konNo As Integer = -1
                    dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print6, , strSqlWhere)
                    Dim work As Integer
                    Try
                        iCnt = 0
                        ' Only consecutive repeats are collapsed, so the rows are expected to be
                        ' grouped by 献立番号. For example, numbers 3,3,5,5 give [3,5] and a count of
                        ' 2.
                        For ii As Integer = 0 To dt.Rows.Count - 1
                            '前の行と献立番号が異なる場合処理対象とする
                            work = Integer.Parse(dt.Rows(ii)("献立番号"))
                            If work <> konNo Then
                                ' ReDim Preserve grows the array by one slot for each new menu.
                                ' The integer is stored in its string form.
                                ReDim Preserve pro_strKonDtAry(iCnt)
                                pro_strKonDtAry(iCnt) = work
                                iCnt += 1
                                konNo = work
                            End If
                        Next
                    Finally
                        If dt IsNot Nothing Then
                            dt.Dispose()
                        End If
                    End Try
            End Select
            ' The no-data message is shown for a zero result from either case. It is also shown
            ' for any other info string, which leaves iCnt at 0.
            If iCnt = 0 Then
                '料理が1件もない場合
                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName)
            End If
            Return iCnt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文のwhere句を取得
    '
    ' 返り値    : SQL文のwhere句
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncGetSqlWhere() As String

        Try
            ' Builds only the condition text, with no leading WHERE keyword. Each of the five
            ' conditions on T_献立基本料理 ends with a newline.
            Dim returnStr As String = ""

            '条件式作成
            returnStr = "T_献立基本料理.献立原案番号 =  {0} " & Environment.NewLine
            returnStr += "AND T_献立基本料理.献立年月 = '{1}' " & Environment.NewLine
            returnStr += "AND T_献立基本料理.時間区分 = {2} " & Environment.NewLine '時間区分
            returnStr += "AND T_献立基本料理.食種区分 = {3} " & Environment.NewLine '食種区分
            returnStr += "AND T_献立基本料理.献立枝番 = {4} " & Environment.NewLine '献立枝番

            ' Only the month string is quoted, so its single quotes are doubled to keep the
            ' literal intact. The plan number, time division, food type and branch number are
            ' inserted as plain numbers.
            returnStr = String.Format(returnStr, pro_srtCdtn.srtKonGen.intNo, Replace(pro_srtCdtn.strDate, "'", "''"), pro_timeKbn, pro_shokushuKbn, pro_srtCdtn.srtEda.intNo) '条件式

            Return returnStr

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : 帳票ヘッダーへの帳票出力条件の設定
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            '初期設定
            Dim lngTitleRow As Integer = 1
            Dim lngRow As Integer = 1

            ' The title goes at column 16 of row 1 and the print date at column 50 of row 3. The
            ' date, branch name and plan name share row 3 at columns 1, 6 and 11.
            subHeadItemSetTitle(16, lngTitleRow)
            lngRow = 3
            subHeadItemSetPrintDate(50, lngRow)
            '献立年月日から作成する
            subHeadItemSetItem(1, lngRow, pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True), False)
            '学校
            subHeadItemSetItem(6, lngRow, pro_srtCdtn.srtEda.strNm, False)
            '献立原案名
            subHeadItemSetItem(11, lngRow, pro_srtCdtn.srtKonGen.strNm, False)
            '朝・昼・夕
            subHeadItemSetOuin(39, 1, 0, 0)

            '栄養価
            lngRow = c_list.row_start_footer
            ' Nutrition names go on row 30 and units on row 31, which is the row subSetFooter
            ' fills with averages. The last argument, 3, matches the 3-column step that
            ' subSetFooter uses between items.
            subHeadItemSetEiyoNm(lngRow, c_list_col.ryo_nm_span, 3)
            lngRow += 1
            subHeadItemSetEiyoTani(lngRow, c_list_col.eiyotanni_start, 3)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : 帳票本データセット部処理の定義
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim intCol As Integer
            Dim keyNo As Integer
            Dim strData As String
            Dim intChk As Integer
            Dim intTmp As Integer
            Dim intPage As Integer
            Dim intRoop As Integer
            Dim KonInfo(,) As String
            Dim imonpns As Integer = 0
            ' One row per menu and one column per dish number. Every cell starts as an empty
            ' string, so a dish that a menu lacks prints blank.
            ReDim KonInfo(pri_intOutputCnt - 1, pri_intMaxRyoNo - 1)
            For i As Integer = 0 To pri_intOutputCnt - 1
                For ii As Integer = 0 To pri_intMaxRyoNo - 1
                    KonInfo(i, ii) = ""
                Next

            Next
            '料理設定
            subSetRyoriInfo(prm_dt, pri_intOutputCnt, pro_strKonDtAry, KonInfo)
            '料理一覧表

            intPage = pri_intYokoPage
            ' Number of vertical blocks of up to row_max menus. For example, 30 menus give (30 - 1) \ 23
            ' + 1 = 2 blocks: rows 0 to 22, then 23 to 29.
            intRoop = IIf(pri_intOutputCnt <= c_list.row_max, 1, (pri_intOutputCnt - 1) \ c_list.row_max + 1) '延べ回数の計算
            ' Sheets are produced block by block. For example, 30 menus and 10 dishes give 2
            ' blocks by 2 horizontal sheets, printed as menus 1-23 with dishes 1-8, menus 1-23
            ' with dishes 9-10, menus 24-30 with dishes 1-8, and menus 24-30 with dishes 9-10.
            For ix As Integer = 1 To intRoop 'ページループ

                For s As Integer = 1 To intPage

                    imonpns = imonpns + 1
                    ' The first sheet already exists, so only the later sheets call subNewPage.
                    If (imonpns > 1) Then
                        subNewPage("Sheet1")
                    End If

                    'ヘッダー
                    subSetListHeader(s)

                    'フッダーの設定
                    subSetFooter(pri_intOutputCnt)
                    '行ループ
                    For i As Integer = 0 To c_list.row_max - 1

                        'インデックス確認
                        intTmp = i + (IIf(ix = 1, 0, c_list.row_max * (ix - 1)))
                        ' intTmp equals i + 23 × (ix - 1), which is the menu index. The last block
                        ' stops early once it runs past the end of pro_strKonDtAry.
                        If intTmp > UBound(pro_strKonDtAry) Then Exit For

                        '行
                        pro_intRowCnt = c_list.row_start_item + i
                        '列設定
                        '行頭の行
                        '-------------------------------------------------------------------------------------------
                        intCol = 1
                        '------キー取得
                        keyNo = fncGetKeyData(pro_strKonDtAry(intTmp))
                        ' Column 1, which matches c_list_col.key, gets the menu number parsed as
                        ' an integer.
                        subDataItemSet(intCol, pro_intRowCnt, keyNo)

                        'データセットキー２項目
                        subDateItemSet_Key2((pro_strKonDtAry(intTmp)))

                        ' Counter2 is the dish slot on this sheet, from 0 to 7, and intChk maps it
                        ' to the dish index. For example, sheet s = 2 with slot 0 gives dish index
                        ' 8, which is labelled 料理9.
                        Dim Counter2 As Integer = 0
                        'データセット 
                        For ie As Integer = 0 To 7
                            'インデックス確認
                            intChk = Counter2 + (c_list.max_ryo_cnt * (s - 1))

                            '最大数確認
                            If intChk > pri_intMaxRyoNo - 1 Then Exit For
                            ' Each dish takes 6 columns starting at column 3, so slots 0, 1 and 2
                            ' land in columns 3, 9 and 15. These are the same columns where
                            ' subSetListHeader writes its labels.
                            intCol = c_list_col.ryo_nm + (c_list_col.ryo_nm_span * Counter2) '列 
                            strData = KonInfo(intTmp, intChk)

                            subDataItemSet(intCol, pro_intRowCnt, strData)
                            Counter2 = Counter2 + 1
                        Next

                        '------プログレスバーカウントアップ
                        If Not fncPrgrsBarCountUp() Then
                            ' A false result from the progress bar ends the whole output at once,
                            ' leaving the sheets written so far.
                            Exit Sub
                        End If


                    Next i

                Next s

            Next ix

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''----------------------------------------------------------------------------------------
    '' 機能      : ページ定義に関する印刷
    ''
    '' 返り値    : なし
    ''
    '' 機能説明  : 
    ''
    '' 備考      : 
    ''----------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrPageFormat()

        ' The Try block has no statements, so this class applies no page settings of its own.
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    '----------------------------------------------------------------------------------------
    ' 機能      : ヘッダー部分の表示
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Private Sub subSetListHeader(ByVal prm_intYokoPage As Integer)

        Try
            Dim intCol As Integer
            Dim intRow As Integer
            Dim intStartNum As Integer
            '行
            intStartNum = c_list.max_ryo_cnt * (prm_intYokoPage - 1) + 1 '開始数

            ' Labels go on row 5, two rows above the first data row. They start at column 3 and
            ' are 6 columns apart, the same columns subOvrDataSet uses for dish names.
            intRow = c_list.row_start_header_m
            intCol = 3
            For ii As Integer = intStartNum To pri_intMaxRyoNo
                ' Each page labels at most 8 dishes: 1 to 8, then 9 to 16, and so on.
                If ii >= intStartNum + c_list.max_ryo_cnt Then Exit For
                ' The label uses the 1-based dish number, so grid index 8 is labelled 料理9.
                Dim strTmp As String = "料理" & CStr(ii)
                subDataItemSet(intCol, intRow, strTmp)

                intCol += 6 '次の項目の列へ
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : 料理の情報格納してゆく
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overridable Sub subSetRyoriInfo(ByVal prm_dt As DataTable, ByVal prm_intKonCnt As Integer, ByRef prm_strKonDtAry() As String, _
                                              ByRef prm_strKonRyouriAry(,) As String)

        Try
            ' rowNo starts at 0 and changes only on a match. A row whose 献立番号 is not in the list
            ' is therefore written to the row of the last match.
            Dim rowNo As Integer = 0

            'インデックス検索
            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                For liCnt As Integer = 0 To prm_intKonCnt - 1
                    '献立番号を
                    If prm_strKonDtAry(liCnt) = prm_dt.Rows(ii)("献立番号") Then
                        rowNo = liCnt
                        Exit For
                    End If
                Next

                ' 料理番号 is 1-based, so dish 3 of the menu at index 1 goes to grid cell (1, 2). A
                ' later row with the same menu and dish number overwrites the earlier name.
                prm_strKonRyouriAry(rowNo, Integer.Parse(prm_dt.Rows(ii)("料理番号")) - 1) = prm_dt.Rows(ii)("料理名")

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : キーデータを取得
    '
    ' 返り値    : キー
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncGetKeyData(ByVal prm_strKon As String) As Integer

        Try
            ' The key column shows the menu number itself. A non-numeric string raises a parse
            ' error, which is wrapped below.
            Return Integer.Parse(prm_strKon)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' An empty hook called for each printed row, after the key column is written. A derived report
    ''' can override it to write a second key item for the same menu.
    ''' </summary>
    Protected Overridable Sub subDateItemSet_Key2(ByVal prm_strKon As String)

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : 栄養化のデーターをゆる
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Private Sub subAddEiyoData(ByVal prm_strKon As String)

        Try
            ' Values are added by position, so fncGetEiyoData must return at most pro_intEiyoMax
            ' items, in the same order as pro_srtEiyoInfo.
            Dim dbl() As Double = fncGetEiyoData(prm_strKon)
            For i As Integer = 0 To dbl.Length - 1
                pro_dblEiyokaNetu(i) += dbl(i)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : フッダーの情報に関する
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Private Sub subSetFooter(ByVal prm_intDayCnt As Integer)

        Try

            ' Without nutrition items, pro_dblEiyokaNetu was never allocated, so the footer is
            ' skipped before any averaging.
            If pro_intEiyoMax = 0 Then
                '栄養価の項目なし
                Exit Sub
            End If

            ' Recomputed on every sheet, so each sheet shows the same averages taken over all
            ' menus, not only the rows on that sheet.
            Dim dblEiyo() As Double = fncCalcEiyoData(prm_intDayCnt)

            '列
            Dim intCol As Integer = c_list_col.eiyo_start
            Dim intRow As Integer '行

            For ii As Integer = 0 To pro_intEiyoMax - 1

                intRow = c_list.row_start_footer + 1
                ' Each value is formatted over two columns with its item's decimal digits, and the
                ' next item starts 3 columns to the right. For example, items 0, 1 and 2 go to
                ' columns 6, 9 and 12 on row 31.
                subCellFormat(intCol, intRow, intCol + 1, intRow, pro_srtEiyoInfo(ii).deci_keta)
                subDataItemSet(intCol, intRow, dblEiyo(ii))
                intCol += 3
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能      : 沢山の日数分の平均栄養化の計算 & 小数点以下の数字整える
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Private Function fncCalcEiyoData(ByVal prm_intDayCnt As Integer) As Double()

        Try

            '栄養化のデータ型の数分つくれ
            Dim dblRet(pro_intEiyoMax - 1) As Double

            For ii As Integer = 0 To pro_intEiyoMax - 1
                ' Gives the average per menu. For example, a total energy of 1500 over 3 menus
                ' gives 500, which fncEiyoDecKetaFormat then rounds to the item's decimal digits
                ' from pro_srtEiyoInfo.
                dblRet(ii) = pro_dblEiyokaNetu(ii) / prm_intDayCnt
            Next

            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblRet, pro_srtEiyoInfo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : 料理一覧表に表示する栄養価データを返す関数
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Overridable Function fncGetEiyoData(ByVal prm_strKon As String) As Double()

        Try
            ' The menu number is sent with the same plan, month, time, food-type and branch values
            ' used in the SQL filter, so the nutrition matches the printed menu. One optional
            ' argument is left at its default, and pro_sys_inf.netu is passed last.
            Dim intKonOriginNo As Integer = Integer.Parse(prm_strKon)
            Return pro_clsCom.fncGetGenEiyoka(pro_srtEiyoInfo, pro_srtCdtn.srtKonGen.intNo, pro_srtCdtn.strDate, _
                                              pro_timeKbn, pro_shokushuKbn, pro_srtCdtn.srtEda.intNo, _
                                              intKonOriginNo, , pro_sys_inf.netu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : 料理一覧表固有の定数
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Enum c_list

        ''' <summary>
        ''' Rows on the sheet: dish labels on row 5 and menus from row 7. At most 23 menu rows fit,
        ''' ending at row 29, then nutrition names go on row 30 and values on row 31.
        ''' </summary>
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7 '項目の開始行
        row_start_footer = 30 '栄養価の開始行
        row_max = 23 '一覧に表示する最大レコード数
        ''' <summary>
        ''' Must stay in step with the 0 To 7 dish loop in subOvrDataSet, which writes at most 8
        ''' dishes per sheet.
        ''' </summary>
        max_ryo_cnt = 8 '用紙の横一枚に表示可能な料理数）

    End Enum

    '----------------------------------------------------------------------------------------
    ' 機能      : 料理一覧表の項目のスタート列
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '----------------------------------------------------------------------------------------
    Protected Enum c_list_col

        ''' <summary>
        ''' Start columns used by the layout. key matches column 1, which is written for each menu
        ''' row.
        ''' </summary>
        key = 1
        ryo_nm = 3
        ''' <summary>
        ''' Width of one dish column group. subSetListHeader and subOvrDataSet's column step rely on
        ''' 6, but the header uses a literal 6, so changing this value alone moves the names but not
        ''' the labels.
        ''' </summary>
        ryo_nm_span = 6
        eiyo_start = 6
        eiyotanni_start = 8
        ''' <summary>
        ''' Matches the literal step of 3 that subSetFooter uses between nutrition values.
        ''' </summary>
        eiyotanni_span = 3

    End Enum

End Class
