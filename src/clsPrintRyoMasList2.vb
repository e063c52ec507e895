' Prints a dish master list, with one block per dish followed by its ingredient rows.
' subSetCondition stores the selection ranges, and fncOvrGetDataTable fetches the rows.
' subOvrDataSet walks the rows in order and groups consecutive rows that share the same 大分類, 小分類
' and 料理番号 keys. For each row, subGetDtInfo adds entries to the shared list pri_ListPrintInfo: one
' dish entry when the key changes, then one food entry. When the key changes, subPriOut lays the
' finished group out on the sheet and the list is cleared. pro_intRowCnt is the running row offset
' below row_start_item on the current page, and subPriOut advances it as it writes.
Imports AdvanceSoftware.VBReport7
''' <summary>
''' Derives from clsPrintRyoMasList and overrides its data fetch, header layout and data-set hooks.
''' The range fields, pri_srtList, the list buffer and the sheet helpers all come from the base
''' class.
''' </summary>
Public Class clsPrintRyoMasList2

    Inherits clsPrintRyoMasList

    '@Class Attribute@---------------------------------------------------------
    '   クラス名:   clsPrintRyoMasList2
    '   機能:       料理マスタ一覧を印刷する
    '--------------------------------------------------------------------------

#Region " 定数宣言 "

    ''' <summary>
    ''' Template layout in sheet rows and columns. Dish blocks start at row 6, and at most 40 rows
    ''' fit on a page. Nutrient columns begin at column 9 and advance by 1 for each nutrient. Column
    ''' 23 is both the print-date column and the right edge of the dish borders.
    ''' </summary>
    Private Enum c_list_ryosho
        row_start_header = 1
        row_start_header_m = 4
        row_start_item = 6
        row_max = 40
        row_del = 40
        col_start = 1
        col_max = 23
        col_insatubi = 23
        col_siji = 8
        col_hitori = 4
        col_netsu = 7
        col_kubun1 = 14
        col_kubun2 = 17
        eiyo_start = 9
        eiyo_interval = 1
    End Enum

#End Region

#Region " 変数 "
    ''' <summary>
    ''' Prefix written before the dish category name in column col_kubun1 on each dish row.
    ''' </summary>
    Protected Const pri_MONGON_KUBUN1 As String = "料理区分 : "
#End Region

#Region " コンストラクタ "
    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ </summary>
    ''' <param name="prm_form">
    '''     呼び出し元フォーム</param>
    ''' --------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)  'この行は残さなければなりません。

    End Sub
#End Region

