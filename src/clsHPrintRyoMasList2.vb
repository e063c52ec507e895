' Prints a dish master list from a range of dishes. Rows are grouped by dish key, and each group
' is laid out on the report sheet as a dish line, its ingredient lines with per-person amount and
' nutrient values, the cooking instruction beside them, and a totals line. subOvrDataSet walks the
' rows and calls subGetDtInfo to append one entry per dish and per ingredient to
' pri_ListPrintInfo. When the dish key changes it hands the collected group to subPriOut and
' clears the list. pri_srtList is only filled by subSetDataList, which subOvrHeadItemSet calls,
' and subPriOut reads its row limits, so the header step must run before any group is written.
' Page breaks, trimming of unused template rows and extra rows for oversized groups all happen in
' subPriOut, against the running row counter pro_intRowCnt.
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintRyoMasList2
    Inherits ComCalLib.clsHPrintRyoMasList

    ''' <summary>
    ''' Label put in front of the dish category name in columns 12 to 14 of each dish line.
    ''' </summary>
    Protected Const pri_MONGON_KUBUN1 As String = "区分Ⅰ : "
    ''' <summary>
    ''' Label put in front of the material name in columns 15 to 22 of each dish line.
    ''' </summary>
    Protected Const pri_MONGON_KUBUN3 As String = "区分Ⅱ : "

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

#Region "列挙体"
    ''' <summary>
    ''' Sheet layout in template row and column numbers: header from row 1, data from row 6, 40 data
    ''' rows a page, nutrients from column 8 one column apart. subSetDataList copies part of it into
    ''' pri_srtList, and subPriOut also reads members directly.
    ''' </summary>
    Private Enum c_list_ryosho As Integer
        row_start_header = 1
        row_start_header_m = 4
        row_start_item = 6
        ''' <summary>
        ''' row_max is the number of data rows a page holds, counted from row_start_item. row_del
        ''' sets the end of the delete range, so trimming always runs up to row 6 + 40 = 46.
        ''' </summary>
        row_max = 40
        row_del = 40

        ''項目情報
        col_start = 1
        ''' <summary>
        ''' col_max is the right end of every border line drawn across a row; the print date goes in
        ''' col_insatubi, the same last column 22.
        ''' </summary>
        col_max = 22
        col_insatubi = 22
        ''' <summary>
        ''' Instruction lines go in column 7, which ingredient rows leave empty, so instructions can
        ''' share rows with ingredients.
        ''' </summary>
        col_siji = 7
        col_hitori = 4
        col_netsu = 6
        col_kubun1 = 12 'Rps1041
        col_kubun2 = 15 'Rps1041
        ''' <summary>
        ''' Nutrient k (counting from 0) sits at column 8 + k in both the header and the data lines.
        ''' </summary>
        eiyo_start = 8
        eiyo_interval = 1
    End Enum
#End Region

