' Prints a dish master list on a FarPoint Spread sheet, one page per dish, each showing the dish
' header, its foods, its cooking instructions and nutrient totals. subSetCondition stores a key
' range, and fncOvrGetDataTable then fetches the matching rows. subOvrDataSet walks the rows and
' treats consecutive rows sharing the key (large class, small class, dish number) as one dish.
' subGetDtInfo adds a dish entry and one food entry per row to the shared pri_ListPrintInfo. On
' each key change subPriOut writes the collected entries to cells, sums the nutrients and clears
' nothing itself, so the caller clears the list. subOvrHeadItemSet fills the layout fields and
' writes the nutrient name and unit labels that subPriItemSetEiyoDt later fills with values.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
''' <summary>
''' Relies on inherited state: pri_srtCdtn for the search range, pri_srtList for layout rows,
''' pri_ListPrintInfo as the per-dish buffer, and pro_intRowCnt as the running food-row offset below
''' row_start_item.
''' </summary>
Public Class clsPrintRyoMasList3
    Inherits clsPrintRyoMasList

    '--------------------------------------------
    ' 列数
    '--------------------------------------------
    Private Enum c_list_ryosho As Integer
        ''' <summary>
        ''' Fixed sheet positions for this layout. The header starts at row 1, food rows at row 9,
        ''' and the page holds up to row 38 before extra rows are inserted. Nutrients occupy rows 31
        ''' onward in two column groups, starting at 12 and 16.
        ''' </summary>
        row_start_header = 1
        row_start_item = 9
        row_max = 38
        row_del = 38
        col_start = 1
        col_max = 18
        col_insatubi = 18
        col_chouri = 4
        row_chouri = 4
        col_ryouriNo = 2
        row_ryouriNo = 6
        col_ryouriNm = 4
        row_ryouriNm = 6
        col_shnSuu = 10
        row_shnSuu = 6
        col_kubun1 = 2
        col_kubun2 = 8
        row_kubun = 7
        col_shokucode = 1
        col_shokuNm = 2
        col_hitori = 6
        col_kirikata = 7
        col_netu = 9
        col_siji = 10
        '画像エリア
        col_gazou_str = 13
        col_gazou_end = 18
        row_gazou_str = 5
        row_gazou_end = 27
        '栄養素値
        col_eiyo1 = 12
        col_eiyo2 = 16
        row_eiyo_str = 31
    End Enum
    'A Col追加分表示用
    Private Const pri_EiyouSuu As Integer = 8

    ''' <summary>
    ''' Prefixed to the dish category name before it is stored in strRyoKbn.
    ''' </summary>
    Protected Const pri_MONGON_KUBUN As String = "料理区分："

    '--------------------------------------------
    ' コンストラクタ
    '--------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' Only passes the form to the base class; all layout values are set later by
        ' subSetDataList.
        MyBase.New(prm_form)

    End Sub


    ''' <summary>
    ''' 抽出条件を指定します。
    ''' </summary>
    ''' <param name="prm_intYousiki">献立表コード</param>
    ''' <param name="prm_intDaiS">開始大分類コード</param>
    ''' <param name="prm_intDaiE">終了大分類コード</param>
    ''' <param name="prm_intShoS">開始小分類コード</param>
    ''' <param name="prm_intShoE">終了小分類コード</param>
    ''' <param name="prm_intRyoS">開始料理番号</param>
    ''' <param name="prm_intRyoE">終了料理番号</param>
    ''' <remarks>キー：料理</remarks>
    Public Overloads Sub subSetCondition( _
            ByVal prm_intYousiki As Integer, _
            ByVal prm_intDaiS As Integer, ByVal prm_intDaiE As Integer, _
            ByVal prm_intShoS As Integer, ByVal prm_intShoE As Integer, _
            ByVal prm_intRyoS As Integer, ByVal prm_intRyoE As Integer)

        ' The start key and end key are stored as separate (large, small, dish number) triples,
        ' which the inherited WHERE builder reads.
        pri_srtCdtn.intYousiki = prm_intYousiki

        pri_srtCdtn.strRyoS.intDai = prm_intDaiS
        pri_srtCdtn.strRyoS.intSho = prm_intShoS
        pri_srtCdtn.strRyoS.intRyoNo = prm_intRyoS

        pri_srtCdtn.strRyoE.intDai = prm_intDaiE
        pri_srtCdtn.strRyoE.intSho = prm_intShoE
        pri_srtCdtn.strRyoE.intRyoNo = prm_intRyoE

    End Sub

