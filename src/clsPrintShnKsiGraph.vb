' Builds a report of bar graphs that totals food amounts by food composition code over the
' selected school, branch and date range. subSetCondition stores the search condition.
' fncOvrInitBefore then loads the ordered code list and a per-code Hashtable, keeps a blank copy
' of that table and derives the bar count. fncOvrGetDataTable fetches the menu food rows and
' subOvrHeadItemSet fills the header. subOvrDataSet accumulates each row into the menu total and,
' optionally, into per-dish tables, then draws two graph images. Finally subOvrOutputFinal deletes
' the image files that the drawing step recorded in pri_strFileNmList.
Imports System.Data.SqlServerCe

Public Class clsPrintShnKsiGraph
    Inherits clsBasePrint

    ''' <summary>
    ''' Bitmap names for graph 0 and graph 1, indexed by graph number; subCreateGrpah prefixes them
    ''' with pro_picDir to get the file it writes.
    ''' </summary>
    Private Const conImgFileNm_1 As String = "TSS_SHNKSI_1.bmp"
    Private Const conImgFileNm_2 As String = "TSS_SHNKSI_2.bmp"

    ''' <summary>
    ''' Search condition set by subSetCondition and read by the SQL, header and data steps;
    ''' intZanshoku can be changed afterwards through subSetCdtnZanshoku.
    ''' </summary>
    Private Structure srtCdtn
        '検索条件
        Dim srtSchool As CdtnSub_No                 '学校
        Dim srtEda As CdtnSub_No                    '枝番
        Dim srtDate As CdtnSub_RangeDt              '献立日
        Dim intKonKind As clsEnum.e_kon_kind        '献立区分
        Dim strKonKindNm As String                  '献立区分名称
        Dim intZanshoku As clsEnum.e_zanshoku       '残食フラグ
        Dim intShnKsiGrpCd As Integer
    End Structure

    ''' <summary>
    ''' max_bar caps the bars per graph and cnt is how many graphs subCreateGrpah draws, so at most
    ''' 32 codes reach the page.
    ''' </summary>
    Private Enum c_graph
        max_bar = 16
        cnt = 2
    End Enum

    ''' <summary>
    ''' Columns for header items; equal values such as title, date_YMD and notes all being 1 are
    ''' fine because each item is written on its own row.
    ''' </summary>
    Protected Enum c_header_col
        title = 1

        date_YMD = 1
        kon_no = 3
        print_date = 18

        notes = 1

        kon_kind = 7
        eda = 9
        zanshoku = 11

        sst_kbn_nm = 11
        school = 18
    End Enum

    ''' <summary>
    ''' Start rows for the header and for the two graph blocks, one block per entry of c_graph.cnt.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 1

        row_start_graph_1 = 6
        row_start_graph_2 = 30
    End Enum

    '料理番号の最大数
    Private Const pri_conRyoNoMax As Integer = 12

    ''' <summary>
    ''' Filled only by subSetCondition, so that call must come before the data and header steps.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn                                  '検索条件

    '選択された献立の学校コードと小付No、集計する食品群コード
    Protected pro_intSstNo As Integer
    ''' <summary>
    ''' Copied from subSetCondition and passed to fncGetShnKsiInfo in fncOvrInitBefore; the optional
    ''' parameter leaves it at 0.
    ''' </summary>
    Protected pro_intShnKsiGrpCd As Integer
    ''' <summary>
    ''' Set during fncOvrInitBefore and then used in the SQL filter, where rows flagged 個付フラグ = 1
    ''' count only when their 個付番号 equals this value.
    ''' </summary>
    Protected pro_intBaseKozukeNo As Integer

    ''' <summary>
    ''' Its order decides which codes fall on graph 0 and which on graph 1, and its length drives
    ''' the bar count.
    ''' </summary>
    Protected pro_intShnKsiCdList() As Integer                      '食品コード順に並べ替えた食品コードリスト
    Protected pro_ListShnKsi As New Hashtable                       '食品構成一覧HashTable
    ''' <summary>
    ''' Indexed by dish number 1 to pri_conRyoNoMax; it stays Nothing until subOvrDataSet reads its
    ''' first row with pro_blnRyoInfo set.
    ''' </summary>
    Protected pro_ListShnKsiRyo() As Hashtable                      '食品構成一覧HashTable(料理番号ごと)

    ''' <summary>
    ''' Snapshot of pro_ListShnKsi taken before any amounts are added; every per-dish table and each
    ''' selection in fncGetListShnKsi_Sel starts from a clone of it.
    ''' </summary>
    Private pri_ListShnKsi_Clr As Hashtable                         '食品構成一覧HashTable(クリア用)
    ''' <summary>
    ''' Bars per graph; it sizes the arrays in subCreateGrpah and the text box width.
    ''' </summary>
    Private pri_intBarCnt As Integer

    '料理ごと表示のフラグ
    Protected pro_blnRyoInfo As Boolean = False

    'グラフイメージファイル
    Private pri_strFileNmList(1) As String

    '印刷画面(フォーム)クラス
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

    End Sub

    '印刷画面(フォーム)クラス
    Public Sub New(ByVal prm_form As frmBaseOrg, _
                   ByVal prm_scale As Integer, _
                   ByVal pri_paperKind As clsEnum.e_youshi, _
                   ByVal prm_srtPrmkey As clsShard.srtPrmKey, _
                   ByVal prm_clsDb As clsDbMain)

        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)

    End Sub

    '印刷画面(フォーム)クラス
    Public Sub New(ByVal prm_form As frmBaseOrg, _
                   ByVal prm_srtPrmkey As clsShard.srtPrmKey, _
                   ByVal prm_clsDb As clsDbMain)

        MyBase.New(prm_form, prm_srtPrmkey, prm_clsDb)

    End Sub

    '検索条件をセットします
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
                               ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, _
                               ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                               ByVal prm_strKonKindNm As String, _
                               ByVal prm_intZanshoku As clsEnum.e_zanshoku, _
                               Optional ByVal prm_intShnKsiGrpCd As Integer = 0)

        ' Only the school number and group code are copied again into protected fields, because
        ' fncOvrInitBefore reads those fields rather than the structure.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        pri_srtCdtn.intZanshoku = prm_intZanshoku
        pri_srtCdtn.intShnKsiGrpCd = prm_intShnKsiGrpCd

        pro_intSstNo = prm_intSchoolNo
        pro_intShnKsiGrpCd = prm_intShnKsiGrpCd

    End Sub

    '初期処理 前
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' This call is expected to fill pro_ListShnKsi, pro_intShnKsiCdList and
            ' pro_intBaseKozukeNo, which the later steps rely on; nothing below can run before it.
            Call pro_clsPrintFunc.fncGetShnKsiInfo(pro_intShnKsiGrpCd, _
                                                   pro_intSstNo, _
                                                   pro_ListShnKsi, _
                                                   pro_intShnKsiCdList, _
                                                   pro_intBaseKozukeNo, _
                                                   -1, _
                                                   9999, _
                                                   -1)

            ' The clone must be taken here, while the table is still free of row data; cloning
            ' after subOvrDataSet would carry totals into every per-dish table.
            pri_ListShnKsi_Clr = CType(pro_ListShnKsi.Clone, Hashtable)

            ' Depends on pro_intShnKsiCdList filled above; subSetBarCnt called before this point
            ' would be overwritten.
            pri_intBarCnt = fncGetBarCnt()

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Half the code count, passed through fncHasuShori, then capped at max_bar. For example 40
    ''' codes give 40 / 2 = 20, which is above 16, so the result is 16 and only the first 32 codes
    ''' can be drawn.
    ''' </summary>
    Private Function fncGetBarCnt()

        Dim intRtn As Integer

        '食品構成コード数
        intRtn = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, pro_intShnKsiCdList.Length / 2, 0)

        'バーの本数
        If intRtn > c_graph.max_bar Then
            intRtn = c_graph.max_bar
        End If

        Return intRtn

    End Function

    '印刷データを取得します
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim eDataKind As clsEnum.e_data_kind
        Dim strTblNm As String
        Dim strSQL_Where As String

        Try
            '検索条件
            strSQL_Where = ""
            ' The table name depends on the menu kind through pro_strKonKind, so the same name
            ' must be used in both the WHERE text and the extra filter below.
            strTblNm = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "食品"
            '.検索条件(SQL)を作成する
            strSQL_Where = pro_clsPrintFunc.fncGetSqlWhere(strTblNm, _
                                                           pri_srtCdtn.srtSchool.intNo, _
                                                           pri_srtCdtn.srtEda.intNo, _
                                                           pri_srtCdtn.srtDate.strS, _
                                                           pri_srtCdtn.srtDate.strE)

            ' Keeps ordinary rows (flag 0) plus only those individual rows (flag 1) whose number
            ' matches the base number chosen in fncOvrInitBefore.
            strSQL_Where &= "AND (" & strTblNm & ".個付フラグ = 0" & _
                             " OR (" & strTblNm & ".個付フラグ = 1 AND " & strTblNm & ".個付番号 = " & pro_intBaseKozukeNo & "))" & _
                             Environment.NewLine

            '実食 / 予定の選択
            eDataKind = IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, _
                            clsEnum.e_data_kind.p_Print2_jsk, clsEnum.e_data_kind.p_Print2_yti)

            ' The data kind picks the source: jisseki menus use p_Print2_jsk and every other kind
            ' uses p_Print2_yti.
            Return pro_clsDb.fncGetTblData(eDataKind, "", strSQL_Where, pro_strTblNm_Pre, "", "", 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    '印刷項目をセットします ヘッダー
    Protected Overrides Sub subOvrHeadItemSet()

        Dim strDate As String
        Dim intRow As Integer

        Try
            intRow = c_list.row_start_header

            'シート名(学校名)
            subHeadItemSetTitle(c_header_col.title, intRow, clsGlobal.c_strTtlHed)

            ' Row 3 holds the date range on the left and the print date on the right, in the same
            ' row.
            intRow = c_list.row_start_header + 2

            '日付
            strDate = fncGetYmdJp(pri_srtCdtn.srtDate, False, False)
            subHeadItemSetItem(c_header_col.date_YMD, intRow, strDate, False)
            'Alignment Right
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)

            intRow = c_list.row_start_header + 3

            ' The notes cell on row 4 is blanked only when the range is a single day; for a range
            ' it keeps whatever the layout holds.
            If pri_srtCdtn.srtDate.strS = pri_srtCdtn.srtDate.strE Then
                subHeadItemSetItem(c_header_col.notes, intRow, "", False)
            End If

            intRow = c_list.row_start_header + 4

            '献立区分
            subHeadItemSetItem(c_header_col.kon_kind, intRow, pri_srtCdtn.strKonKindNm, False)

            '枝番
            subHeadItemSetItem(c_header_col.eda, intRow, pri_srtCdtn.srtEda.strNm, False)

            ' The leftover label appears only when amounts are reduced by the leftover rate, which
            ' matches the adjustment made in subOvrDataSet.
            If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                '残食重量を反映した分量にて印刷
                '残食フラグ
                subHeadItemSetItem(c_header_col.zanshoku, intRow, pro_conZanshoku, False)
            End If

            '学校名
            subHeadItemSetItem(c_header_col.school, intRow, pri_srtCdtn.srtSchool.strNm, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '印刷項目をセットします データ
    Protected Overrides Sub subOvrDataSet(prm_dt As DataTable)

        Dim intDateCnt As Integer = 0
        Dim intRyocnt As Integer = 0
        Dim strDate_Save As String = ""
        Dim strDate As String
        ' Index 0 is never used; slots 1 to 12 match dish numbers. The slots are only cloned when
        ' pro_blnRyoInfo is set.
        Dim ListShnKsiRyo(pri_conRyoNoMax) As Hashtable
        Dim srtKey As srtShnKey                                 '食品キー
        Dim decRyouG As Decimal
        Dim decTodokekeRitsu As Decimal
        Dim intRyoNo As Integer
        Dim row As DataRow
        Dim i As Integer
        Dim intShnKskCd As Integer
        Dim intHukugo As Integer

        Try

            ' Each dish starts from the blank template, so per-dish totals begin at the same empty
            ' state as the menu total did.
            If pro_blnRyoInfo Then

                For intRyoNo = 1 To pri_conRyoNoMax
                    '食品構成(料理間)
                    ListShnKsiRyo(intRyoNo) = CType(pri_ListShnKsi_Clr.Clone, Hashtable)
                Next

            End If

            ' Each row is added into the menu total and, when per-dish display is on, into its
            ' dish table; ratios are computed once after all rows.
            For i = 0 To prm_dt.Rows.Count - 1

                row = prm_dt.Rows(i)

                '日付
                strDate = row.Item("献立日").ToString

                '料理番号
                intRyoNo = Integer.Parse(row.Item("料理番号"))

                '日付が変わった
                If strDate <> strDate_Save Then

                    ' The same array reference is assigned on every date change, so the per-dish
                    ' tables keep adding across dates and are not reset per day.
                    pro_ListShnKsiRyo = ListShnKsiRyo
                    ' This counts changes between consecutive rows, so it equals the number of
                    ' days only when rows arrive grouped by 献立日. For example, dates A,A,B give 2,
                    ' but A,B,A give 3.
                    intDateCnt += 1
                    strDate_Save = strDate

                End If

                srtKey = fncCreateShnKey(row)                                             '食品キー(食品コード+単位+形状+単価+原産地の組み合わせ)

                '内容量
                decRyouG = Decimal.Parse(row.Item("一人分量g"))

                ' When leftovers are taken into account, the per-person gram amount is replaced by
                ' the result of fncGetZanshoku for the row's 残食率 before it is accumulated.
                If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                    '残食分を考慮する
                    decRyouG = Decimal.Parse(pro_clsPrintFunc.fncGetZanshoku(Double.Parse(decRyouG), Decimal.Parse(row.Item("残食率"))))
                End If

                '食品構成コード
                intShnKskCd = Integer.Parse(row.Item("食品構成コード"))
                '戻し率
                decTodokekeRitsu = Decimal.Parse(row.Item("戻し率"))
                '複合食品フラグ
                intHukugo = Integer.Parse(row.Item("複合食品存在フラグ"))

                '選択（日付、給食区分）された献立の食品構成を計算(献立計)
                pro_clsPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, srtKey, decRyouG, intShnKskCd, decTodokekeRitsu, intHukugo)

                If pro_blnRyoInfo Then
                    ' 料理番号 must be between 1 and 12 here; any other value has no table in the
                    ' array.
                    pro_clsPrintFunc.subCalcSesshuRyou(pro_ListShnKsiRyo(intRyoNo), srtKey, decRyouG, intShnKskCd, decTodokekeRitsu, intHukugo)
                    intRyocnt = intRyoNo
                End If

                ' If the progress step reports False, the sub leaves without computing ratios or
                ' drawing graphs.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            '充足率計算
            pro_clsPrintFunc.subCalcRation(intDateCnt, pro_ListShnKsi)

            ' The graph is drawn only in output mode; otherwise only the accumulated tables are
            ' left in the fields.
            If pro_blnOutput Then

                '帳票作成、出力
                subCreateGrpah()

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    'グラフ描画
    Protected Sub subCreateGrpah()

        Dim intRecCnt As Integer
        Dim i As Integer

        ' Graph i covers code indexes i*pri_intBarCnt to (i+1)*pri_intBarCnt-1. For example, with
        ' 16 bars and 20 codes, graph 0 takes 0 to 15 and graph 1 takes 16 to 19 after the end is
        ' clamped to 19.
        intRecCnt = pro_intShnKsiCdList.Length

        i = 0

        While True

            Dim intTgtGraph As Integer
            Dim intIdx_start As Integer
            Dim intIdx_end As Integer

            intTgtGraph = i
            intIdx_start = i * pri_intBarCnt
            intIdx_end = (i + 1) * pri_intBarCnt - 1

            If intIdx_end > intRecCnt - 1 Then
                intIdx_end = intRecCnt - 1
            End If

            Call subCreateGrpah(intTgtGraph, intIdx_start, intIdx_end)

            i += 1

            ' The loop always draws c_graph.cnt graphs, even when the second range has no codes,
            ' in which case that graph gets only empty slots.
            If i >= c_graph.cnt Then
                Exit While
            End If

        End While

    End Sub
    'グラフ描画
    Protected Sub subCreateGrpah(ByVal prm_intTgtGraph As Integer, _
                                 ByVal prm_intIdx_min As Integer, _
                                 ByVal prm_intIdx_max As Integer)

        Dim i As Integer
        Dim strName() As String
        Dim decRatio() As Decimal
        Dim decRation() As Decimal
        Dim txt_average() As Decimal
        Dim j As Integer
        Dim intPosX As Integer
        Dim intPosY As Integer
        Dim intPosYTitle As Integer
        Dim strTitleList() As String
        Dim intRowStartList() As Integer
        Dim intTgtShnKsiCd As Integer
        Dim srtTgtShnKsi As srtShnKsi
        Dim dblWidth As Double
        Dim strTEXT() As String
        Dim k As Integer

        Try

            strTitleList = New String() {conImgFileNm_1, _
                                         conImgFileNm_2}

            intRowStartList = New Integer() {c_list.row_start_graph_1, _
                                             c_list.row_start_graph_2}

            ' Arrays are sized to the full bar count, so a graph with fewer codes leaves its
            ' trailing slots empty or zero.
            strName = New String(pri_intBarCnt - 1) {}

            decRatio = New Decimal(pri_intBarCnt - 1) {}
            decRation = New Decimal(pri_intBarCnt - 1) {}
            txt_average = New Decimal(pri_intBarCnt - 1) {}

            j = 0

            ' j is the slot within this graph, while i is the position in the global code list.
            For i = prm_intIdx_min To prm_intIdx_max

                intTgtShnKsiCd = pro_intShnKsiCdList(i)             '食品コード

                srtTgtShnKsi = CType(pro_ListShnKsi.Item(intTgtShnKsiCd), clsBasePrint.srtShnKsi)

                ' decRatio takes decRation and feeds the bar image, while decRation takes
                ' decAverage and txt_average takes decBase; those two feed the text boxes below.
                With srtTgtShnKsi

                    '食品名
                    strName(j) = .strNm
                    '充足率
                    decRatio(j) = .decRation
                    'ガイドラインへの充足率
                    decRation(j) = .decAverage
                    '必要量
                    txt_average(j) = .decBase

                End With

                j += 1

            Next

            Dim clsGraph As New uscGraphImgBar

            Call clsGraph.subSetInit(strName, decRatio, pro_picDir & strTitleList(prm_intTgtGraph))
            ' The path returned by fncCreateImg is recorded so that subOvrOutputFinal can delete
            ' the file later.
            pri_strFileNmList(prm_intTgtGraph) = clsGraph.fncCreateImg()

            ' Graph 0 starts at row 6 and graph 1 at row 30; the image and the % label go three
            ' rows lower, at rows 9 and 33.
            intPosY = intRowStartList(prm_intTgtGraph)

            intPosX = 3

            strTEXT = New String(pri_intBarCnt - 1) {}

            For k = 0 To pri_intBarCnt - 1

                ' A slot gets text only when either value is positive, so empty slots and all-zero
                ' codes print nothing. For example, 12.5 and 30 give "12.50", a line feed, then
                ' "(30.00)".
                If decRation(k) > 0 Or txt_average(k) > 0 Then

                    strTEXT(k) = decRation(k).ToString("0.00") & Chr(10) & txt_average(k).ToString("(0.00)")

                End If
            Next

            ' The 376 width is shared among the bars; for example, 16 bars give 23.5 per text box.
            dblWidth = 376 / pri_intBarCnt

            Call subDataItemSetTxtBox(intPosX, intPosY, 0, 2, strTEXT, _
                                      dblWidth, 14)

            intPosYTitle = intPosY + 3

            'イメージ印刷
            subDataItemSetImage(2, intPosYTitle, 17, intPosYTitle + 20, strTitleList(prm_intTgtGraph), "")

            '目盛(%)をセット
            subDataItemSet(1, intPosYTitle, "(％)", False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    'Hashtableに沢山Keyがあるとして、選択されたKeyを含むHashTableを返却します
    Protected Function fncCalcRyoRation(ByVal prm_blnRyo() As Boolean, ByVal prm_decRation() As Decimal) As Hashtable

        Dim ListShnKsi_Sel As Hashtable

        Try
            ' Weighted per-dish totals, capped at the menu total, are built before ratios are
            ' applied.
            ListShnKsi_Sel = fncGetListShnKsi_Sel(prm_blnRyo, prm_decRation)

            pro_clsPrintFunc.subCalcRation(1, ListShnKsi_Sel)

            Return ListShnKsi_Sel
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    'Hashtableに沢山Keyがあるとして、選択されたKeyを含むHashTableを返却します
    Private Function fncGetListShnKsi_Sel(ByVal prm_blnRyo() As Boolean, ByVal prm_decRation() As Decimal) As Hashtable

        Dim intShnKsiCdList() As Integer
        Dim ListShnKsi_Sel As Hashtable
        Dim srtShnKsi As srtShnKsi
        Dim intShnKsiCd As Integer
        Dim decTotal As Decimal
        Dim intRyoNo As Integer
        Dim srtShnKsiSave As srtShnKsi
        Dim srtShnKsiTemp As srtShnKsi

        Try
            ' The array is sized to the table count.
            ReDim intShnKsiCdList(pro_ListShnKsi.Count - 1)

            '初期化
            ListShnKsi_Sel = CType(pri_ListShnKsi_Clr.Clone, Hashtable)

            ' Both parameter arrays must have indexes up to 12. For each selected dish, every code
            ' gets the dish total times that dish's factor; for example, 40 with a factor of 0.5
            ' adds 20.
            For intRyoNo = 1 To pri_conRyoNoMax

                If prm_blnRyo(intRyoNo) Then

                    decTotal = prm_decRation(intRyoNo)

                    For Each intShnKsiCd In pro_intShnKsiCdList

                        '料理単位食品一覧
                        srtShnKsiTemp = CType(pro_ListShnKsiRyo(intRyoNo).Item(intShnKsiCd), srtShnKsi)
                        '献立単位食品一覧
                        srtShnKsi = CType(ListShnKsi_Sel.Item(intShnKsiCd), srtShnKsi)

                        srtShnKsi.decTotal += srtShnKsiTemp.decTotal * decTotal

                        ListShnKsi_Sel.Item(intShnKsiCd) = srtShnKsi

                    Next

                End If

            Next

            For Each intShnKsiCd In pro_intShnKsiCdList

                srtShnKsiSave = CType(ListShnKsi_Sel.Item(intShnKsiCd), srtShnKsi)

                srtShnKsi = CType(pro_ListShnKsi.Item(intShnKsiCd), srtShnKsi)

                ' Where the selected dishes add up to more than the menu total for a code, the
                ' entry written back to ListShnKsi_Sel carries the menu total.
                If srtShnKsiSave.decTotal > srtShnKsi.decTotal Then

                    srtShnKsiSave.decTotal = srtShnKsi.decTotal
                    ListShnKsi_Sel.Item(intShnKsiCd) = srtShnKsiSave

                End If

            Next

            Return ListShnKsi_Sel

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    '最終処理
    Protected Overrides Sub subOvrOutputFinal()

        Dim i As Integer

        Try

            ' Slots stay Nothing for graphs never drawn, so only files that were created are
            ' deleted.
            For i = 0 To pri_strFileNmList.Length - 1

                If Not IsNothing(pri_strFileNmList(i)) Then

                    'イメージファイルを削除する
                    System.IO.File.Delete(pri_strFileNmList(i))

                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Changes only the leftover flag after subSetCondition, which affects both the header label
    ''' and the amount adjustment in subOvrDataSet.
    ''' </summary>
    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As clsEnum.e_zanshoku)

        pri_srtCdtn.intZanshoku = prm_intZanshoku

    End Sub

    ''' <summary>
    ''' Must be called after fncOvrInitBefore, which resets the count, and before subCreateGrpah,
    ''' which sizes its arrays from it.
    ''' </summary>
    Protected Sub subSetBarCnt(ByVal prm_intBarCnt As Integer)

        pri_intBarCnt = prm_intBarCnt

    End Sub

End Class