#Region " メソッド "

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     各種条件をセット</summary>
    ''' --------------------------------------------------------------------
    Public Sub subSetCondition( _
                        ByVal prm_intYousiki As Integer, _
                        ByVal prm_intDaiS As Integer, _
                        ByVal prm_intDaiE As Integer, _
                        ByVal prm_intShoS As Integer, _
                        ByVal prm_intShoE As Integer, _
                        ByVal prm_intRyoS As Integer, _
                        ByVal prm_intRyoE As Integer _
                        )
        ' Only stores the values; nothing is checked here, so a start value above its end value is
        ' passed on unchanged. The S arguments fill the start key strRyoS and the E arguments fill
        ' the end key strRyoE, each with the same three parts.
        pri_srtCdtn.intYousiki = prm_intYousiki
        pri_srtCdtn.strRyoS.intDai = prm_intDaiS
        pri_srtCdtn.strRyoS.intSho = prm_intShoS
        pri_srtCdtn.strRyoS.intRyoNo = prm_intRyoS
        pri_srtCdtn.strRyoE.intDai = prm_intDaiE
        pri_srtCdtn.strRyoE.intSho = prm_intShoE
        pri_srtCdtn.strRyoE.intRyoNo = prm_intRyoE

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     印刷用データの抽出を行う関数 </summary>
    '''<returns>印刷データテーブル</returns>
    ''' --------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            ' subSetSqlWhere is a base-class function, and the filter text it returns is handed
            ' straight to the query below.
            Dim strWhere As String = subSetSqlWhere()

            ' Reads the print rows of kind p_Print22 using only the filter and pro_KozukeBase; the
            ' other text arguments are empty and the last is 0.
            Return pro_clsDb.fncGetTblData( _
                                    clsEnum.e_data_kind.p_Print22, _
                                    "", _
                                    strWhere, _
                                    "", _
                                    pro_KozukeBase, _
                                    "", _
                                    0 _
                                    )
        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            ' A ThrowException from further down gets this method added to its route and is
            ' rethrown; any other exception is wrapped in a new ThrowException naming this method.
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     印刷処理メイン（データセット） </summary>
    ''' --------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        '** ローカル変数宣言 **
        Dim intTblRecCnt As Integer = 0
        Dim intTblCnt As Integer = 0
        Dim strAryChouriShiji() As String   '調理指示文字列配列
        Dim intRecCnt As Integer          ' レコードカウンタ
        Dim srtRyoKey As srtRyoKey   '料理キー
        Dim srtPrintInfo As srtPrintInfo  '印刷データ
        Dim strOldDai As String = "" '前回の料理
        Dim strOldSho As String = "" '前回の料理
        Dim intPageCnt As Integer
        Dim intPrnRow As Integer

        ' Resets the working print entry before the loop. subGetDtInfo fills in its fields for
        ' each row.
        srtPrintInfo = Nothing
        ' Starts with a one-element instruction array, so the final subPriOut call has an array
        ' even when no row set a new one.
        ReDim strAryChouriShiji(0)
        Try
            ' Rows must arrive sorted by the three key columns, because a group ends as soon as
            ' the key differs from the previous row's key.
            For intRecCnt = 0 To prm_dt.Rows.Count - 1
                intPageCnt = 1
                intPrnRow = pri_srtList.row_start_item + pro_intRowCnt

                With prm_dt
                    ' srtRyoKey holds the previous row's key. If it matches, this row is another
                    ' ingredient of the same dish, so only a food entry is added below.
                    If (srtRyoKey.intDai = .Rows(intRecCnt).Item("調理形態大分類") _
                    And srtRyoKey.intSho = .Rows(intRecCnt).Item("調理形態小分類") _
                    And srtRyoKey.intRyoNo = .Rows(intRecCnt).Item("料理番号")) Then
                        '間のデータと判定
                        '同じデータで進めない。
                    Else
                        ' A 大分類 of 0 means no earlier group exists, so nothing is flushed on the
                        ' first row. Otherwise the previous dish's entries are printed with page
                        ' flag True, which keeps the remaining template rows in place.
                        If Not srtRyoKey.intDai = 0 Then
                            '料理名かな・区分名行 印刷
                            subPriOut(strAryChouriShiji, True)
                            ' Emptied after printing, so the next dish's entries start a fresh
                            ' block.
                            pri_ListPrintInfo.Clear()
                        End If

                        '料理データ
                        srtPrintInfo.intKbn = c_data_kbn.ryo

                        'データ 取得
                        subGetDtInfo(prm_dt, intRecCnt, srtRyoKey, srtPrintInfo)

                        ' The instruction text of the new dish's first row is converted by
                        ' fncGetNewLineText, with 32 as its second argument. The resulting array's
                        ' length is the number of instruction rows subPriOut reserves. Later rows
                        ' of the same dish do not change it.
                        ReDim strAryChouriShiji(0)
                        strAryChouriShiji = pro_clsCom.fncGetNewLineText(.Rows(intRecCnt).Item("調理指示").ToString, 32)
                    End If

                    '食品データ
                    srtPrintInfo.intKbn = c_data_kbn.shn
                    'データ 取得
                    Call subGetDtInfo(prm_dt, intRecCnt, srtRyoKey, srtPrintInfo)


                    '前回料理キー更新
                    srtRyoKey.intDai = .Rows(intRecCnt).Item("調理形態大分類")
                    ' Updating the key only after both entries are added means the next row
                    ' compares against this one.
                    srtRyoKey.intSho = .Rows(intRecCnt).Item("調理形態小分類")
                    srtRyoKey.intRyoNo = .Rows(intRecCnt).Item("料理番号")
                End With
                ' When fncPrgrsBarCountUp returns False, the method returns at once. The group
                ' collected so far is then never printed and the closing trim below is skipped.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next intRecCnt
            '食品印刷
            subPriOut(strAryChouriShiji, False)

        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     データリストを設定する </summary>
    ''' --------------------------------------------------------------------
    Private Sub subSetDataList()
        Try
            ' Copies the layout positions into pri_srtList, which subPriOut reads for row
            ' positions and page limits.
            pri_srtList.row_start_header = c_list_ryosho.row_start_header
            pri_srtList.row_start_item = c_list_ryosho.row_start_item
            pri_srtList.row_max = c_list_ryosho.row_max
            pri_srtList.row_del = c_list_ryosho.row_del
            pri_srtList.col_max = c_list_ryosho.col_max
            pri_srtList.col_insatubi = c_list_ryosho.col_insatubi
        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     ヘッダー部分の原紙位置情報を設定する </summary>
    ''' --------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim row As Integer
            Dim col As Integer

            ' Must run first, because the header steps below and later data output read
            ' pri_srtList.
            Call subSetDataList()

            '/-------------------------------------------------------
            ' 1行目
            '-------------------------------------------------------
            row = pri_srtList.row_start_header

            ' The title goes in column 1 of row_start_header, which is row 1.
            Call subHeadItemSetTitle(1, _
                                    row, _
                                    "")

            '/-------------------------------------------------------
            ' 2行目
            '-------------------------------------------------------
            row = pri_srtList.row_start_header + 1
            '印刷日時
            col = pri_srtList.col_insatubi
            ' The print date goes in row 2, column col_insatubi (23).
            Call subHeadItemSetPrintDate(col, row)

            '/-------------------------------------------------------
            ' 4行目
            '-------------------------------------------------------
            '栄養素名
            row = row + 2
            ' row becomes 2 + 2 = 4. Nutrient names start at column 9 with a step of 1, the same
            ' values as eiyo_start and eiyo_interval that subPriOut uses for the values.
            Call Me.subHeadItemSetEiyoNm(row, 9, 1)

            '/-------------------------------------------------------
            ' 5行目
            '-------------------------------------------------------
            '栄養素 単位
            row = row + 1
            ' Units go on row 5, directly under the nutrient names.
            Call Me.subHeadItemSetEiyoTani(row, 9, 1)

            '/-------------------------------------------------------
            ' 4行目
            '-------------------------------------------------------
            row = 4
            '熱損耗
            If pro_sys_inf.netu = False Then
                ' When the system heat-loss setting is off, the column 7 header on row 4 is
                ' overwritten with an empty string. This matches subPriOut, which writes "*" in
                ' that column only when the setting is on.
                Call subHeadItemSetItem(c_list_ryosho.col_netsu, row, "", False)
            End If


        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     レコードの値を取得する </summary>
    ''' --------------------------------------------------------------------
    Private Sub subGetDtInfo(ByVal prm_dt As System.Data.DataTable, ByVal prm_intRecCnt As Integer, ByVal prm_srtRyo As srtRyoKey, ByVal prm_srtPrintInfo As srtPrintInfo)

        ' Builds either a dish entry or a food entry, depending on intKbn, which the caller sets
        ' before each call. Each call appends at most one entry to pri_ListPrintInfo.
        Dim intCho_Dai As Integer = 0     '調理形態大分類
        Dim intCho_Sho As Integer = 0     '調理形態小分類
        Dim strChouriNm As String = ""    '調理形態名
        Dim strShokuNm As String = ""     '食品表示名
        Dim strSql As String
        Dim tblTemp As DataTable
        Try
            ' 料理の場合
            If prm_srtPrintInfo.intKbn = c_data_kbn.ryo Then
                ' Looks up the top-level cooking-form name: same 大分類 as the row, with 小分類 fixed at
                ' 0. The row value is concatenated directly into the filter text.
                strSql = "調理形態大分類 =" & prm_dt.Rows(prm_intRecCnt).Item("調理形態大分類") & " and " & _
                              "調理形態小分類 =" & "0"
                '調理形態名取得 調理形態からの表示名称を取得
                tblTemp = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, "", strSql, "", "", "", 0)


                Try
                    ' Only the first matching row is used. With no match the name stays empty, so
                    ' the stored name becomes just "-" plus the display name.
                    If tblTemp.Rows.Count > 0 Then
                        strChouriNm = tblTemp.Rows(0).Item("調理形態名")
                    End If

                Finally
                    ' Disposed in Finally, so the table is released even if reading the name
                    ' fails.
                    If tblTemp IsNot Nothing Then
                        tblTemp.Dispose()
                    End If
                End Try

                ' Example: base name "A" and display name "B" give "A-B". The caller's
                ' cooking-form prefix is added in front later, in subPriOut.
                prm_srtPrintInfo.strChouriNm = strChouriNm & "-" & prm_dt.Rows(prm_intRecCnt).Item("調理形態表示名").ToString()   '調理形態名
                prm_srtPrintInfo.intRyoNo = prm_dt.Rows(prm_intRecCnt).Item("料理番号").ToString         ' 料理コード
                prm_srtPrintInfo.strRyouriNm = prm_dt.Rows(prm_intRecCnt).Item("料理名").ToString       ' 料理名
                prm_srtPrintInfo.strHiragana = prm_dt.Rows(prm_intRecCnt).Item("料理名かな").ToString       ' 料理名かな
                prm_srtPrintInfo.strRyoKbn = prm_dt.Rows(prm_intRecCnt).Item("料理区分名").ToString  ' 料理区分名

                ' The dish entry is appended ahead of the food entries, which is what lets
                ' subPriOut treat the first list item as the block's header row.
                pri_ListPrintInfo.Add(prm_srtPrintInfo)

            End If

            ' 食品の場合
            If prm_srtPrintInfo.intKbn = c_data_kbn.shn Then
                ' Unlike the dish fields, these columns are assigned without ToString, so a null
                ' value causes a conversion error that the Catch below wraps.
                prm_srtPrintInfo.strKanri = prm_dt.Rows(prm_intRecCnt).Item("管理コード")

                prm_srtPrintInfo.srtShoku.intGun = prm_dt.Rows(prm_intRecCnt).Item("食品群")
                prm_srtPrintInfo.srtShoku.intCode = prm_dt.Rows(prm_intRecCnt).Item("食品コード")
                prm_srtPrintInfo.srtShoku.strEda = prm_dt.Rows(prm_intRecCnt).Item("食品枝番")
                prm_srtPrintInfo.strShokuNm = prm_dt.Rows(prm_intRecCnt).Item("呼び名")

                ' Rows flagged 個付 use the per-piece quantity; all others use 一人分量g1. The chosen
                ' quantity feeds both the nutrient calculation and the quantity total.
                If prm_dt.Rows(prm_intRecCnt).Item("個付フラグ") = True Then
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt).Item("個付一人分量g")  ' 個付一人分量
                Else
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt).Item("一人分量g1")    '一人分量
                End If

                prm_srtPrintInfo.strShiyouTani = prm_dt.Rows(prm_intRecCnt).Item("使用量単位名")     ' 使用量単位
                prm_srtPrintInfo.strKirikata = prm_dt.Rows(prm_intRecCnt).Item("切り方名")         ' 切り方名
                prm_srtPrintInfo.blnNetsuFlg = prm_dt.Rows(prm_intRecCnt).Item("熱損耗フラグ")     ' 熱損耗フラグ
                ' With no nutrients configured, dblEiyou is left as is. That is harmless, because
                ' subPriOut's nutrient loops then run zero times.
                If pro_intEiyoMax > 0 Then
                    ReDim prm_srtPrintInfo.dblEiyou(pro_intEiyoMax - 1)
                    ' Nutrient values are computed from the food key, the chosen quantity and both
                    ' heat-loss flags (row and system).
                    prm_srtPrintInfo.dblEiyou = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, prm_srtPrintInfo.srtShoku.intGun, prm_srtPrintInfo.srtShoku.intCode, prm_srtPrintInfo.srtShoku.strEda, prm_srtPrintInfo.dblHitoriBunG, prm_srtPrintInfo.blnNetsuFlg, pro_sys_inf.netu, "")
                End If

                ' Every data row adds exactly one food entry, including the row that also produced
                ' the dish entry.
                pri_ListPrintInfo.Add(prm_srtPrintInfo)

            End If
        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     印刷データを出力します。 </summary>
    ''' <param name="prm_strChouriShiji">
    '''     調理指示</param>
    ''' <param name="prmblnPgfg">
    '''     ページの場合 True</param>
    ''' --------------------------------------------------------------------
    Private Sub subPriOut(ByVal prm_strChouriShiji() As String, ByVal prmblnPgfg As Boolean)

        Dim dblEiyoTtl() As Double      '栄養素　合計
        Dim dblShiyouGTtl As Double     '使用量　合計
        Dim intRowCnt As Integer = 0
        Dim curCol As Integer
        Dim intTmp As Integer = 0
        curCol = 0
        Dim intRow As Integer = 0
        Dim strWk As String = ""
        dblShiyouGTtl = 0
        ' One running total per configured nutrient, summed over this block's food entries.
        ReDim dblEiyoTtl(pro_intEiyoMax - 1)
        Dim intPrnRowCnt As Integer
        Dim intSijiTtlRowCnt As Integer    '指示行数
        Dim lngRow As Long
        Dim srtPrintInfo As srtPrintInfo
        Dim i As Integer
        Dim strKnr As String
        Dim strFd As String
        Dim j As Integer
        Dim intEiyou As Integer
        Dim intKeta As Integer
        Dim k As Integer

        Try
            ' The instruction lines sit beside the food rows, starting one row below the dish row.
            ' The list count includes the dish entry, so the food count is intPrnRowCnt - 1.
            intSijiTtlRowCnt = prm_strChouriShiji.Length                         '調理指示行数取得
            intPrnRowCnt = pri_ListPrintInfo.Count                       '印刷食品数（料理含む）
            ' Example: 5 instruction lines and 3 foods (count 4) give 5 + 1 = 6 rows, then 7 with
            ' the total row. With 2 lines and 6 foods (count 7), the result is 7 rows, then 8.
            If intSijiTtlRowCnt >= intPrnRowCnt - 1 Then                    '指示行が食品数より大きい時は
                intRowCnt = intSijiTtlRowCnt + 1                '指示行数
            Else
                ' 食品が多い時はその行数
                intRowCnt = intPrnRowCnt
            End If
            ' 調理指示の前に一行空を出す
            intRowCnt = intRowCnt + 1
            '今回印刷の行数が１ページに入らない場合は、ページ変え
            If intRowCnt > c_list_ryosho.row_max Then
                If pro_intRowCnt > 0 Then
                    ' A page that is exactly full has no spare template rows to remove. Otherwise,
                    ' the rows from the current offset to row_start_item + row_del (6 + 40 = 46)
                    ' are deleted and the page is closed with a bottom border.
                    If pro_intRowCnt = pri_srtList.row_max Then
                        ' 下罫線削除が行数追加の時に欄外になる行があるので削除する
                    Else
                        Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)

                        '下罫線
                        Call subSetLineBottom(1, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                    End If
                    Call subNewPage("Sheet1")
                End If
                ' Runs from 41 to intRowCnt + 1. For a 45-row block that is 41 to 46, which
                ' inserts six copied rows.
                For lngRow = 41 To intRowCnt + 1
                    Call subRowInsertCopied(fncGetRowStart() + 44, fncGetRowStart() + 45)
                Next lngRow
            Else
                ' 行数追加
                If pro_intRowCnt + intRowCnt > pri_srtList.row_max Then
                    If pro_intRowCnt > 0 Then
                        If pro_intRowCnt = pri_srtList.row_max Then
                            ' 下罫線削除が行数追加の時に欄外になる行があるので削除する
                        Else
                            Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)

                            '下罫線
                            Call subSetLineBottom(1, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                        End If
                        Call subNewPage("Sheet1")
                    End If
                End If
            End If


            ' Each entry takes one row at row_start_item + pro_intRowCnt, so the dish row comes
            ' first and the food rows follow it in list order.
            For Each srtPrintInfo In pri_ListPrintInfo

                '料理名 料理番号
                If srtPrintInfo.intKbn = c_data_kbn.ryo Then
                    '印刷位置
                    intRow = pri_srtList.row_start_item + pro_intRowCnt
                    ' 指示文
                    For i = 0 To intSijiTtlRowCnt - 1
                        ' The first instruction line
                        ' goes one row below the dish row, in column col_siji.
                        intRow = intRow + 1
                        ' Instruction rows are written from the dish row's position before the
                        ' dish row itself, so they occupy rows r+1 to r+m, where r is the dish row
                        ' and m is the instruction count.
                        subDataItemSet(c_list_ryosho.col_siji, intRow, prm_strChouriShiji(i).ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))


                    Next i

                    ' Dish row layout: columns 1–3 merged for the cooking form, column 4 for the
                    ' dish number, columns 5–8 for the name, columns 9–13 for the kana, and
                    ' columns 14–16 for the category.
                    curCol = c_list_ryosho.col_start
                    intRow = pri_srtList.row_start_item + pro_intRowCnt
                    ' 調理形態名
                    strWk = pro_MONGON_CHOURI & srtPrintInfo.strChouriNm
                    subDataItemSet(curCol, intRow, strWk, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 結合　調理行
                    Call subMergeCells(curCol, intRow, curCol + 2, intRow)

                    ' 料理番号
                    curCol = curCol + 3
                    strWk = pro_MONGON_RYOURI & srtPrintInfo.intRyoNo
                    subDataItemSet(curCol, intRow, strWk, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 料理名 料理名かな
                    curCol = curCol + 1
                    subDataItemSet(curCol, intRow, srtPrintInfo.strRyouriNm, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    Call subMergeCells(curCol, intRow, curCol + 3, intRow)
                    Call subCellAlignHzn(curCol, intRow, curCol + 3, intRow, clsEnum.e_alm_hzn.left)
                    ' 料理かな　列位置 
                    curCol = 9
                    subDataItemSet(curCol, intRow, srtPrintInfo.strHiragana, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    Call subMergeCells(9, intRow, 13, intRow)
                    Call subCellAlignHzn(9, intRow, 13, intRow, clsEnum.e_alm_hzn.left)

                    ' 区分名
                    curCol = c_list_ryosho.col_kubun1
                    strWk = pri_MONGON_KUBUN1 & srtPrintInfo.strRyoKbn
                    subDataItemSet(curCol, intRow, strWk, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' マージ　区分
                    Call subMergeCells(c_list_ryosho.col_kubun1, intRow, 16, intRow)
                    Call subCellAlignHzn(c_list_ryosho.col_kubun1, intRow, 16, intRow, clsEnum.e_alm_hzn.left)

                    ' 罫線（料理間）
                    ' 下罫線
                    Call subSetLineBottom(1, c_list_ryosho.col_insatubi, intRow, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                End If

                '食品 
                If srtPrintInfo.intKbn = c_data_kbn.shn Then

                    ' Totals are accumulated before the row is written, so every food entry in the
                    ' block counts toward the total row.
                    dblShiyouGTtl = dblShiyouGTtl + srtPrintInfo.dblHitoriBunG

                    ' 栄養素計
                    For i = 0 To pro_intEiyoMax - 1
                        dblEiyoTtl(i) = dblEiyoTtl(i) + srtPrintInfo.dblEiyou(i)
                    Next i

                    ' 印刷位置
                    intRow = pri_srtList.row_start_item + pro_intRowCnt

                    curCol = c_list_ryosho.col_start
                    ' 管理番号
                    subDataItemSet(curCol, intRow, srtPrintInfo.strKanri, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 食品コード
                    curCol = curCol + 1
                    ' Example: group 1, code 23, branch "1" give "01-023-1". A branch of "_" is
                    ' dropped, giving "01-023".
                    strKnr = IIf(srtPrintInfo.srtShoku.strEda = "_", "", "-" & srtPrintInfo.srtShoku.strEda)
                    strFd = String.Format(String.Format("{0 :D2}", srtPrintInfo.srtShoku.intGun) & "-" & _
                                String.Format("{0 :D3}", srtPrintInfo.srtShoku.intCode) & _
                                strKnr)
                    subDataItemSet(curCol, intRow, strFd, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 食品名
                    curCol = curCol + 1
                    subDataItemSet(curCol, intRow, srtPrintInfo.strShokuNm, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 分量
                    curCol = curCol + 1
                    ' The quantity cell uses the same format call as the nutrient cells get with
                    ' deci_keta, here with 2.
                    subCellFormat(curCol, intRow, curCol, intRow, 2)
                    subDataItemSet(curCol, intRow, Double.Parse(srtPrintInfo.dblHitoriBunG), CType(1879048192, xlColor))

                    ' 使用量単位
                    curCol = curCol + 1
                    strWk = srtPrintInfo.strShiyouTani
                    subDataItemSet(curCol, intRow, strWk, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 切り方
                    curCol = curCol + 1
                    strWk = srtPrintInfo.strKirikata
                    subDataItemSet(curCol, intRow, strWk, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    ' 熱損耗
                    curCol = curCol + 1
                    ' The "*" appears only when both the system setting and this food's flag are
                    ' on.
                    If pro_sys_inf.netu Then
                        If srtPrintInfo.blnNetsuFlg Then
                            subDataItemSet(curCol, intRow, "*", False, CType(1879048192, xlColor), CType(1879048192, xlColor))  '熱損耗フラグあり
                        End If
                    End If

                    ' 栄養素
                    curCol = curCol + 2
                    ' Nutrient j goes in column 9 + j, not at curCol, so the nutrient columns line
                    ' up with the header written by subOvrHeadItemSet.
                    For j = 0 To pro_intEiyoMax - 1
                        intKeta = pro_srtEiyoInfo(j).deci_keta
                        subCellFormat(c_list_ryosho.eiyo_start + j, intRow, _
                                        c_list_ryosho.eiyo_start + j, intRow, intKeta)
                        intEiyou = pro_srtEiyoInfo(j).no
                        subDataItemSet(c_list_ryosho.eiyo_start + j, intRow, Double.Parse(srtPrintInfo.dblEiyou(j)), CType(1879048192, xlColor))
                    Next j
                End If
                ' Dish and food entries each advance the row offset by one.
                pro_intRowCnt = pro_intRowCnt + 1
            Next srtPrintInfo

            ' Pads past the last instruction line when instructions outnumber the foods. Example:
            ' 5 lines and 3 foods advance 4 rows in the loop, plus 5 - 3 = 2 more, so the total
            ' row lands right after the fifth line.
            If intSijiTtlRowCnt >= intPrnRowCnt - 1 Then
                pro_intRowCnt = pro_intRowCnt + (intSijiTtlRowCnt - (intPrnRowCnt - 1))
            End If
            ' 合計行の出力
            '印刷位置
            intRow = pri_srtList.row_start_item + pro_intRowCnt

            '使用量　合計
            subCellFormat(c_list_ryosho.col_hitori, intRow, c_list_ryosho.col_hitori, intRow, 2)
            ' The quantity total goes in column col_hitori (4), the column that holds each food's
            ' quantity.
            subDataItemSet(c_list_ryosho.col_hitori, intRow, Double.Parse(dblShiyouGTtl), CType(1879048192, xlColor))

            ' 栄養素　合計
            For k = 0 To pro_intEiyoMax - 1
                intKeta = pro_srtEiyoInfo(k).deci_keta
                subCellFormat(c_list_ryosho.eiyo_start + k, intRow, _
                                c_list_ryosho.eiyo_start + k, intRow, intKeta)
                intEiyou = pro_srtEiyoInfo(k).no
                ' Each nutrient total goes in column 9 + k and uses the same decimal setting as
                ' its per-food cells.
                subDataItemSet(c_list_ryosho.eiyo_start + k, intRow, Double.Parse(dblEiyoTtl(k)), CType(1879048192, xlColor))
            Next k
            ' 上罫線
            Call subSetLineTop(1, c_list_ryosho.col_insatubi, intRow, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), True)
            ' 下罫線
            Call subSetLineBottom(1, c_list_ryosho.col_insatubi, intRow, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
            ' Moves past the total row, so the next block starts directly beneath it.
            pro_intRowCnt = pro_intRowCnt + 1

            ' 改ページ用
            If Not prmblnPgfg Then
                '最後の行の下罫線
                If pro_intRowCnt <> pri_srtList.row_max Then
                    ' Only on the final call, and only when the page is not exactly full: the
                    ' unused template rows are removed, and a border is drawn under the last
                    ' written row across columns 1 to col_max.
                    Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)

                    '下罫線
                    Call subSetLineBottom(1, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                End If
            End If

        Catch tex As clsShard.ThrowException
            'スタックに現在の経路を追加
            tex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'このメソッドでスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


#End Region

End Class
