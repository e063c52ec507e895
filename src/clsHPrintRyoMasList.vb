''' <summary>
''' Prints the dish master list. The base class holds the search range and the page layout, and it
''' turns the start and end dish keys into a SQL WHERE fragment; clsHPrintRyoMasList1 fills in the
''' list itself. A caller sets the range with subSetCondition. fncOvrGetDataTable then combines
''' subSetSqlWhere with the nutrient SELECT from subSetSqlSelect and passes both to
''' pro_clsDb.fncGetTblData. subOvrHeadItemSet loads the layout into pri_srtList through
''' subSetDataList and writes the headings, and subOvrDataSet writes one sheet row per fetched
''' record below them. pri_srtCdtn and pri_srtList are the state the overrides share, so the layout
''' fields stay zero until subOvrHeadItemSet has run for the list's print number.
''' </summary>
Public Class clsHPrintRyoMasList
    Inherits clsBasePrint


    '*********************************************************************************
    'クラス名        :clsHPrintRyoMasList(料理(メイン)マスタ一覧表)
    '
    'クラス概要      :料理(メイン)マスタ一覧表　クラス
    '
    '備考            :
    '*********************************************************************************

#Region "定数"
    ''' <summary>
    ''' ネット中食
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const pro_NETU As String = "*"
    ''' <summary>
    ''' 文言　調理形態
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const pro_MONGON_CHOURI As String = "調理形態 : "
    ''' <summary>
    ''' 文言　料理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const pro_MONGON_RYOURI As String = "No = "

#End Region