#Region "オーバーライドするサブルーチン"

    ''' <summary>
    ''' データを取得してデータテーブルを返します。(オーバーライド)
    ''' </summary>
    ''' <returns>取得したデータテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try

            '抽出データセット用SQL文のWHERE句を設定
            Dim strWHERE As String = subSetSqlWhere()

            ' The WHERE text comes from subSetSqlWhere, built from pri_srtCdtn, so subSetCondition
            ' must run before this fetch.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print22, , strWHERE, , pro_KozukeBase, , )

        Catch objAppExp As clsShard.ThrowException
            ' A ThrowException already raised below gets this class and method appended to its
            ' route and is rethrown unchanged; any other exception is wrapped into a new
            ' ThrowException carrying the same location. Every method here follows this pattern.
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データセットを作成します。(オーバーライド)
    ''' </summary>
    ''' <param name="prm_dt">取得したデータテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Groups rows into dishes by comparing each row's key with the previous row's key held in
        ' srtCont. srtCont starts with intDai = 0, so the first row never flushes anything.
        Dim i As Integer = 0
        Dim intCnt As Integer = 0
        Dim intSyokuRyoCnt As Integer '食品量の取得データ数

        Dim srtCont As New srtRyoKey
        Dim srtPrint As New srtPrintInfo
        ' Holds the current dish's instruction lines, and is passed to subPriOut when that dish is
        ' flushed.
        Dim strChscGrp() As String = New String(0) {} '調理指示の列数

        Dim strChouriNm As String = ""
        Dim strChouriShimei As String = ""

        Try

            '指定されたデータ件数分処理を行う。
            For i = 0 To prm_dt.Rows.Count - 1

                '一行目
                '親料理番号を保持
                intSyokuRyoCnt = 1
                intCnt = pri_srtList.row_start_item + pro_intRowCnt


                ' The key matches the previous row, so this row is just another food of the same
                ' dish and only the food entry below is added.
                If srtCont.intDai = prm_dt.Rows(i)("調理形態大分類") And _
                   srtCont.intSho = prm_dt.Rows(i)("調理形態小分類") And _
                   srtCont.intRyoNo = prm_dt.Rows(i)("料理番号") Then

                    '料理のキーがブレークした時、料理データを出力
                Else

                    ' A nonzero intDai means a previous dish is buffered. It is printed with a
                    ' page break, and the buffer is cleared so the new dish starts with an empty
                    ' list.
                    If srtCont.intDai <> 0 Then
                        subPriOut(strChscGrp, True)
                        pri_ListPrintInfo.Clear()
                    End If
                    '料理情報取得
                    srtPrint.intKbn = c_data_kbn.ryo
                    ' Adds the dish entry first, so pri_ListPrintInfo holds one dish entry
                    ' followed by its foods. The instruction text is then split into strChscGrp,
                    ' and subPriOut writes one element per sheet row.
                    subGetDtInfo(prm_dt, i, srtCont, srtPrint)

                    'リセットする
                    ReDim strChscGrp(0)

                    '指示のセット
                    strChscGrp = pro_clsCom.fncGetNewLineText(prm_dt.Rows(i)("調理指示").ToString(), _
                                                                32)

                End If


                '詳細項目のセット
                '食品情報を取得
                srtPrint.intKbn = c_data_kbn.shn
                ' Every row, including the first row of a dish, also contributes a food entry.
                subGetDtInfo(prm_dt, i, srtCont, srtPrint)

                '料理番号をセット

                srtCont.intDai = prm_dt.Rows(i)("調理形態大分類")
                ' The key is saved only after both entries are recorded, so the next row is
                ' compared against this dish.
                srtCont.intSho = prm_dt.Rows(i)("調理形態小分類")
                srtCont.intRyoNo = prm_dt.Rows(i)("料理番号")

                ' A False result from the progress counter stops processing at once, and the dish
                ' still buffered is not printed.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            ' Prints the last dish without a page break, so no empty trailing page is started. If
            ' the table had no rows, this still runs with the one-element array and whatever the
            ' buffer holds.
            subPriOut(strChscGrp, False)

        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