#End Region
    ' ******************************************************************************
    ' * Sub , Function   : Public Sub subSetCondition
    ' *
    ' * Function         : 抽出条件セット
    ' *
    ' * Argument         : 
    ' *
    ' * Return           : 
    ' *
    ' * Create           :  
    ' *
    ' * Update           : 
    ' *
    ' ******************************************************************************
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, _
                                ByVal prm_intDaiS As Integer, _
                                ByVal prm_intDaiE As Integer, _
                                ByVal prm_intShoS As Integer, _
                                ByVal prm_intShoE As Integer, _
                                ByVal prm_intRyoS As Integer, _
                                ByVal prm_intRyoE As Integer)

        ' Stores the format and the start and end dish keys (large class, small class, dish
        ' number) in pri_srtCdtn; no query is made here.
        pri_srtCdtn.intYousiki = prm_intYousiki
        pri_srtCdtn.strRyoS.intDai = prm_intDaiS
        pri_srtCdtn.strRyoS.intSho = prm_intShoS
        pri_srtCdtn.strRyoS.intRyoNo = prm_intRyoS
        pri_srtCdtn.strRyoE.intDai = prm_intDaiE
        pri_srtCdtn.strRyoE.intSho = prm_intShoE
        pri_srtCdtn.strRyoE.intRyoNo = prm_intRyoE

    End Sub

    ' ******************************************************************************
    ' * Sub , Function   : Protected Function fncOvrInitBefore
    ' *
    ' * Function         : 
    ' *
    ' * Argument         :  
    ' *
    ' * Return           : 処理結果(True:成功  False:異常)
    ' *
    ' * Create           :  
    ' *
    ' * Update           : 
    ' *
    ' ******************************************************************************
    Protected Overloads Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' No preparation is needed before initialisation, so success is reported at once.
            Return True

        Catch tex As clsShard.ThrowException
            ' Error pattern used in every method here: a ThrowException raised further down gets
            ' this type and method added to its route and is rethrown unchanged, while any other
            ' exception is wrapped in a new ThrowException carrying the same location.
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ' ******************************************************************************
    ' * Sub , Function   : Protected Function fncOvrGetDataTable
    ' *
    ' * Function         : 出力用データの取得
    ' *
    ' * Argument         : 
    ' *
    ' * Return           : 取得したDataTable
    ' *
    ' * Create           : 
    ' *
    ' * Update           : 
    ' *
    ' ******************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try
            ' The filter text comes from subSetSqlWhere. The data kind p_Print22 picks the query,
            ' and pro_KozukeBase goes in as its fifth argument.
            Dim strWhere As String = subSetSqlWhere()
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print22, _
                                          "", _
                                          strWhere, _
                                          "", _
                                          pro_KozukeBase, _
                                          "")

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function


    ' ******************************************************************************
    ' * Sub , Function   : Protected Sub subOvrDataSet
    ' *
    ' * Function         : データセット
    ' *
    ' * Argument         : prm_dt -   (INPUT)   -出力データテーブル
    ' *
    ' * Return           : 
    ' *
    ' * Create           : 
    ' *
    ' * Update           : 
    ' *
    ' ******************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        ' srtRyo keeps the dish key of the previous row. It starts as Nothing, so its fields read
        ' 0, and a large class of 0 is taken to mean that no group has been collected yet.
        Dim srtRyo As srtRyoKey = Nothing
        Dim srtPrintInfo As srtPrintInfo = Nothing
        ' Holds the current dish's cooking instruction split into lines; it is replaced for each
        ' new dish and goes to subPriOut with that dish's group.
        Dim strChouriShiji(0) As String

        Try

            '最終出力
            Dim intRecCnt As Integer = 0

            ' After the loop the last group is written with the flag False, which also trims the
            ' unused rows of the last page. With an empty table the loop is skipped, yet that call
            ' still runs on an empty list and writes a totals line of zeros.
            With prm_dt
                ' Rows must arrive ordered by dish key. A group is a run of consecutive rows with
                ' the same large class, small class and dish number, so a dish whose rows are
                ' split by other rows prints as two groups.
                For intRecCnt = 0 To .Rows.Count - 1

                    ' With the same key as the previous row, only the ingredient entry below is
                    ' added; a different key starts a new group.
                    If srtRyo.intDai = .Rows(intRecCnt)("調理形態大分類") _
                            And srtRyo.intSho = .Rows(intRecCnt)("調理形態小分類") _
                            And srtRyo.intRyoNo = .Rows(intRecCnt)("料理番号") Then
                    Else

                        ' Before a new group starts, the previous one is written with the flag
                        ' True (more groups follow) and its entries are cleared, so the list holds
                        ' one group at a time. The dish entry is then appended first and is always
                        ' entry 0 of its group.
                        If srtRyo.intDai <> 0 Then

                            '調理指示出力
                            subPriOut(strChouriShiji, True)

                            'リストに溜まった行を削除
                            pri_ListPrintInfo.Clear()

                        End If

                        '料理情報設定
                        srtPrintInfo.intKbn = c_data_kbn.ryo

                        '取得情報設定
                        Call subGetDtInfo(prm_dt, intRecCnt, srtRyo, srtPrintInfo)

                        '変数に調理指示を追加
                        ReDim strChouriShiji(0)
                        ' The instruction is cut into lines of width 32 by fncGetNewLineText;
                        ' their number decides how many rows below the dish line the instructions
                        ' need.
                        strChouriShiji = pro_clsCom.fncGetNewLineText(prm_dt.Rows(intRecCnt)("調理指示").ToString(), 32)

                    End If

                    '商品情報設定
                    srtPrintInfo.intKbn = c_data_kbn.shn

                    '取得情報設定
                    Call subGetDtInfo(prm_dt, intRecCnt, srtRyo, srtPrintInfo)

                    '料理Key更新
                    srtRyo.intDai = .Rows(intRecCnt)("調理形態大分類")
                    ' The key is updated only after both entries are added, so the next row is
                    ' compared with this row's dish.
                    srtRyo.intSho = .Rows(intRecCnt)("調理形態小分類")
                    srtRyo.intRyoNo = .Rows(intRecCnt)("料理番号")


                    If Not fncPrgrsBarCountUp() Then
                        ' Leaving here when fncPrgrsBarCountUp returns False also skips the final
                        ' subPriOut, so the group still collected is not written.
                        Exit Sub
                    End If

                Next

            End With

            '最終処理のため行削除フラグ
            subPriOut(strChouriShiji, False)

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Copies the layout rows and columns from c_list_ryosho into pri_srtList, where the header
    ''' step and subPriOut read them; row_start_header_m and the nutrient columns are not copied.
    ''' </summary>
    Private Sub subSetDataList()
        Try

            '行
            pri_srtList.row_start_header = c_list_ryosho.row_start_header
            pri_srtList.row_start_item = c_list_ryosho.row_start_item
            pri_srtList.row_max = c_list_ryosho.row_max
            pri_srtList.row_del = c_list_ryosho.row_del

            '列
            pri_srtList.col_max = c_list_ryosho.col_max
            pri_srtList.col_insatubi = c_list_ryosho.col_insatubi

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub


    ' ******************************************************************************
    ' * Sub , Function   : Protected Sub subOvrHeadItemSet
    ' *
    ' * Function         : ヘッダーセット
    ' *
    ' * Argument         : 
    ' *
    ' * Return           : 
    ' *
    ' * Create           : 
    ' *
    ' * Update           : 
    ' *
    ' ******************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()

        ' Header rows traced from row_start_header = 1: title at row 1, print date at row 2 in
        ' column 22, nutrient names at row 4 and their units at row 5, each from column 8, one
        ' column apart.
        Try
            '一覧設定
            subSetDataList()

            '項目設定
            Dim row As Integer = pri_srtList.row_start_header

            Dim col As Integer

            'タイトル
            subHeadItemSetTitle(1, row, "")

            row = pri_srtList.row_start_header + 1

            col = pri_srtList.col_insatubi

            '印刷日時
            subHeadItemSetPrintDate(col, row)

            row = row + 2

            '栄養素名
            subHeadItemSetEiyoNm(row, c_list_ryosho.eiyo_start, c_list_ryosho.eiyo_interval)

            row = row + 1

            '単位
            subHeadItemSetEiyoTani(row, c_list_ryosho.eiyo_start, c_list_ryosho.eiyo_interval)

            ' The row goes back to 4, the nutrient-name row, because the heat-loss heading in
            ' column 6 sits there. It is blanked when the heat-loss setting is off, and subPriOut
            ' then writes no "*" marks either.
            row = 4
            '熱損耗
            If Not pro_sys_inf.netu Then
                subHeadItemSetItem(c_list_ryosho.col_netsu, row, "", False)
            End If


        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds one entry from row prm_intRecCnt and appends it to pri_ListPrintInfo;
    ''' prm_srtPrintInfo.intKbn chooses a dish entry (ryo) or an ingredient entry (shn). The entry
    ''' arrives ByVal, so the fields filled here reach the list through Add, and the caller keeps
    ''' only the kind it set. prm_srtRyo is not read.
    ''' </summary>
    Private Sub subGetDtInfo(ByVal prm_dt As DataTable, _
                        ByVal prm_intRecCnt As Integer, _
                        ByVal prm_srtRyo As srtRyoKey, _
                        ByVal prm_srtPrintInfo As srtPrintInfo)

        Dim strChouriNm As String = ""

        Try

            If prm_srtPrintInfo.intKbn = c_data_kbn.ryo Then

                ' The cooking-form name is looked up at the row's large class with small class 0,
                ' the parent form. If m_chouri has no such row, the name stays empty.
                Dim strWhere As String = "調理形態大分類 =" & CInt(prm_dt.Rows(prm_intRecCnt).Item("調理形態大分類")) & " and " & _
                                         "調理形態小分類 =0"


                '調理形態名取得
                Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri,
                                                            "",
                                                          strWhere,
                                                          "",
                                                          "",
                                                          "")
                    If dt.Rows.Count > 0 Then
                        strChouriNm = dt.Rows(0)("調理形態名")
                    End If

                End Using

                ' Example: parent name "A" and display name "B" give "A-B"; with no parent row the
                ' text is "-B".
                prm_srtPrintInfo.strChouriNm = strChouriNm & "-" & prm_dt.Rows(prm_intRecCnt).Item("調理形態表示名").ToString()
                ' The dish number passes through ToString and back into intRyoNo by implicit
                ' conversion.
                prm_srtPrintInfo.intRyoNo = prm_dt.Rows(prm_intRecCnt).Item("料理番号").ToString()
                prm_srtPrintInfo.strRyouriNm = prm_dt.Rows(prm_intRecCnt).Item("料理名").ToString()
                prm_srtPrintInfo.strHiragana = prm_dt.Rows(prm_intRecCnt).Item("料理名かな").ToString()
                prm_srtPrintInfo.strRyoKbn = prm_dt.Rows(prm_intRecCnt)("料理区分名").ToString
                prm_srtPrintInfo.strZairyoKbn = prm_dt.Rows(prm_intRecCnt)("材料名").ToString

                pri_ListPrintInfo.Add(prm_srtPrintInfo)

            End If

            If prm_srtPrintInfo.intKbn = c_data_kbn.shn Then

                '2014/03/26 食品名をアレルギー情報に合わせて、単桁のとき全角スペース出力 START
                Dim strAllergi As String = ""
                Dim strAllerWhere As String
                '2014/03/26 END

                prm_srtPrintInfo.strKanri = CStr(prm_dt.Rows(prm_intRecCnt)("管理コード"))
                ' Group and code are converted to integers for the food-number formatting. The
                ' branch stays text, because it can be "_", which subPriOut prints as no branch.
                prm_srtPrintInfo.srtShoku.intGun = CInt(prm_dt.Rows(prm_intRecCnt)("食品群"))
                prm_srtPrintInfo.srtShoku.intCode = CInt(prm_dt.Rows(prm_intRecCnt)("食品コード"))
                prm_srtPrintInfo.srtShoku.strEda = CStr(prm_dt.Rows(prm_intRecCnt)("食品枝番"))

                '2014/03/26 食品名をアレルギー情報に合わせて、単桁のとき全角スペース出力 START
                strAllerWhere = "調理形態大分類 =" & CInt(prm_dt.Rows(prm_intRecCnt).Item("調理形態大分類")) & " and " & _
                                    "調理形態小分類 =" & CInt(prm_dt.Rows(prm_intRecCnt).Item("調理形態小分類")) & " and " & _
                                    "料理番号 =" & CInt(prm_dt.Rows(prm_intRecCnt).Item("料理番号"))

                ' The dish's ingredient rows are read again for every ingredient. The last row
                ' with the same food group, code and branch number sets the mark.
                Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei,
                                            "",
                                            strAllerWhere,
                                            "",
                                            "",
                                            "")
                    ' A row matches when food group and code are equal as values and the branch
                    ' number is equal as text.
                    For intw As Integer = 0 To dt.Rows.Count - 1
                        If dt.Rows(intw).Item("食品群") = prm_dt.Rows(prm_intRecCnt).Item("食品群") And
                            dt.Rows(intw).Item("食品コード") = prm_dt.Rows(prm_intRecCnt).Item("食品コード") And
                            CStr(dt.Rows(intw).Item("食品枝番")) = CStr(prm_dt.Rows(prm_intRecCnt).Item("食品枝番")) Then
                            ' A row with either the allergy flag or the compound-food allergy flag
                            ' at 1 gives the mark, otherwise a full-width space. When no row
                            ' matches, strAllergi stays empty and the name gets no prefix.
                            strAllergi = If(dt.Rows(intw).Item("アレルギーフラグ") = 1 OrElse dt.Rows(intw).Item("複合食品アレルギーフラグ") = 1, clsShard.pub_strAryMark, "　")
                        End If
                    Next
                End Using

                prm_srtPrintInfo.strShokuNm = strAllergi & prm_dt.Rows(prm_intRecCnt).Item("呼び名")
                '2014/03/26 END

                If prm_dt.Rows(prm_intRecCnt).Item("個付フラグ") = True Then
                    ' With 個付フラグ True the individual per-person amount is used, otherwise 一人分量g1.
                    ' The chosen value is both printed and used in the nutrient calculation below.
                    prm_srtPrintInfo.dblHitoriBunG = CDbl(prm_dt.Rows(prm_intRecCnt).Item("個付一人分量g"))
                Else
                    prm_srtPrintInfo.dblHitoriBunG = CDbl(prm_dt.Rows(prm_intRecCnt).Item("一人分量g1"))
                End If

                prm_srtPrintInfo.strKirikata = prm_dt.Rows(prm_intRecCnt).Item("切り方名")
                prm_srtPrintInfo.blnNetsuFlg = prm_dt.Rows(prm_intRecCnt).Item("熱損耗フラグ")

                ''栄養素情報を取得
                If pro_intEiyoMax > 0 Then
                    ' The nutrient array is sized to pro_intEiyoMax and then replaced by
                    ' fncGetEiyoka's result, computed from the food key, the amount and both
                    ' heat-loss flags (the item's and the system setting). With no nutrients
                    ' configured dblEiyou is left as it came in, and subPriOut's nutrient loops do
                    ' not run.
                    ReDim prm_srtPrintInfo.dblEiyou(pro_intEiyoMax - 1)
                    prm_srtPrintInfo.dblEiyou = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo,
                                                                          prm_srtPrintInfo.srtShoku.intGun,
                                                                          prm_srtPrintInfo.srtShoku.intCode,
                                                                          prm_srtPrintInfo.srtShoku.strEda,
                                                                          prm_srtPrintInfo.dblHitoriBunG,
                                                                          prm_srtPrintInfo.blnNetsuFlg,
                                                                          pro_sys_inf.netu,
                                                                          "")
                End If

                pri_ListPrintInfo.Add(prm_srtPrintInfo)

            End If

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one collected group. It first checks whether the group fits on the current page, then
    ''' writes the dish line, instruction lines, ingredient lines and a totals line, raising
    ''' pro_intRowCnt for each row used. prmblnPgfg True means more groups follow; False marks the
    ''' last call, which trims unused rows below the data.
    ''' </summary>
    Private Sub subPriOut(ByVal prm_strChouriShiji() As String,
                          ByVal prmblnPgfg As Boolean)

        Dim srtPrintInfo As srtPrintInfo = Nothing
        Dim dblEiyoTtl() As Double
        Dim intRecCnt As Integer = 0
        Dim intColStart As Integer = 0
        Dim intRowStart As Integer = 0
        Dim intSijiSt As Integer = 0
        Dim strChouriShiji As String = ""

        Dim dblHitoriBunGTtl As Double = 0

        ' Running nutrient totals for this group only; with pro_intEiyoMax 0 this is an empty
        ' array.
        ReDim dblEiyoTtl(pro_intEiyoMax - 1)

        Try
            '総出力件数を求める

            Dim intSijiCnt As Integer = prm_strChouriShiji.Length
            ' intInfoCnt counts the dish entry plus one per ingredient.
            Dim intInfoCnt As Integer = pri_ListPrintInfo.Count
            Dim intMaxStep As Integer = 0

            ' Rows needed are the dish line plus the taller of the instruction lines and the
            ' ingredient lines (intInfoCnt - 1), since the two run side by side; one more is added
            ' for the totals line. Example: 3 ingredients and 5 lines give 5 + 1 + 1 = 7; 6
            ' ingredients and 2 lines give 7 + 1 = 8.
            If intSijiCnt >= intInfoCnt - 1 Then
                intMaxStep += intSijiCnt + 1

            Else
                intMaxStep += intInfoCnt

            End If

            '調理区分分
            intMaxStep += 1

            '出力 2014/03/12 START
            If intMaxStep > c_list_ryosho.row_max Then

                '前頁までのものを出力
                If pro_intRowCnt > 0 Then

                    ' The page break trims first: template rows from the first unused row up to
                    ' row_start_item + row_del are deleted, and the last used row gets a bottom
                    ' border before the new page. If nothing is on the page yet, no break is made.
                    ' Example: 35 rows used and a group of 8 give 43 > 40, so rows 41 to 46 go and
                    ' row 40 is underlined.
                    If Not pro_intRowCnt + intMaxStep = pri_srtList.row_max Then

                        'データより行数が多い
                        Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)
                        Call subSetLineBottom(c_list_ryosho.col_start, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, BorderStyle.Thin, xlColor.BLACK_, False)

                    End If

                    Call subNewPage("Sheet1")
                End If

                ' A group taller than row_max is still kept on one page: one copied row is
                ' inserted, relative to fncGetRowStart(), for each step from row_max + 1 to
                ' intMaxStep + 1, e.g. 6 rows for a group of 45.
                For cnt As Long = c_list_ryosho.row_max + 1 To intMaxStep + 1
                    Call subRowInsertCopied(fncGetRowStart() + 44, fncGetRowStart() + 45)
                Next
            Else
                ' A group that fits on a page moves to a new page only when the rows already used
                ' plus its height pass row_max.
                If pro_intRowCnt + intMaxStep > pri_srtList.row_max Then
                    '前頁までのものを出力
                    If pro_intRowCnt > 0 Then

                        If Not pro_intRowCnt + intMaxStep = pri_srtList.row_max Then

                            'データより行数が多い
                            Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)
                            Call subSetLineBottom(c_list_ryosho.col_start, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, BorderStyle.Thin, xlColor.BLACK_, False)

                        End If

                        Call subNewPage("Sheet1")
                    End If

                End If
            End If
            '2014/03/12 END


            For Each srtPrintInfo In pri_ListPrintInfo

                ' Entries are written in list order, and pro_intRowCnt rises by one after each, so
                ' the dish line comes first and each ingredient takes the next row.
                If srtPrintInfo.intKbn = c_data_kbn.ryo Then

                    intSijiCnt = prm_strChouriShiji.Length

                    'intSijiCntの件数分
                    intSijiSt = pri_srtList.row_start_item + pro_intRowCnt

                    ' The first instruction line goes one row below the dish line, in column 7, so
                    ' it shares the first ingredient's row, the second shares the second's, and so
                    ' on.
                    For intRecCnt = 0 To intSijiCnt - 1
                        intSijiSt += 1
                        Call subDataItemSet(c_list_ryosho.col_siji, intSijiSt, prm_strChouriShiji(intRecCnt).ToString(), False)
                    Next

                    '調理法
                    intColStart = 1
                    intRowStart = pri_srtList.row_start_item + pro_intRowCnt
                    strChouriShiji = pro_MONGON_CHOURI & srtPrintInfo.strChouriNm
                    Call subDataItemSet(intColStart, intRowStart, strChouriShiji, False)
                    Call subMergeCells(1, intRowStart, 3, intRowStart)

                    '料理名
                    intColStart = intColStart + 3
                    strChouriShiji = pro_MONGON_RYOURI & CStr(srtPrintInfo.intRyoNo)
                    Call subDataItemSet(intColStart, intRowStart, strChouriShiji, False)

                    intColStart = intColStart + 1
                    Call subDataItemSet(intColStart, intRowStart, srtPrintInfo.strRyouriNm, False)
                    Call subMergeCells(5, intRowStart, 7, intRowStart)

                    '料理名かな
                    intColStart = 8
                    Call subDataItemSet(intColStart, intRowStart, srtPrintInfo.strHiragana, False)
                    Call subMergeCells(8, intRowStart, 11, intRowStart)
                    Call subCellAlignHzn(8, intRowStart, 11, intRowStart, clsEnum.e_alm_hzn.Left)

                    '料理区分
                    intColStart = 12
                    strChouriShiji = pri_MONGON_KUBUN1 & srtPrintInfo.strRyoKbn
                    Call subDataItemSet(intColStart, intRowStart, strChouriShiji, False)
                    Call subMergeCells(12, intRowStart, 14, intRowStart)
                    Call subCellAlignHzn(12, intRowStart, 14, intRowStart, clsEnum.e_alm_hzn.Left)

                    '材料区分
                    intColStart = 15
                    strChouriShiji = pri_MONGON_KUBUN3 & srtPrintInfo.strZairyoKbn
                    Call subDataItemSet(intColStart, intRowStart, strChouriShiji, False)
                    Call subMergeCells(15, intRowStart, 22, intRowStart)
                    Call subCellAlignHzn(15, intRowStart, 22, intRowStart, clsEnum.e_alm_hzn.Left)

                    ' The bottom border across columns 1 to 22 separates the dish line from its
                    ' ingredients.
                    Call subSetLineBottom(c_list_ryosho.col_start,
                                c_list_ryosho.col_max, intRowStart, BorderStyle.Thin, xlColor.BLACK_, False)

                End If

                ' Totals are summed as each ingredient is written, and the totals line after the
                ' loop prints them.
                If srtPrintInfo.intKbn = c_data_kbn.shn Then

                    '一人分量合計
                    dblHitoriBunGTtl = dblHitoriBunGTtl + srtPrintInfo.dblHitoriBunG

                    '栄養量合計
                    For intRecCnt = 0 To pro_intEiyoMax - 1
                        ' Every ingredient entry needs at least pro_intEiyoMax nutrient values,
                        ' which subGetDtInfo provides whenever pro_intEiyoMax > 0.
                        dblEiyoTtl(intRecCnt) = dblEiyoTtl(intRecCnt) + srtPrintInfo.dblEiyou(intRecCnt)

                    Next


                    intRowStart = pri_srtList.row_start_item + pro_intRowCnt
                    intColStart = 1

                    '管理コード
                    Call subDataItemSet(intColStart, intRowStart, srtPrintInfo.strKanri, False)
                    '食品番号
                    intColStart = intColStart + 1
                    Dim strEdaban As String
                    ' Food number: group in two digits, code in three, then "-" and the branch
                    ' unless the branch is "_". Example: group 1, code 23, branch "_" gives
                    ' "01-023"; branch "2" gives "01-023-2".
                    strEdaban = CStr(IIf(srtPrintInfo.srtShoku.strEda = "_", "", "-" & srtPrintInfo.srtShoku.strEda))
                    Dim strShokuhinMoji As String = String.Format(String.Format("{0 :D2}", srtPrintInfo.srtShoku.intGun) & "-" & _
                                                            String.Format("{0 :D3}", srtPrintInfo.srtShoku.intCode) & strEdaban)
                    Call subDataItemSet(intColStart, intRowStart, strShokuhinMoji, False)


                    '食品名
                    intColStart = intColStart + 1
                    Call subDataItemSet(intColStart, intRowStart, srtPrintInfo.strShokuNm, False)

                    '一人分量
                    intColStart = intColStart + 1
                    ' The amount cell in column 4 gets format 2 before the number is written, as
                    ' the totals line's amount cell does.
                    Call subCellFormat(intColStart, intRowStart, intColStart, intRowStart, 2)
                    Call subDataItemSet(intColStart, intRowStart, Double.Parse(srtPrintInfo.dblHitoriBunG))

                    '切り方
                    intColStart = intColStart + 1
                    strChouriShiji = srtPrintInfo.strKirikata
                    Call subDataItemSet(intColStart, intRowStart, strChouriShiji, False)

                    '熱損耗
                    intColStart = intColStart + 1
                    ' "*" appears only when the system heat-loss setting is on and the ingredient
                    ' is flagged; otherwise column 6 stays blank.
                    If pro_sys_inf.netu Then
                        If srtPrintInfo.blnNetsuFlg = True Then
                            Call subDataItemSet(intColStart, intRowStart, "*", False)
                        End If
                    End If

                    '栄養素
                    intColStart = intColStart + 2
                    ' intColStart has reached 8, but the cells use 8 + intRecCnt directly; each
                    ' nutrient cell takes that nutrient's deci_keta from pro_srtEiyoInfo as its
                    ' format.
                    For intRecCnt = 0 To pro_intEiyoMax - 1
                        Dim intDeci As Integer
                        intDeci = pro_srtEiyoInfo(intRecCnt).deci_keta
                        Call subCellFormat(8 + intRecCnt, intRowStart, 8 + intRecCnt, intRowStart, intDeci)
                        Call subDataItemSet(8 + intRecCnt, intRowStart, Double.Parse(CStr(srtPrintInfo.dblEiyou(intRecCnt))))

                    Next

                End If

                pro_intRowCnt = pro_intRowCnt + 1
            Next


            ' The loop raised pro_intRowCnt by intInfoCnt. When the instructions are the taller
            ' column, the counter moves on past the last instruction line. Example: 3 ingredients
            ' and 5 lines give 4 + (5 - 3) = 6 rows, the dish line plus 5.
            If intSijiCnt >= intInfoCnt - 1 Then
                pro_intRowCnt = pro_intRowCnt + (intSijiCnt - (intInfoCnt - 1))
            End If

            Dim intLecCnt As Integer
            ' The totals line goes on the next free row: per-person total in column 4 and nutrient
            ' totals from column 8, with borders above and below. With the increment after it, the
            ' group uses exactly intMaxStep rows (7 in the example above).
            intRowStart = pri_srtList.row_start_item + pro_intRowCnt

            Call subCellFormat(c_list_ryosho.col_hitori, intRowStart, c_list_ryosho.col_hitori, intRowStart, 2)
            Call subDataItemSet(c_list_ryosho.col_hitori, intRowStart, Double.Parse(CStr(dblHitoriBunGTtl)))

            '栄養素
            For intLecCnt = 0 To pro_intEiyoMax - 1
                Call subCellFormat(8 + intLecCnt, intRowStart, 8 + intLecCnt, intRowStart, pro_srtEiyoInfo(intLecCnt).deci_keta)
                Call subDataItemSet(8 + intLecCnt, intRowStart, Double.Parse(CStr(dblEiyoTtl(intLecCnt))))

            Next

            Call subSetLineTop(c_list_ryosho.col_start, c_list_ryosho.col_max, intRowStart, BorderStyle.Thin, xlColor.BLACK_, True)
            Call subSetLineBottom(c_list_ryosho.col_start, c_list_ryosho.col_max, intRowStart, BorderStyle.Thin, xlColor.BLACK_, False)

            pro_intRowCnt = pro_intRowCnt + 1


            ' On the last call, unless the page is exactly full, the rows below the data are
            ' trimmed the same way as before a page break.
            If prmblnPgfg = False Then
                If pro_intRowCnt <> pri_srtList.row_max Then
                    Call subRowDelete(pri_srtList.row_start_item + pro_intRowCnt, pri_srtList.row_start_item + pri_srtList.row_del)
                    Call subSetLineBottom(c_list_ryosho.col_start, pri_srtList.col_max, pri_srtList.row_start_item + pro_intRowCnt - 1, BorderStyle.Thin, xlColor.BLACK_, False)

                End If

            End If

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub
End Class
