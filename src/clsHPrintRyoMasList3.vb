''' <summary>
''' Builds a per-dish recipe sheet on top of clsHPrintRyoMasList: fncOvrGetDataTable fetches the
''' rows, subOvrHeadItemSet fills the fixed header (title, print date, nutrient names and units),
''' and subOvrDataSet walks the rows. While walking, it groups them by large category, small
''' category and dish number into pri_ListPrintInfo through subGetDtInfo. Each finished group is
''' handed to subPriOut, which writes the dish header, the food rows, the wrapped cooking
''' instructions and the nutrient totals, then starts a new page for every group except the last.
''' The cell layout comes from c_list_ryosho, copied into pri_srtList by subSetDataList, and food
''' rows advance through the shared pro_intRowCnt counter.
''' </summary>
Public Class clsHPrintRyoMasList3
    Inherits clsHPrintRyoMasList

    '料理書
    Private Enum c_list_ryosho
        ''' <summary>
        ''' Header block starts on row 1, and food rows start on row 9, so the row above them (8) is
        ''' the column heading row that subOvrHeadItemSet edits.
        ''' </summary>
        row_start_header = 1
        row_start_item = 9
        ''' <summary>
        ''' When a dish needs more rows than row_max (food rows or instruction lines), subPriOut
        ''' inserts extra template rows.
        ''' </summary>
        row_max = 38
        row_del = 38
        col_start = 1
        col_max = 18
        ''' <summary>
        ''' Print date goes in the last column (18), one row below the title row.
        ''' </summary>
        col_insatubi = 18

        col_chouri = 4 '調理
        row_chouri = 4

        col_ryouriNo = 2 '料理番号
        row_ryouriNo = 6

        col_ryouriNm = 4 '料理名
        row_ryouriNm = 6

        col_shnSuu = 10 '食品数
        row_shnSuu = 6

        col_kubun1 = 2 '区分Ⅰ：
        col_kubun2 = 8
        row_kubun = 7
        col_kubun3 = 10 '材料名
        row_kubun3 = 7

        col_shokucode = 1 '食品番号
        col_shokuNm = 2 '呼び名
        col_hitori = 6 '一人分量ｇ
        col_kirikata = 7 '切り方
        col_netu = 9 '加熱損耗
        col_siji = 10 '調理指示

        col_gazou_str = 13 '画像開始
        col_gazou_end = 18 '画像終了
        row_gazou_str = 5 '画像開始
        row_gazou_end = 27 '画像終了

        ''' <summary>
        ''' Nutrients occupy two column groups starting on row 31. Indexes 0–7 have names in column
        ''' 12, values in 14 and units in 15. Index 8 onward has names in 16, values in 17 and units
        ''' in 18.
        ''' </summary>
        col_eiyo1 = 12
        col_eiyo2 = 16
        row_eiyo_str = 31
    End Enum

    ''' <summary>
    ''' Matches the eight nutrients per column group that the nutrient layout methods split on with
    ''' the literal 8.
    ''' </summary>
    Private Const pri_EiyouSuu As Integer = 8
    ''' <summary>
    ''' Prefix put before the dish category name (区分Ⅰ) and the material name (区分Ⅱ) in subGetDtInfo.
    ''' </summary>
    Protected Const pri_MONGON_KUBUN As String = "区分Ⅰ："
    Protected Const pri_MONGON_KUBUN3 As String = "区分Ⅱ："
    '****************************************************************
    '処理：コンストラクタ
    '機能：メンバ変数の初期化
    '引数：クラス名
    '戻値：なし
    '****************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Copies the form number and the start/end bounds of large category, small category and dish
    ''' number into pri_srtCdtn as given, with no ordering check between start and end.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, ByVal prm_intDaiS As Integer, ByVal prm_intDaiE As Integer, ByVal prm_intShoS As Integer, ByVal prm_intShoE As Integer, ByVal prm_intRyoS As Integer, ByVal prm_intRyoE As Integer)
        pri_srtCdtn.intYousiki = prm_intYousiki
        pri_srtCdtn.strRyoS.intDai = prm_intDaiS
        pri_srtCdtn.strRyoS.intSho = prm_intShoS
        pri_srtCdtn.strRyoS.intRyoNo = prm_intRyoS
        pri_srtCdtn.strRyoE.intDai = prm_intDaiE
        pri_srtCdtn.strRyoE.intSho = prm_intShoE
        pri_srtCdtn.strRyoE.intRyoNo = prm_intRyoE
    End Sub

    '****************************************************************
    '機能：初期処理（個別）
    '返り値：実行結果=True、実行中断=False
    '機能説明：必要があれば継承クラスでコーディングする
    '****************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Return True
        Catch exths As clsShard.ThrowException
            ' An already-wrapped exception gets this class and method appended to its route and is
            ' rethrown. Any other exception is wrapped in clsShard.ThrowException with the same
            ' location, so callers only see that type. Every method below follows this pattern.
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    '****************************************************************
    '機能：印刷に必要なデータをテーブルから取得・編集
    '返り値：DataTable:対象のデータが格納されたテーブル
    '引き数：なし
    '機能説明：
    '****************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strWhere As String
            strWhere = subSetSqlWhere()
            ' subOvrDataSet groups by key breaks, so the rows of one dish must arrive adjacent. If
            ' a dish's rows were split, the dish would print as two sheets.
            Return (pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print22, , strWhere, , CStr(pro_KozukeBase)))
        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Function


    '****************************************************************
    '機能：データ登録（個別）
    '返り値：なし
    '引数：prm_dt as System.Data.DataTable DB読み込みデータの設定されたDataTable
    '機能説明：
    '****************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        ' Starts with all key fields at zero. A zero large category is read as "no previous dish",
        ' so nothing is flushed before the first group.
        Dim udtBefKey As New srtRyoKey
        Dim intNowDai As Integer = 0
        Dim intNowSho As Integer = 0
        Dim udtPrintInfo As New srtPrintInfo
        ' Holds the wrapped cooking-instruction lines of the current dish until that dish is
        ' flushed.
        Dim strRyoTrtNw(0) As String
        Dim strChouNm As String = ""
        Dim strKubun3 As String = ""
        Dim intCol As Integer
        Dim intRow As Integer
        Dim i As Integer

        Try
            For i = 0 To prm_dt.Rows.Count - 1
                intCol = 1
                intRow = pri_srtList.row_start_item + pro_intRowCnt

                ' Same large category, small category and dish number as the previous row means
                ' the row only adds another food to the current dish.
                If udtBefKey.intDai = prm_dt.Rows(i).Item("調理形態大分類") And udtBefKey.intSho = prm_dt.Rows(i).Item("調理形態小分類") _
                                And udtBefKey.intRyoNo = prm_dt.Rows(i).Item("料理番号") Then
                    'Ryoのキーブレーク
                Else
                    ' A new key means the previous dish is complete. It is printed with a page
                    ' break, and the list is emptied so its entries do not leak into the next
                    ' dish.
                    If udtBefKey.intDai <> 0 Then
                        subPriOut(strRyoTrtNw, True)
                        pri_ListPrintInfo.Clear()
                    End If
                    ' 料理情報の取得
                    udtPrintInfo.intKbn = c_data_kbn.ryo
                    ' Adds one dish-level entry to pri_ListPrintInfo. That entry comes first, so
                    ' the list for a dish always holds 1 dish entry plus one entry per food row.
                    subGetDtInfo(prm_dt, i, udtBefKey, udtPrintInfo)
                    ReDim strRyoTrtNw(0)
                    ' Instructions are taken from the first row of each dish only and split into
                    ' lines by fncGetNewLineText with 32 as the width argument. The number of
                    ' lines decides how many instruction rows subPriOut writes.
                    strRyoTrtNw = pro_clsCom.fncGetNewLineText(prm_dt.Rows(i).Item("調理指示").ToString(), 32)
                End If

                '食品情報の取得
                udtPrintInfo.intKbn = c_data_kbn.shn
                ' Runs for every row, including the dish's first row, so each data row yields
                ' exactly one food entry.
                subGetDtInfo(prm_dt, i, udtBefKey, udtPrintInfo)

                ' ブレークキーの更新
                udtBefKey.intDai = CInt(prm_dt.Rows(i).Item("調理形態大分類"))
                udtBefKey.intSho = CInt(prm_dt.Rows(i).Item("調理形態小分類"))
                udtBefKey.intRyoNo = CInt(prm_dt.Rows(i).Item("料理番号"))

                ' If the progress step returns False, processing stops immediately and the dish in
                ' progress is never printed.
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

            ' The last dish is flushed outside the loop and without a page break, so no empty
            ' trailing page is added.
            subPriOut(strRyoTrtNw, False)

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    '****************************************************************
    '機能：帳票７を使用して印刷処理（個別）
    '返り値：なし
    '機能説明：pobj_PrintDocumentオブジェクトを使用して印刷データを設定、印刷処理する
    '****************************************************************
    Private Sub subSetDataList()
        Try
            pri_srtList.row_start_header = c_list_ryosho.row_start_header
            pri_srtList.row_start_item = c_list_ryosho.row_start_item
            pri_srtList.row_max = c_list_ryosho.row_max         '行数
            pri_srtList.row_del = c_list_ryosho.row_del         '行数

            pri_srtList.col_max = c_list_ryosho.col_max        '桁数
            pri_srtList.col_insatubi = c_list_ryosho.col_insatubi
        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    '****************************************************************
    '処理：帳票オープン設定上書（固有）
    '機能：
    '引数：なし
    '戻値：なし
    '機能説明：必要があればオーバーライド
    '****************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            ' Must run first: every later position in this method and in subOvrDataSet reads
            ' pri_srtList.
            subSetDataList()

            Dim intCol As Integer
            Dim intRow As Integer

            ' 印刷日付の設定
            intRow = pri_srtList.row_start_header
            ' Title cell at column 1 of the first header row, written with empty text.
            subHeadItemSetTitle(1, intRow, "")

            intRow = pri_srtList.row_start_header + 1
            intCol = pri_srtList.col_insatubi
            subHeadItemSetPrintDate(intCol, intRow)

            '栄養素名の設定
            subPriHeadItemSetEiyoNm()

            '単位の設定
            subPriHeadItemSetEiyoTani()

            ' Heading row directly above the food rows (9 − 1 = 8).
            intRow = c_list_ryosho.row_start_item - 1
            ' Without heat-loss handling the heat-loss heading (column 9) is blanked, matching the
            ' food rows, which then get no "*" mark.
            If pro_sys_inf.netu = False Then
                '食ロス以外は空白
                subHeadItemSetItem(c_list_ryosho.col_netu, intRow, "", False)
            End If


        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''****************************************************************
    ''機能：印刷データ編集
    ''返り値：なし
    ''引き数：prm_dt as System.Data.DataTable:元となるデータテーブル
    ''        prm_intRecCnt as Integer:現在のレコード位置
    ''        prm_srtKey as sturctureKey:intRyoは材料番号
    ''        prm_srtPrintInfo as sturctureKey:印刷に必要な情報
    ''機能説明：
    ''****************************************************************
    Private Sub subGetDtInfo(ByVal prm_dt As System.Data.DataTable, _
                            ByVal prm_intRecCnt As Integer, _
                            ByVal prm_srtRyo As srtRyoKey, _
                            ByVal prm_srtPrintInfo As srtPrintInfo)

        Dim intCntNw As Integer = 0
        Dim intSubCnt As Integer = 0
        Dim strCodeNow As String = ""
        Dim strSikiMei As String = ""


        Try
            ' The caller sets intKbn before the call, so each call builds either a dish entry or a
            ' food entry, never both.
            If prm_srtPrintInfo.intKbn = c_data_kbn.ryo Then
                '料理データ

                '料理区分の取得
                Dim strSql As String = "調理形態大分類 =" & prm_dt.Rows(prm_intRecCnt).Item("調理形態大分類") & " and " & "調理形態小分類 =0"
                ' Looks up the large category's own name via the master row whose small category
                ' is 0.
                Using tblOBJ As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, , strSql)
                    If tblOBJ.Rows.Count > 0 Then
                        ' If no master row is found, strSikiMei stays empty.
                        strSikiMei = tblOBJ.Rows(0).Item("調理形態名")
                    End If
                End Using
                ' Example: a category name A and display name B give "A-B". With no master row the
                ' result is "-B".
                prm_srtPrintInfo.strChouriNm = strSikiMei + "-" + prm_dt.Rows(prm_intRecCnt).Item("調理形態表示名").ToString
                prm_srtPrintInfo.intRyoNo = CInt(prm_dt.Rows(prm_intRecCnt).Item("料理番号").ToString)
                prm_srtPrintInfo.strRyouriNm = prm_dt.Rows(prm_intRecCnt).Item("料理名").ToString
                prm_srtPrintInfo.strImgFile = prm_dt.Rows(prm_intRecCnt).Item("イメージファイル名").ToString
                prm_srtPrintInfo.strHiragana = prm_dt.Rows(prm_intRecCnt).Item("料理名かな").ToString
                prm_srtPrintInfo.strRyoKbn = pri_MONGON_KUBUN + prm_dt.Rows(prm_intRecCnt).Item("料理区分名").ToString
                prm_srtPrintInfo.strZairyoKbn = pri_MONGON_KUBUN3 + prm_dt.Rows(prm_intRecCnt).Item("材料名").ToString
                ' Entries are appended in row order, which is the order subPriOut prints them in.
                pri_ListPrintInfo.Add(prm_srtPrintInfo)
            End If

            If prm_srtPrintInfo.intKbn = c_data_kbn.shn Then
                '食品データ
                prm_srtPrintInfo.strKanri = prm_dt.Rows(prm_intRecCnt).Item("管理コード")
                prm_srtPrintInfo.srtShoku.intGun = prm_dt.Rows(prm_intRecCnt).Item("食品群")
                prm_srtPrintInfo.srtShoku.intCode = prm_dt.Rows(prm_intRecCnt).Item("食品コード")
                prm_srtPrintInfo.srtShoku.strEda = prm_dt.Rows(prm_intRecCnt).Item("食品枝番")


                'アレルギー対象食品のマーク取得
                Dim strMarkSQL As String = "調理形態大分類 =" & prm_dt.Rows(prm_intRecCnt).Item("調理形態大分類") & " and " & "調理形態小分類 =" & prm_dt.Rows(prm_intRecCnt).Item("調理形態小分類") & " and " & "料理番号 =" & prm_dt.Rows(prm_intRecCnt).Item("料理番号")
                Dim strMark As String = ""
                ' Fetches every ingredient line of the same dish to find this food's allergy
                ' flags.
                Using dtbl As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei, , strMarkSQL)
                    Dim k As Integer
                    For k = 0 To dtbl.Rows.Count - 1
                        ' Matches on food group and food code only; the branch number is not
                        ' compared. If several lines match, the last one decides the mark.
                        If dtbl.Rows(k).Item("食品群") = prm_dt.Rows(prm_intRecCnt).Item("食品群") And dtbl.Rows(k).Item("食品コード") = prm_dt.Rows(prm_intRecCnt).Item("食品コード") Then
                            ' Either flag equal to 1 gives the allergy mark; otherwise a
                            ' full-width space keeps names aligned. With no matching line the
                            ' prefix stays empty.
                            strMark = (If(dtbl.Rows(k).Item("アレルギーフラグ") = 1 OrElse dtbl.Rows(k).Item("複合食品アレルギーフラグ") = 1, clsShard.pub_strAryMark, "　"))
                        End If
                    Next
                End Using
                prm_srtPrintInfo.strShokuNm = strMark & prm_dt.Rows(prm_intRecCnt).Item("呼び名")

                '個付フラグ
                If prm_dt.Rows(prm_intRecCnt).Item("個付フラグ") = True Then
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt).Item("個付一人分量g")
                Else
                    prm_srtPrintInfo.dblHitoriBunG = prm_dt.Rows(prm_intRecCnt).Item("一人分量g1")
                End If

                prm_srtPrintInfo.strKirikata = prm_dt.Rows(prm_intRecCnt).Item("切り方名")
                prm_srtPrintInfo.blnNetsuFlg = prm_dt.Rows(prm_intRecCnt).Item("熱損耗フラグ")
                '栄養価計算
                If pro_intEiyoMax > 0 Then
                    ReDim prm_srtPrintInfo.dblEiyou(pro_intEiyoMax - 1)
                    prm_srtPrintInfo.dblEiyou = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, prm_srtPrintInfo.srtShoku.intGun, prm_srtPrintInfo.srtShoku.intCode, prm_srtPrintInfo.srtShoku.strEda, prm_srtPrintInfo.dblHitoriBunG, prm_srtPrintInfo.blnNetsuFlg, pro_sys_inf.netu, "")
                End If


                pri_ListPrintInfo.Add(prm_srtPrintInfo)
            End If

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub


    '****************************************************************
    '機能：Object型配列に１レコード分のデータを設定する
    '返り値：なし
    '引数：
    '機能説明：コピー元テーブルから、コピー先テーブルへデータをコピーする
    '          （栄養素の配列要素をループ処理するため、サブルーチンに）
    '****************************************************************
    Private Sub subPriOut(ByVal prm_strChouriShiji() As String, ByVal prmblnPgfg As Boolean)

        '帳票印刷制御
        Dim udtRyoInfo As srtPrintInfo
        Dim dblEiyZouk() As Double


        Dim dblEiyouSum As Double
        Dim intEiyouNo As Integer
        Dim intRowStart As Integer
        Dim intColStart As Integer = 0
        Dim rowCnt As Integer = 0
        Dim intEndRec As Integer
        Dim intRecDataCnt As Integer
        Dim intSijiCnt As Integer

        Dim strCodeNow As String = ""

        Dim strShikiMei As String
        Dim strKBun1 As String
        Dim strKBun3 As String

        dblEiyouSum = 0
        ' One running total per configured nutrient, summed over the food entries of this dish
        ' only.
        ReDim dblEiyZouk(pro_intEiyoMax - 1)

        Try

            '実データをセット
            intEndRec = prm_strChouriShiji.Length '調理指示件数
            ' The count includes the single dish entry, so intRecDataCnt − 1 is the number of food
            ' rows.
            intRecDataCnt = pri_ListPrintInfo.Count '食品合計件数

            ' Picks the taller of instruction lines and food rows. Example: 5 lines and 4 entries
            ' (3 foods) give 5; 2 lines and 7 entries give 6.
            If intEndRec >= intRecDataCnt - 1 Then
                intRowStart = intEndRec
            Else
                intRowStart = intRecDataCnt - 1
            End If

            ' Rows above row_max need extra space. Example: 42 rows needed inserts 42 − 38 = 4
            ' copied rows, each copied from the row pair just after the row_max block of the
            ' current page.
            If intRowStart > c_list_ryosho.row_max Then
                For rowCnt = c_list_ryosho.row_max + 1 To intRowStart
                    subRowInsertCopied(fncGetRowStart() + c_list_ryosho.row_max + 6, fncGetRowStart() + c_list_ryosho.row_max + 7)
                Next

            End If

            For Each udtRyoInfo In pri_ListPrintInfo

                ' The dish entry fills the fixed header cells: cooking form at (4,4), number and
                ' name on row 6, category name at (10,6), kana name at (2,7), material at (10,7)
                ' and the image in the block from (13,5) to (18,27).
                If udtRyoInfo.intKbn = c_data_kbn.ryo Then
                    subDataItemSet(c_list_ryosho.col_chouri, c_list_ryosho.row_chouri, udtRyoInfo.strChouriNm)
                    strKBun1 = pro_MONGON_RYOURI + udtRyoInfo.intRyoNo.ToString
                    subDataItemSet(c_list_ryosho.col_ryouriNo, c_list_ryosho.row_ryouriNo, strKBun1)
                    subDataItemSet(c_list_ryosho.col_ryouriNm, c_list_ryosho.row_ryouriNm, udtRyoInfo.strRyouriNm)
                    subDataItemSet(c_list_ryosho.col_kubun3, c_list_ryosho.row_shnSuu, udtRyoInfo.strRyoKbn)
                    subDataItemSet(c_list_ryosho.col_kubun1, c_list_ryosho.row_kubun3, udtRyoInfo.strHiragana)
                    subDataItemSet(c_list_ryosho.col_kubun3, c_list_ryosho.row_kubun3, udtRyoInfo.strZairyoKbn)
                    subDataItemSetImageRyori(c_list_ryosho.col_gazou_str, c_list_ryosho.row_gazou_str, c_list_ryosho.col_gazou_end, c_list_ryosho.row_gazou_end, udtRyoInfo.strImgFile)

                End If

                If udtRyoInfo.intKbn = c_data_kbn.shn Then

                    For intEiyouNo = 0 To pro_intEiyoMax - 1
                        ' Accumulates before writing, so the totals include every food whether or
                        ' not it fits the sheet.
                        dblEiyZouk(intEiyouNo) += udtRyoInfo.dblEiyou(intEiyouNo)
                    Next intEiyouNo

                    '食品データ
                    intRowStart = pri_srtList.row_start_item + pro_intRowCnt


                    '食品番号の設定
                    intColStart = 1
                    ' A branch of "_" means no branch, so no suffix is added. Any other branch is
                    ' appended after a hyphen.
                    Dim strEda As String = CStr(IIf(udtRyoInfo.srtShoku.strEda = "_", "", "-" + udtRyoInfo.srtShoku.strEda))

                    Dim strWk As String
                    ' Example: group 1, code 5 and branch "_" give "01-005"; branch "2" gives
                    ' "01-005-2".
                    strWk = String.Format(String.Format("{0 :D2}", udtRyoInfo.srtShoku.intGun) + "-" + String.Format("{0 :D3}", udtRyoInfo.srtShoku.intCode) + strEda)
                    subDataItemSet(intColStart, intRowStart, strWk, False)


                    ' 食品名称の設定
                    intColStart = 2
                    subDataItemSet(intColStart, intRowStart, udtRyoInfo.strShokuNm)

                    '一人分量ｇの設定
                    intColStart = 6


                    ' Formats the grams cell with 2 as the digit argument, the same argument
                    ' subPriItemSetEiyoDt passes as deci_keta for nutrient cells.
                    subCellFormat(intColStart, intRowStart, intColStart, intRowStart, 2)
                    subDataItemSet(intColStart, intRowStart, Double.Parse(CStr(udtRyoInfo.dblHitoriBunG)))
                    intColStart = intColStart + 1


                    ' 食品切り方の設定
                    intColStart = 7
                    strShikiMei = udtRyoInfo.strKirikata

                    subDataItemSet(intColStart, intRowStart, strShikiMei, False)
                    ' 加熱損耗分フラグの設定
                    intColStart = 9
                    ' The "*" appears only when the system uses heat loss and this food is
                    ' flagged.
                    If pro_sys_inf.netu Then
                        If udtRyoInfo.blnNetsuFlg = True Then
                            subDataItemSet(intColStart, intRowStart, "*", False)
                        End If
                    End If

                    pro_intRowCnt = pro_intRowCnt + 1

                End If

            Next udtRyoInfo

            intRowStart = pri_srtList.row_start_item
            ' Instruction lines start on the first item row and run down column 10 beside the
            ' foods, one line per row.
            For intSijiCnt = 0 To intEndRec - 1
                subDataItemSet(c_list_ryosho.col_siji, intRowStart, prm_strChouriShiji(intSijiCnt).ToString)
                intRowStart = intRowStart + 1
            Next

            ' When instructions are the taller column, the counter is advanced by the extra lines.
            ' Example: 3 foods and 5 lines add 5 − 3 = 2 more.
            If intEndRec >= intRecDataCnt - 1 Then
                '調理指示のほうが行数多い
                pro_intRowCnt = pro_intRowCnt + (intEndRec - (intRecDataCnt - 1))
            End If


            '栄養集計結果の設定
            '栄養価項目数分だけループ処理
            subPriItemSetEiyoDt(dblEiyZouk)

            ' Only dishes followed by another dish request a new page on Sheet1.
            If prmblnPgfg Then subNewPage("Sheet1")

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    '****************************************************************
    '機能：CustomDocumentを使用して印刷処理（栄養素名）（個別）
    '引数：なし
    '返り値：なし
    '機能説明：
    '****************************************************************
    Private Sub subPriHeadItemSetEiyoNm()

        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim intEiyoCnt As Integer

        Try

            ' With no nutrients configured, nothing is written.
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            For intEiyoCnt = 0 To pro_intEiyoMax - 1
                ' Index 0 starts the first column group and index 8 restarts at row 31 in the
                ' second. Example: index 9 lands on row 32, column 16.
                If intEiyoCnt = 0 Then
                    '１番目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    intCol = c_list_ryosho.col_eiyo1
                ElseIf intEiyoCnt = 8 Then
                    '2個目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    intCol = c_list_ryosho.col_eiyo2
                End If
                ' Row increases by one per nutrient, so indexes 0–7 fill rows 31–38.
                subHeadItemSetEiyoNm(intCol, intRow, pro_srtEiyoInfo(intEiyoCnt).name, intEiyoCnt)
                intRow = intRow + 1

            Next intEiyoCnt

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    '****************************************************************
    '機能：CustomDocumentを使用して印刷処理（単位）（個別）
    '引数：なし
    '返り値：なし
    '機能説明：
    '****************************************************************
    Private Sub subPriHeadItemSetEiyoTani()

        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim intEiyoCnt As Integer

        Try

            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            For intEiyoCnt = 0 To pro_intEiyoMax - 1
                If intEiyoCnt = 0 Then
                    '１番目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    ' Units for the first group go three columns right of the names (column 15)
                    ' and, from index 8, in column 18.
                    intCol = c_list_ryosho.col_eiyo1 + 3
                ElseIf intEiyoCnt = 8 Then
                    '2個目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    intCol = c_list_ryosho.col_eiyo2 + 2
                End If
                subHeadItemSetEiyoTani(intCol, intRow, pro_srtEiyoInfo(intEiyoCnt).tani, intEiyoCnt)
                intRow = intRow + 1
            Next intEiyoCnt

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    '****************************************************************
    'NO20130313 No2
    '機能：CustomDocumentを使用して印刷処理（栄養価）（個別）
    '引数：なし
    '返り値：なし
    '機能説明：
    '****************************************************************
    Private Sub subPriItemSetEiyoDt(ByVal prmdblEiyouSum() As Double)


        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim intNo As Integer
        Dim intEiyoCnt As Integer
        Dim intDeciKeta As Integer

        Try

            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            For intEiyoCnt = 0 To pro_intEiyoMax - 1
                If intEiyoCnt = 0 Then
                    '１番目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    ' Values for the first group go in column 14 and, from index 8, in column 17,
                    ' between each name and its unit.
                    intCol = c_list_ryosho.col_eiyo1 + 2
                ElseIf intEiyoCnt = 8 Then
                    '2個目の栄養素の場合
                    intRow = c_list_ryosho.row_eiyo_str
                    intCol = c_list_ryosho.col_eiyo2 + 1
                End If
                ' Each nutrient's cell is formatted with that nutrient's own decimal-digit setting
                ' before the value is written.
                intDeciKeta = pro_srtEiyoInfo(intEiyoCnt).deci_keta
                subCellFormat(intCol, intRow, intCol, intRow, intDeciKeta)
                intNo = pro_srtEiyoInfo(intEiyoCnt).no
                ' Totals are matched to headings by index, so prmdblEiyouSum must have at least
                ' pro_intEiyoMax elements in the order of pro_srtEiyoInfo.
                subDataItemSet(intCol, intRow, Double.Parse(CStr(prmdblEiyouSum(intEiyoCnt))))
                intRow = intRow + 1
            Next intEiyoCnt

        Catch exths As clsShard.ThrowException
            exths.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

End Class