#Region "構造体"

    ''' <summary>
    ''' 検索条件
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        Dim intYousiki As Integer      '様式マスタID
        ''' <summary>
        ''' Lower and upper bounds of the range; subSetSqlWhere compares them level by level,
        ''' starting with intDai.
        ''' </summary>
        Dim strRyoS As srtRyoKey       '料理キー(開始)
        Dim strRyoE As srtRyoKey       '料理キー(終了)
    End Structure

    ''' <summary>
    ''' 印刷リスト情報
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintInfo
        Dim intKbn As c_data_kbn
        Dim strKanri As String
        Dim srtShoku As srtShnKey
        Dim strChouriNm As String
        Dim strRyouriNm As String
        Dim strShokuNm As String         '食札名
        Dim dblHitoriBunG As Double      '一人分量g
        Dim strKirikata As String        '中食フラグ
        Dim blnNetsuFlg As Boolean       '熱損耗フラグEX
        Dim strSiji As String
        Dim dblEiyou() As Double
        Dim intRyoNo As Integer
        Dim strHiragana As String        'ふりがな
        Dim strRyoKbn As String          '料理区分用
        Dim strImgFile As String         '食札画像ファイル名
        Dim strZairyoKbn As String       '材料区分マスタ

    End Structure

    ''' <summary>
    ''' 料理キー
    ''' </summary>
    Protected Structure srtRyoKey
        ''' <summary>
        ''' subSetSqlWhere compares the three levels from the top down: intSho only matters when
        ''' intDai is equal, and intRyoNo only matters when intSho is also equal.
        ''' </summary>
        Dim intDai As Integer           '大分類番号
        Dim intSho As Integer           '小分類番号
        Dim intRyoNo As Integer         '料理番号
    End Structure

    ''' <summary>
    ''' データリスト
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtList
        ''' <summary>
        ''' Filled from c_list_ryo by subSetDataList; every field is zero until that runs.
        ''' </summary>
        Dim row_start_header As Integer  'ヘッダー部の開始行
        Dim row_start_item As Integer    '項目名の行
        ''' <summary>
        ''' subOvrDataSet starts a new page when pro_intRowCnt equals this value, checking before
        ''' each record is written.
        ''' </summary>
        Dim row_max As Integer           '１ページの最大行数（＋項目分も含めて）
        Dim row_del As Integer           '１ページの削除行（これより下は削除）
        Dim col_max As Integer           '最終列行
        ''' <summary>
        ''' subOvrHeadItemSet writes the print date in this column, one row below the header start.
        ''' </summary>
        Dim col_insatubi As Integer      '印刷日の列位置
    End Structure

    ''' <summary>
    ''' データリスト（コンボ選択用）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_data_kbn
        ryo = 1      '料理
        shn = 2      '商品
        sum = 3      '合計
    End Enum

#End Region


#Region "変数"
    Protected pro_KozukeBase As Integer             '小付フラグ基準
    ''' <summary>
    ''' Written by subSetCondition and read only by subSetSqlWhere, so the range must be set before
    ''' the data is fetched.
    ''' </summary>
    Protected pri_srtCdtn As srtCdtn                '検索条件
    Protected pri_ListPrintInfo As New ArrayList    '印刷リスト
    ''' <summary>
    ''' Page layout copied from c_list_ryo; subOvrDataSet takes row_start_item and row_max from
    ''' here.
    ''' </summary>
    Protected pri_srtList As srtList                'データリスト（削除列）
#End Region


#Region "プロパティ"
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.new(prm_form)

    End Sub
#End Region

#Region "メソッド"

#Region "ベースイベント"

    ''' <summary>
    ''' 既定データ取得前処理（派生先にて実装）
    ''' </summary>
    ''' <returns>処理結果 True:OK False:NG</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Nothing needs preparing before the default data fetch, so the method reports success.
        Try
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException raised lower down gets this class and method added to its call
            ' path, and the same object is rethrown, so the path lists each method it passed
            ' through.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped into a ThrowException that carries the message, the
            ' inner exception and this location, so errors leave these methods as a single type.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try

    End Function

#End Region

#Region "サブルーチン"

#Region "入力チェック"
    ''' <summary>
    ''' SQLWhere句作成（データ取得用）
    ''' </summary>
    ''' <returns>該当行の抽出条件</returns>
    ''' <remarks></remarks>
    Protected Function subSetSqlWhere() As String
        Dim strRtn As String
        Dim strWhera As String

        Try
            strRtn = ""

            ' intS and intE are only used in the widest case, where the start and end keys fall in
            ' different large categories.
            Dim intS As Integer
            Dim intE As Integer

            '料理
            If pri_srtCdtn.strRyoS.intDai <> pri_srtCdtn.strRyoE.intDai Then
                '大分類違う場合（単位）＋99
                intS = pri_srtCdtn.strRyoS.intDai
                ' The end large-category number is widened by 99 before it is compared with 表示順; a
                ' start of 3 and an end of 5 give (M_調理形態.表示順 Between 3 And 104), and the
                ' small-category and dish-number bounds are ignored.
                intE = pri_srtCdtn.strRyoE.intDai + 99
                strWhera = "(M_調理形態.表示順 Between " & intS.ToString & " And " & intE.ToString & ")"
            Else
                '大分類同じ
                If pri_srtCdtn.strRyoS.intSho <> pri_srtCdtn.strRyoE.intSho Then
                    ' Same large category but different small categories: the small-category
                    ' numbers themselves bound 表示順, so 2 and 6 give Between 2 And 6, with no limit
                    ' on dish numbers.
                    strWhera = "(M_調理形態.表示順 Between " & pri_srtCdtn.strRyoS.intSho & " And " & pri_srtCdtn.strRyoE.intSho & ")"
                Else
                    ' The dish number is limited only when both levels match; small category 6
                    ' with dishes 1 to 20 gives (M_調理形態.表示順 = 6) and (M_料理明細.料理番号 Between 1 And
                    ' 20).
                    strWhera = "(M_調理形態.表示順 = " & pri_srtCdtn.strRyoS.intSho & ")"
                    strWhera &= " and "

                    strWhera &= "(M_料理明細.料理番号 Between " & pri_srtCdtn.strRyoS.intRyoNo & " And " & pri_srtCdtn.strRyoE.intRyoNo & ")"


                End If
            End If

            ' The fragment has no leading WHERE or AND; fncOvrGetDataTable passes it to
            ' fncGetTblData as the condition argument.
            strRtn = strWhera

            Return strRtn

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try
    End Function

#End Region

#End Region


#End Region

End Class

#Region "料理一覧  クラス"

''' <summary>
''' Layout, header rows and data rows are written only when pro_printNo is p_hRyoList, while the
''' query itself does not check the print number.
''' </summary>
Public Class clsHPrintRyoMasList1
    Inherits clsHPrintRyoMasList

    '*********************************************************************************
    'クラス名        :clsHPrintRyoMasList1(料理(メイン)マスタ一覧表)
    '
    'クラス概要      :料理(メイン)マスタ一覧表　クラス
    '
    '備考            :
    '*********************************************************************************