#End Region

#Region "オーバーライド用サブ"
    ''' <summary>
    ''' Copies this layout's positions into pri_srtList, because inherited code and subPriOut read
    ''' the layout from there rather than from c_list_ryosho.
    ''' </summary>
    Private Sub subSetDataList()
        Try
            'データ情報の設定
            pri_srtList.row_start_header = 1
            pri_srtList.row_start_item = 9
            pri_srtList.row_max = 38
            pri_srtList.row_del = 38
            pri_srtList.col_max = 18
            pri_srtList.col_insatubi = 18

        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダーの項目情報を設定します。(オーバーライド)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Dim intRow As Integer

        Try

            'データ情報の設定
            subSetDataList()

            ' The title goes in row 1, column 1, and the print date goes one row lower in column
            ' 18.
            intRow = pri_srtList.row_start_header

            'タイトル
            subHeadItemSetTitle(1, intRow)

            'ヘッダー項目 印刷日
            intRow = pri_srtList.row_start_header + 1
            subHeadItemSetPrintDate(pri_srtList.col_insatubi, intRow)

            '栄養素名
            subPriHeadItemSetEiyoNm()

            '単位
            subPriHeadItemSetEiyoTani()

            '栄養素量 
            intRow = pri_EiyouSuu
            ' Only when heat-loss handling is off does this call subHeadItemSetItem, passing
            ' row_start_item (9) and pri_EiyouSuu (8).
            If pro_sys_inf.netu = False Then
                subHeadItemSetItem(c_list_ryosho.row_start_item, intRow)
            End If


        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' 料理情報記憶します。
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <param name="prm_intRecCnt">記録件数</param>
    ''' <param name="prm_srtRyo">コントロールキー</param>
    ''' <param name="prm_srtPrintInfo">出力保有情報</param>
    ''' <remarks>料理キーのすべての食品が対象</remarks>
    Private Sub subGetDtInfo( _
            ByVal prm_dt As DataTable, _
            ByVal prm_intRecCnt As Integer, _
            ByVal prm_srtRyo As srtRyoKey, _
            ByVal prm_srtPrintInfo As srtPrintInfo)

        Dim i As Integer = 0, intCnt As Integer = 0
        Dim strWhere As String = ""
        Dim strChouriNm As String = ""

        Dim dt As DataTable


        Try

            ' For a dish entry, the cooking-form name is looked up in the cooking-form master by
            ' the row's large class with small class 0.
            If prm_srtPrintInfo.intKbn = c_data_kbn.ryo Then

                '料理情報(料理名、栄養素之和)
                strWhere = "調理形態大分類 =" & prm_dt.Rows(prm_intRecCnt)("調理形態大分類") & _
                            " and " & "調理形態小分類 =0"
                dt = pro_clsDb.fncGetTblData( _
                                        clsEnum.e_data_kind.m_chouri, , strWhere, ,)

                '該当がある場合は設定
                Using dt
                    ' When the lookup finds nothing, strChouriNm stays empty and the label becomes
                    ' "-" plus the display name.
                    If dt.Rows.Count > 0 Then
                        strChouriNm = dt.Rows(0)("調理形態名")
                    End If
                End Using

                ' The label joins the master name and the row's display name. For example, "A" and
                ' "B" give "A-B".
                prm_srtPrintInfo.strChouriNm = strChouriNm & "-" & _
                            prm_dt.Rows(prm_intRecCnt)("調理形態表示名").ToString
                prm_srtPrintInfo.intRyoNo = prm_dt.Rows(prm_intRecCnt)("料理番号").ToString
                prm_srtPrintInfo.strRyouriNm = prm_dt.Rows(prm_intRecCnt)("料理名").ToString
                prm_srtPrintInfo.strImgFile = prm_dt.Rows(prm_intRecCnt)("イメージファイル名").ToString

                'ひらがな、料理区分を追加
                prm_srtPrintInfo.strHiragana = prm_dt.Rows(prm_intRecCnt)("料理名かな").ToString
                prm_srtPrintInfo.strRyoKbn = pri_MONGON_KUBUN & prm_dt.Rows(prm_intRecCnt)("料理区分名").ToString

                ' Each call adds exactly one entry, for either a dish or a food depending on
                ' intKbn.
                pri_ListPrintInfo.Add(prm_srtPrintInfo)
            End If

            '食品情報(食品コード、食品名、一人分量、栄養素、管理コード、
            '単価)
            If prm_srtPrintInfo.intKbn = c_data_kbn.shn Then

                ' For a food entry, these columns are read without null handling, so each food row
                ' must carry values in them.
                prm_srtPrintInfo.strKanri = prm_dt.Rows(prm_intRecCnt)("管理コード")
                prm_srtPrintInfo.srtShoku.intGun = prm_dt.Rows(prm_intRecCnt)("食品群")
                prm_srtPrintInfo.srtShoku.intCode = prm_dt.Rows(prm_intRecCnt)("食品コード")
                prm_srtPrintInfo.srtShoku.strEda = prm_dt.Rows(prm_intRecCnt)("食品枝番")

                prm_srtPrintInfo.strShokuNm = prm_dt.Rows(prm_intRecCnt)("呼び名")

                '２９年４月１日追加
                '個付一人分量の対応 2017/4/6
                '個付き一人分量のチェック
                If prm_dt.Rows(prm_intRecCnt)("個付フラグ") = True Then

                    ' When the per-piece flag is set, the per-piece portion replaces the normal
                    ' one-person amount. That amount is also the one used for the nutrient
                    ' calculation below.
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt)("個付一人分量g")
                Else
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt)("一人分量g1")
                End If
                prm_srtPrintInfo.strKirikata = prm_dt.Rows(prm_intRecCnt)("切り方名")

                prm_srtPrintInfo.blnNetsuFlg = prm_dt.Rows(prm_intRecCnt)("熱損耗フラグ")

                ' Nutrient values are computed only when nutrients are configured. They come from
                ' the food group, code, branch, portion and heat-loss flags, and each entry gets
                ' an array of pro_intEiyoMax values.
                If pro_intEiyoMax > 0 Then
                    ReDim prm_srtPrintInfo.dblEiyou(pro_intEiyoMax - 1)
                    prm_srtPrintInfo.dblEiyou = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, _
                                                prm_srtPrintInfo.srtShoku.intGun, _
                                                prm_srtPrintInfo.srtShoku.intCode, _
                                                prm_srtPrintInfo.srtShoku.strEda, _
                                                prm_srtPrintInfo.dblHitoriBunG, _
                                                prm_srtPrintInfo.blnNetsuFlg, _
                                                pro_sys_inf.netu)
                End If
                pri_ListPrintInfo.Add(prm_srtPrintInfo)

            End If


        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' 料理情報を出力します。
    ''' </summary>
    ''' <param name="prm_strChouriShiji">調理指示配列</param>
    ''' <param name="prmblnPgfg">改頁KEY</param>
    ''' <remarks></remarks>
    Private Sub subPriOut( _
        ByVal prm_strChouriShiji() As String, _
        ByVal prmblnPgfg As Boolean)

        ' Prints one buffered dish. It writes the dish header cells, then one row per food
        ' starting at row_start_item plus pro_intRowCnt, then the instruction lines, then the
        ' nutrient totals.
        Dim i As Integer = 0, intCntFlg As Integer = 0
        Dim intRow As Integer = 0   '出力行
        Dim intCol As Integer = 0   '表示列
        Dim strRyoNo As String = ""

        Dim dblEiyouSum As Double = 0

        '栄養素を保存
        Dim dblEiyou() As Double = New Double(pro_intEiyoMax - 1) {}

        Dim intData As Integer = 0
        Dim lngRow As Long

        Dim intSprRowCt As Integer  '調理指示行数
        Dim intPriRowCt As Integer  '実印刷行数


        Try


            '-----------------------------------------
            '行数取得
            '-----------------------------------------
            '調理指示行数
            intSprRowCt = prm_strChouriShiji.Length '列数

            '実印刷行数
            intPriRowCt = pri_ListPrintInfo.Count

            ' intPriRowCt minus 1 is the food count, because the buffer holds one dish entry.
            ' intData is the larger of the food count and the instruction line count. For example,
            ' 5 foods and 7 instruction lines give 7.
            If intSprRowCt >= intPriRowCt - 1 Then
                intData = intSprRowCt
            Else
                intData = intPriRowCt - 1
            End If


            '行の挿入
            If intData > 38 Then

                ' When more than 38 lines are needed, one copied row is inserted for each line
                ' beyond 38. For example, intData 41 gives 3 insertions, each placed relative to
                ' fncGetRowStart.
                For lngRow = c_list_ryosho.row_del + 1 To intData
                    subRowInsertCopied(fncGetRowStart + (c_list_ryosho.row_del + 6), fncGetRowStart + (c_list_ryosho.row_del + 7))
                Next
            End If


            '印刷データ抽出
            For Each objData As srtPrintInfo In pri_ListPrintInfo

                ' The dish entry fills the fixed header cells in rows 4 to 7.
                If objData.intKbn = c_data_kbn.ryo Then
                    '料理情報出力

                    '料理出力位置を指定
                    subDataItemSet(c_list_ryosho.col_chouri, c_list_ryosho.row_chouri, objData.strChouriNm.ToString, False)


                    ' The dish number is shown with the inherited pro_MONGON_RYOURI prefix.
                    strRyoNo = pro_MONGON_RYOURI & objData.intRyoNo.ToString

                    '料理データを設定
                    subDataItemSet(c_list_ryosho.col_ryouriNo, c_list_ryosho.row_ryouriNo, strRyoNo, False)

                    subDataItemSet(c_list_ryosho.col_ryouriNm, c_list_ryosho.row_ryouriNm, objData.strRyouriNm, False)

                    '料理区分を追加 2011/4/21
                    subDataItemSet(c_list_ryosho.col_shnSuu, c_list_ryosho.row_shnSuu, objData.strRyoKbn, False)
                    ' The kana name goes under the dish number in row 7. The image fills the block
                    ' from column 13, row 5 to column 18, row 27.
                    subDataItemSet(c_list_ryosho.col_kubun1, c_list_ryosho.row_kubun, objData.strHiragana, False)


                    '画像設定 2012/2/16
                    subDataItemSetImageRyori(c_list_ryosho.col_gazou_str, c_list_ryosho.row_gazou_str, c_list_ryosho.col_gazou_end, c_list_ryosho.row_gazou_end, objData.strImgFile)


                End If

                '食品情報取得タイミング
                If objData.intKbn = c_data_kbn.shn Then

                    ' Each food's values are added into the dish totals that subPriItemSetEiyoDt
                    ' prints.
                    For i = 0 To pro_intEiyoMax - 1
                        dblEiyou(i) += objData.dblEiyou(i)
                    Next

                    '食品情報表示開始位置を設定
                    intRow = pri_srtList.row_start_item + pro_intRowCnt

                    '----------------------------
                    '食品番号
                    '----------------------------
                    intCol = c_list_ryosho.col_shokucode
                    '表示フォーマット「00-0000-0」
                    Dim strEda As String = IIf(objData.srtShoku.strEda = "_", "", "-" & objData.srtShoku.strEda)
                    ' The food code is written as a 2-digit group, a dash and a 3-digit code, with
                    ' "-" and the branch appended unless the branch is "_". For example, group 1,
                    ' code 45 and branch "_" give "01-045".
                    Dim strPri As String = String.Format(String.Format("{0 :D2}", objData.srtShoku.intGun) & "-" & _
                                            String.Format("{0 :D3}", objData.srtShoku.intCode) & strEda)
                    subDataItemSet(intCol, intRow, strPri, False)

                    '----------------------------
                    '食品名
                    '----------------------------
                    intCol = c_list_ryosho.col_shokuNm
                    subDataItemSet(intCol, intRow, objData.strShokuNm, False)

                    '----------------------------
                    '一人分量
                    '----------------------------
                    intCol = c_list_ryosho.col_hitori

                    '単位色は、固定
                    subCellFormat(intCol, intRow, intCol, intRow, 2)

                    ' The amount cell is first formatted with 2 decimal digits, and the value is
                    ' then written as a number, not as text.
                    subDataItemSet(intCol, intRow, Double.Parse(objData.dblHitoriBunG))
                    intCol += 1

                    '----------------------------
                    '切方名称
                    '----------------------------
                    intCol = c_list_ryosho.col_kirikata
                    ' strRyoNo is reused here for the cutting-style name.
                    strRyoNo = objData.strKirikata
                    subDataItemSet(intCol, intRow, strRyoNo, False)

                    '熱損耗 
                    intCol = c_list_ryosho.col_netu
                    ' The "*" heat-loss marker is written only when the system setting and the
                    ' food's own flag are both set.
                    If pro_sys_inf.netu Then
                        If objData.blnNetsuFlg Then
                            subDataItemSet(intCol, intRow, "*", False)
                        End If
                    End If

                    ' Moves the next food, and the next dish on the same page, one row down.
                    pro_intRowCnt = pro_intRowCnt + 1

                End If

            Next

            '調理指示
            intRow = pri_srtList.row_start_item
            ' Instruction lines always start at row_start_item, in column 10, independent of
            ' pro_intRowCnt.
            For i = 0 To intSprRowCt - 1
                subDataItemSet(c_list_ryosho.col_siji, intRow, prm_strChouriShiji(i).ToString, False)
                intRow += 1
            Next

            '栄養素の出力
            If intSprRowCt >= intPriRowCt - 1 Then
                ' When instructions are at least as long as the food list, the row counter is
                ' advanced by the difference. The dish then takes max(foods, lines) rows in total.
                ' For example, 5 foods and 8 lines give 5 plus 3.
                pro_intRowCnt += (intSprRowCt - (intPriRowCt - 1))
            End If

            subPriItemSetEiyoDt(dblEiyou)


            '改ページ処理
            If prmblnPgfg Then
                ' Used for every dish except the last, which subOvrDataSet passes with False.
                subNewPage("Sheet1")
            End If


        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' 栄養素名を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPriHeadItemSetEiyoNm()

        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim i As Integer

        Try
            '栄養素の設定がない場合、終了
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            '栄養素名
            For i = 0 To pro_intEiyoMax - 1

                ' Nutrient names 0 to 7 go down column 12 from row 31. From index 8 they restart
                ' at row 31 in column 16. For example, index 9 lands at row 32, column 16.
                If i = 0 Then
                    intRow = 31
                    intCol = 12

                ElseIf i = 8 Then
                    intRow = 31
                    intCol = 16

                End If

                subHeadItemSetEiyoNm(intCol, intRow, pro_srtEiyoInfo(i).name, i)
                intRow += 1
            Next


        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 栄養素の単位を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPriHeadItemSetEiyoTani()

        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim i As Integer

        Try
            '栄養素の設定がない場合、終了
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            '栄養素単位
            For i = 0 To pro_intEiyoMax - 1
                ' Units use the same row pattern as the names, in column 15 for the first eight
                ' nutrients and column 18 for the rest.
                If i = 0 Then
                    intRow = 31
                    intCol = 15

                ElseIf i = 8 Then
                    intRow = 31
                    intCol = 18

                End If

                subHeadItemSetEiyoTani(intCol, intRow, pro_srtEiyoInfo(i).tani, i)

                intRow += 1
            Next

        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' 栄養素の値を設定します。
    ''' </summary>
    ''' <param name="prmdblEiyouSum">栄養素総量</param>
    ''' <remarks></remarks>
    Private Sub subPriItemSetEiyoDt(ByVal prmdblEiyouSum() As Double)

        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim i As Integer, intColumn As Integer


        Try
            '栄養素の設定がない場合、終了
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            '栄養素値
            For i = 0 To pro_intEiyoMax - 1

                ' Totals use the same rows as their names, in column 14 and then column 17 from
                ' index 8.
                If i = 0 Then
                    intRow = 31
                    intCol = 14
                ElseIf i = 8 Then
                    intRow = 31
                    intCol = 17

                End If

                ' Each total cell is formatted with that nutrient's own decimal digit count before
                ' the value is written.
                Dim intDeciKeta As Integer = pro_srtEiyoInfo(i).deci_keta
                subCellFormat(intCol, intRow, intCol, intRow, intDeciKeta)
                intColumn = pro_srtEiyoInfo(i).no
                subDataItemSet(intCol, intRow, Double.Parse(prmdblEiyouSum(i)))

                intRow = intRow + 1
            Next


        Catch objAppExp As clsShard.ThrowException
            objAppExp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region
End Class