#Region "定数"

    ''' <summary>
    ''' リスト位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_ryo
        row_start_header = 1                            'ヘッダー部の開始行
        ''' <summary>
        ''' The items row is 7, so rows 1 to 6 are free for the title (row 1), the print date (row
        ''' 2) and the nutrient name and unit rows (5 and 6) written by subOvrHeadItemSet.
        ''' </summary>
        row_start_item = row_start_header + 6           '項目名の行
        row_max = 45                                    '1ページの最大行数（＋項目分も含めて）
        row_del = 45                                    '削除行
        col_start = 1
        col_max = 12                                    '最終列行
        col_insatubi = col_max                          '印刷日の列位置
        ''' <summary>
        ''' Nutrient columns begin at 7, right after the six fixed columns that subOvrDataSet
        ''' writes, so six nutrients reach col_max 12. subOvrDataSet adds srt_idx to this value
        ''' directly, so data and headings line up only while eiyo_interval is 1.
        ''' </summary>
        eiyo_start = 7                                 '栄養価開始
        eiyo_interval = 1                               '栄養価項目間隔
    End Enum

#End Region


#Region "変数"


#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.new(prm_form)

    End Sub
#End Region

#Region "メソッド"

#Region "ベースイベント"

    ''' <summary>
    ''' Copies the bounds into pri_srtCdtn without checking their order, so a start above its end
    ''' goes into the Between clauses unchanged.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, _
                               ByVal prm_intDaiS As Integer, ByVal prm_intDaiE As Integer, _
                               ByVal prm_intShoS As Integer, ByVal prm_intShoE As Integer, _
                               ByVal prm_intRyoS As Integer, ByVal prm_intRyoE As Integer _
                               )
        '検索条件設定
        pri_srtCdtn.intYousiki = prm_intYousiki

        pri_srtCdtn.strRyoS.intDai = prm_intDaiS
        pri_srtCdtn.strRyoS.intSho = prm_intShoS
        pri_srtCdtn.strRyoS.intRyoNo = prm_intRyoS
        pri_srtCdtn.strRyoE.intDai = prm_intDaiE
        pri_srtCdtn.strRyoE.intSho = prm_intShoE
        pri_srtCdtn.strRyoE.intRyoNo = prm_intRyoE

    End Sub


    ''' <summary>
    ''' 既定データ取得前処理（派生先にて実装）
    ''' </summary>
    ''' <returns>処理結果 True:OK False:NG</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' This list needs no extra setup before the default data fetch, so the method returns
        ' True.
        Try
            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try

    End Function


    ''' <summary>
    ''' データ取得（派生先にて実装）
    ''' </summary>
    ''' <returns>取得データテーブル</returns>
    ''' <remarks>都度独自にSELECT、WHEREを実装した処理を記述</remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim strSQL As String
            Dim strWhere As String

            ' The WHERE part comes from the range in the base class, and the SELECT part from the
            ' selected nutrients; with no nutrients selected, strSQL is an empty string.
            strWhere = subSetSqlWhere()
            strSQL = subSetSqlSelect()

            ' The data kind p_Print20, the two SQL parts and pro_KozukeBase are passed to
            ' fncGetTblData, and the other arguments are left empty or Nothing.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print20, _
                                           strSQL, _
                                           strWhere, _
                                           "", _
                                           pro_KozukeBase, _
                                           "", _
                                           Nothing)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try
    End Function

    ''' <summary>
    ''' 出力帳票別ヘッダー項目設定処理（派生先にて実装）
    ''' </summary>
    ''' <remarks>項目数は都度異なるため実装は必ず行う(引数に取得できた情報を渡してある。
    ''' 不要なら無視して良い)</remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        '**************************************************************************
        '***************************  料理一覧  ***********************************
        '**************************************************************************
        Dim intDaiBefore As Integer = 0                         '大分類
        Dim intShoBefore As Integer = 0                         '小分類
        ' Holds the current large-category name. It is fetched only when the category changes, so
        ' later rows of that category reuse it, and a lookup that finds no row keeps the previous
        ' name.
        Dim strChouriKei As String = ""
        Dim strRyoBefore As Integer = 0                         '料理区分

        Try

            ' Writes nothing for any print number other than p_hRyoList.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_hRyoList
                    Dim i As Integer
                    Dim intCol As Integer
                    Dim intRow As Integer
                    Dim strHeadText As String       '見出し

                    For i = 0 To prm_dt.Rows.Count - 1
                        'ページを跨ぐ場合次ページへ
                        If pro_intRowCnt = pri_srtList.row_max Then
                            ' The break is tested before writing, so the record that would go past
                            ' row_max lands on the new page.
                            Call subNewPage("Sheet1")
                        End If

                        intCol = 1
                        ' The sheet row is the item row plus the running count: with
                        ' row_start_item 7, count 0 goes to row 7 and count 10 goes to row 17.
                        intRow = pri_srtList.row_start_item + pro_intRowCnt

                        ' intDaiBefore starts at 0, so the first record triggers the lookup unless
                        ' its category is 0; if categories alternate, the lookup repeats at each
                        ' change.
                        If intDaiBefore <> prm_dt.Rows(i)("調理形態大分類") Then
                            Dim strBuf As String
                            Dim clsDataTbl As DataTable

                            '調理形態大分類名称取得
                            strBuf = "調理形態大分類 =" & prm_dt.Rows(i)("調理形態大分類") & " and " & _
                                    "調理形態小分類 =0"
                            ' The name is read from the first M_調理形態 row with this large category
                            ' and small category 0.
                            clsDataTbl = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, _
                                                                 , _
                                                                 strBuf, _
                                                                 , _
                                                                 , _
                                                                 , _
                                                                 Nothing)
                            Try
                                If clsDataTbl.Rows.Count > 0 Then
                                    strChouriKei = clsDataTbl.Rows(0)("調理形態名")
                                End If
                            Finally
                                ' Disposed in Finally so the lookup table is released even when
                                ' reading 調理形態名 throws.
                                If Not clsDataTbl Is Nothing Then
                                    clsDataTbl.Dispose()
                                End If
                            End Try

                            intDaiBefore = prm_dt.Rows(i)("調理形態大分類")
                        End If

                        ' Column 1 joins the large-category name and the display name with a
                        ' hyphen, so "X" and "Y" give "X-Y".
                        strHeadText = strChouriKei & "-" & prm_dt.Rows(i)("調理形態表示名")

                        Call subDataItemSet(intCol, intRow, strHeadText)
                        intCol = intCol + 1

                        '料理区分名
                        Call subDataItemSet(intCol, intRow, prm_dt.Rows(i)("料理区分名").ToString)
                        intCol = intCol + 1

                        '材料名
                        Call subDataItemSet(intCol, intRow, prm_dt.Rows(i)("材料名").ToString)
                        intCol = intCol + 1

                        '料理番号
                        Call subDataItemSet(intCol, intRow, Integer.Parse(prm_dt.Rows(i)("料理番号")))
                        intCol = intCol + 1

                        '料理メモ
                        '調理形態大分類 =12 and 調理形態小分類 =6 and 料理番号 =2
                        Dim strBuf1 As String = _
                            "調理形態大分類 =" & prm_dt.Rows(i)("調理形態大分類") & " and " & _
                            "調理形態小分類 =" & prm_dt.Rows(i)("調理形態小分類") & " and " & _
                            "料理番号 =" & prm_dt.Rows(i)("料理番号")
                        ' strRyo ends as the allergy mark if any detail row of this dish has
                        ' either allergy flag equal to 1. It stays empty when the dish has no
                        ' detail rows or none is flagged.
                        Dim strRyo As String = ""
                        Dim clsDataTbl1 As DataTable
                        ' Details are looked up for each record by large category, small category
                        ' and dish number, which adds one query per printed row.
                        clsDataTbl1 = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei, , strBuf1, , , , Nothing)

                        Try
                            For j As Integer = 0 To clsDataTbl1.Rows().Count - 1
                                If clsDataTbl1.Rows(j)("アレルギーフラグ") = 1 OrElse clsDataTbl1.Rows(j)("複合食品アレルギーフラグ") = 1 Then
                                    strRyo = clsShard.pub_strAryMark
                                Else
                                    strRyo = ""
                                End If

                                ' The loop stops at the first flagged row; without this exit, a
                                ' later unflagged row would reset strRyo to empty.
                                If strRyo = clsShard.pub_strAryMark Then
                                    Exit For
                                End If
                            Next

                        Finally
                            If Not clsDataTbl1 Is Nothing Then
                                clsDataTbl1.Dispose()
                            End If
                        End Try

                        ' Column 5 receives either the mark or an empty string.
                        Call subDataItemSet(intCol, intRow, strRyo)

                        intCol = intCol + 1

                        '料理名
                        Call subDataItemSet(intCol, intRow, prm_dt.Rows(i)("料理名").ToString)
                        intCol = intCol + 1

                        '栄養価
                        If pro_intEiyoMax > 0 Then
                            Dim srt_idx As Integer
                            Dim int_deci_keta As Integer
                            Dim int_eiyo_no As Integer

                            ' Each selected nutrient is formatted with its own decimal places and
                            ' then read from the column named 栄養価 plus its no, so index 0 with no
                            ' 3 writes 栄養価3 into column 7.
                            For srt_idx = 0 To pro_intEiyoMax - 1
                                int_deci_keta = pro_srtEiyoInfo(srt_idx).deci_keta
                                Call subCellFormat(c_list_ryo.eiyo_start + srt_idx, intRow, _
                                                   c_list_ryo.eiyo_start + srt_idx, intRow, int_deci_keta)
                                int_eiyo_no = pro_srtEiyoInfo(srt_idx).no
                                subDataItemSet(c_list_ryo.eiyo_start + srt_idx, intRow, Double.Parse(prm_dt.Rows(i)("栄養価" & int_eiyo_no)))
                            Next
                        End If

                        ' The count goes up after the row is written, so the next page-break test
                        ' includes this row.
                        pro_intRowCnt += 1

                        '進捗バーカウントアップ
                        If fncPrgrsBarCountUp() = False Then
                            ' A False from the progress update ends the loop, and the remaining
                            ' records are not written.
                            Exit For
                        End If
                    Next

            End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try

    End Sub

    ''' <summary>
    ''' 印刷リスト設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetDataList()
        Try

            ' Only p_hRyoList loads a layout; for any other print number, pri_srtList keeps
            ' whatever it held before.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_hRyoList    '一覧表
                    'ヘッダー部の開始行「1」
                    pri_srtList.row_start_header = c_list_ryo.row_start_header
                    '項目名の行「7」
                    pri_srtList.row_start_item = c_list_ryo.row_start_item
                    '1ページの最大行数（＋項目分も含めて)「45」
                    pri_srtList.row_max = c_list_ryo.row_max
                    '削除行「45」
                    pri_srtList.row_del = c_list_ryo.row_del
                    '最終列行「12」
                    pri_srtList.col_max = c_list_ryo.col_max
                    '印刷日の列位置「12」
                    pri_srtList.col_insatubi = c_list_ryo.col_insatubi
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try
    End Sub

    ''' <summary>
    ''' 出力帳票別ヘッダー項目設定処理（派生先にて実装）
    ''' </summary>
    ''' <remarks>項目数は都度異なるため実装は必ず行う(引数に取得できた情報を渡してある。
    ''' 不要なら無視して良い)</remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim int_col, int_row As Integer

        Try

            'リスト設定
            subSetDataList()

            ' The layout loaded just above supplies every position used below, and it is also the
            ' only place where row_max and row_start_item are set for subOvrDataSet.
            int_row = pri_srtList.row_start_header

            'タイトル
            subHeadItemSetTitle(c_list_ryo.col_start, int_row, "")

            '印刷日付
            int_row += 1
            ' The print date goes on row 2 in column 12, the last column of the list.
            int_col = pri_srtList.col_insatubi
            subHeadItemSetPrintDate(int_col, int_row)

            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_hRyoList        '料理一覧
                    ' Three rows below the date, row 5 gets the nutrient names and row 6 their
                    ' units, starting at column 7 with one column per nutrient.
                    int_row += 3
                    subHeadItemSetEiyoNm(int_row, c_list_ryo.eiyo_start, c_list_ryo.eiyo_interval)
                    int_row += 1
                    subHeadItemSetEiyoTani(int_row, c_list_ryo.eiyo_start, c_list_ryo.eiyo_interval)
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try

    End Sub

#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' SQLSELECT句設定
    ''' </summary>
    ''' <remarks>SELECT句を設定した文字列(戻り値)</remarks>
    Protected Function subSetSqlSelect() As String
        Dim strRtn As String
        Dim strSQLMain As String

        Try
            strRtn = ""

            '栄養価
            If pro_intEiyoMax > 0 Then
                ' The per-person gram amount is taken from M_料理明細2 when 個付フラグ is 1 and from M_料理明細
                ' otherwise, with NULL treated as 0. It is passed together with the 熱損耗フラグ column
                ' and pro_sys_inf.netu to fncGetEiyokaSelectSql, which builds the SELECT for
                ' pro_srtEiyoInfo.
                strSQLMain = pro_clsDb.fncGetEiyokaSelectSql(pro_srtEiyoInfo, "(CASE WHEN (CASE WHEN M_料理明細.個付フラグ=1 THEN M_料理明細2.一人分量g1 ELSE M_料理明細.一人分量g1 END) IS NULL THEN 0 ELSE (CASE WHEN M_料理明細.個付フラグ=1 THEN M_料理明細2.一人分量g1 ELSE M_料理明細.一人分量g1 END) END)", "M_料理明細.熱損耗フラグ", pro_sys_inf.netu, True)

                strRtn = strSQLMain
            End If

            ' With no nutrients selected, an empty string is returned.
            Return strRtn


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                                     "")
        End Try
    End Function

#End Region

#End Region


End Class

#End Region
