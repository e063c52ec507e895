' Builds a bar-graph report of intake per food group for one facility over a date range, using
' menu food rows of the kind the caller picks (planned or actual). A caller first stores the
' filters with subSetCondition, and the overridden hooks then read them. fncOvrInitBefore loads
' the group's food list and sets twelve bars per row, and fncOvrGetDataTable fetches the rows.
' subOvrHeadItemSet fills the header, and subOvrDataSet adds up intake per food, passes the count
' of menu days to subCalcRation and hands off to subOutputData. pro_ListShnKsi and
' pro_intShnKsiCdList, filled during init, are the state these steps share.
Option Strict On
Option Explicit On
Public Class clsHPrintShnKsiGraph
    Inherits clsPrintShnKsiGraph

    ''' <summary>
    ''' Column positions handed to the subHeadItemSet calls. title, date_YMD and notes all share
    ''' column 1, and title's value also serves as the title's row number.
    ''' </summary>
    Private Enum c_header_col
        title = 1
        date_YMD = 1
        shisetsu = 6
        notes = 1
        kon_kind = 7
        shokushu = 9
        eda = 12
        ShnKsiGrp = 14
        zanshoku = 11
        print_date = 18
    End Enum


    '１行あたりのバーの数
    Private Const pri_conBarCnt As Integer = 12

    'クラス
    Protected pro_clsHPrintFunc As clsHPrintFunc

    '検索条件
    Private Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
        Dim srtShnKsiGrp As CdtnSub_No
    End Structure
    Private pri_srtCdtn As srtCdtn
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : コンストラクタ
    '/ Summary   : 
    '/                   
    '/ Argment   :In        クラス親
    '/               :Out       Nothing  
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' The helper is created only after the base constructor has finished, so it receives a
        ' fully built owner.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : コンストラクタ
    '/ Summary   : 
    '/                   
    '/ Argment   :In        prm_form
    '/               :scale
    '/               :pri_paperKind
    '/                   Nothing  
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, ByVal pri_paperKind As clsEnum.e_youshi, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)
        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : 条件設定
    '/ Summary   : 
    '/                   
    '/ Argment   :In        prm_strDateS    検索開始日
    '/                       prm_strDateE         終了日
    '/               :Out       Nothing  
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                                                                   ByVal prm_strDateS As String, _
                                                                   ByVal prm_strDateE As String, _
                                                                   ByVal prm_intShokushuNo As Integer, _
                                                                   ByVal prm_strShokushuNm As String, _
                                                                   ByVal prm_intSelNo As Integer, _
                                                                   ByVal prm_strSelNm As String, _
                                                                   ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                                                                   ByVal prm_strKonKindNm As String, _
                                                                   ByVal prm_intShnKsiGrpCd As Integer, _
                                                                   ByVal prm_strShnKsiGrpNm As String)

        ' Numbers drive the queries and the intake sums, while the names only reach the header.
        ' The two date strings feed the WHERE clause and the header, where they are also compared
        ' to spot a single day.
        With pri_srtCdtn
            .srtShisetsu.intNo = prm_intShisetsuNo
            .srtShisetsu.strNm = prm_strShisetsuNm
            .srtDate.strS = prm_strDateS
            .srtDate.strE = prm_strDateE
            .srtShokushu.intNo = prm_intShokushuNo
            .srtShokushu.strNm = prm_strShokushuNm
            .srtEda.intNo = prm_intSelNo
            .srtEda.strNm = prm_strSelNm
            .intKonKind = prm_intKonKind
            .strKonKindNm = prm_strKonKindNm
            .srtShnKsiGrp.intNo = prm_intShnKsiGrpCd
            .srtShnKsiGrp.strNm = prm_strShnKsiGrpNm
        End With

        '残食数を「残食なし」として設定
        Call subSetCdtnZanshoku(clsEnum.e_zanshoku.no)

    End Sub


    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Function   : 初期化の前に行われる追加の処理
    '/ Summary   : 
    '/                   
    '/ Argment   :In       
    '/               :Out     
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Must succeed before the data pass. subOvrDataSet adds into pro_ListShnKsi, and
        ' subOutputData sizes its blocks from pro_intShnKsiCdList.
        Try

            '食品群、食品コードリストの取得
            'pro_intShnKsiCdList = 食品群毎の食品コードが入る（例:1群なら食品コードが入る)
            Call pro_clsHPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.srtShnKsiGrp.intNo, _
                                                    pri_srtCdtn.srtShisetsu.intNo, _
                                                    pri_srtCdtn.srtShokushu.intNo, _
                                                    pro_ListShnKsi, _
                                                    pro_intShnKsiCdList)

            'バー数の指定
            Call subSetBarCnt(pri_conBarCnt)

            Return True

        Catch ex As clsShard.ThrowException

            ' A ThrowException from below gets this class and method appended to its route and is
            ' rethrown unchanged. Any other exception is wrapped into a new ThrowException whose
            ' route starts here. The same pattern closes every method in this class.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Dim wk_ex As Exception = ex
            Throw New clsShard.ThrowException(ex.Message, wk_ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Function

    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Function   : 食品群別摂取量データの取得
    '/ Summary   : （２群、３群、４群）
    '/                   
    '/ Argment   :In       
    '/               :Out     
    '/ Returns   : データテーブル
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            Dim wk_enumDkind As clsEnum.e_data_kind     'データ種別
            Dim wk_strTblNm_khn As String       'テーブル名
            Dim wk_strWhere As String           '検索条件
            ' Only the actual kind picks the actual-print data kind, and every other kind falls to
            ' the planned one. The table name takes the pro_strKonKind entry at the kind's integer
            ' value, placed between "T_献立" and "食品".
            wk_enumDkind = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print2_jsk, clsEnum.e_data_kind.p_Print2_yti), clsEnum.e_data_kind)
            wk_strTblNm_khn = "T_献立" & pro_strKonKind(CType(pri_srtCdtn.intKonKind, Integer)) & "食品"

            '検索条件作成
            wk_strWhere = pro_clsHPrintFunc.fncGetSqlWhere(wk_strTblNm_khn, _
                                                           pri_srtCdtn.srtShisetsu.intNo, _
                                                           pri_srtCdtn.srtDate.strS, _
                                                           pri_srtCdtn.srtDate.strE, _
                                                           pri_srtCdtn.srtShokushu.intNo, _
                                                           pri_srtCdtn.srtEda.intNo)
            ' Planned rows are limited to lot number 0, while actual rows keep every lot. The
            ' extra clause is joined with a leading space after the helper's WHERE text.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                wk_strWhere &= " " & _
                                "AND (" & wk_strTblNm_khn & ".ロット番号 = 0)" & System.Environment.NewLine
            End If

            ' The food-group number goes as text in the last argument, with the data kind and
            ' WHERE clause chosen above.
            Return pro_clsDb.fncGetTblData(wk_enumDkind, _
                                           "", _
                                           wk_strWhere, _
                                           "", _
                                           CStr(pri_srtCdtn.srtShnKsiGrp.intNo))

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Function
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : ヘッダー項目の設定
    '/ Summary   : 
    '/                   
    '/ Argment   :In        
    '/               :Out       
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim wk_row As Integer
            Dim wk_jpDtStr As String


            '番号を保持
            wk_row = CInt(c_header_col.title)
            Call subHeadItemSetTitle(c_header_col.title, _
                                             wk_row, _
                                             "")

            '献立年月日、施設名
            wk_row = 3
            wk_jpDtStr = fncGetYmdJp(pri_srtCdtn.srtDate)
            Call subHeadItemSetItem(c_header_col.date_YMD, wk_row, wk_jpDtStr, False)
            Call subHeadItemSetItem(c_header_col.shisetsu, _
                                    wk_row, _
                                    pri_srtCdtn.srtShisetsu.strNm, _
                                    False)
            Call subHeadItemSetPrintDate(c_header_col.print_date, wk_row)


            wk_row = 4
            ' For a single-day range, row 4's date cell is written empty. For a longer range, row
            ' 4 is not touched here.
            If pri_srtCdtn.srtDate.strS = pri_srtCdtn.srtDate.strE Then
                Call subHeadItemSetItem(c_header_col.date_YMD, _
                                         wk_row, _
                                         "", _
                                         False)
            End If
            ' Row 5 lists the menu kind, meal type, branch and food-group names in columns 7, 9,
            ' 12 and 14.
            wk_row = 5
            Call subHeadItemSetItem(c_header_col.kon_kind, _
                                    wk_row, _
                                    pri_srtCdtn.strKonKindNm, _
                                    False)

            Call subHeadItemSetItem(c_header_col.shokushu, _
                                    wk_row, _
                                    pri_srtCdtn.srtShokushu.strNm, _
                                    False)

            Call subHeadItemSetItem(c_header_col.eda, _
                                    wk_row, _
                                    pri_srtCdtn.srtEda.strNm, _
                                    False)

            Call subHeadItemSetItem(c_header_col.ShnKsiGrp, _
                                    wk_row, _
                                    pri_srtCdtn.srtShnKsiGrp.strNm, _
                                    False)

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : データの設定と帳票出力
    '/ Summary   : 
    '/                   
    '/ Argment   :In        データテーブル
    '/               :Out       
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            '初期化
            Dim wk_intRation As Integer = 0      '人数分
            Dim wk_intCalc_Target_Row As Integer = 0
            ' Holds the previous row's menu day. A new day is counted each time 献立日 differs from
            ' it.
            Dim wk_strYmd_Old As String = ""

            'ワークテーブルに献立毎や食品毎に数量を計算してセットして
            For wk_intPos As Integer = 0 To prm_dt.Rows.Count - 1 Step 1

                Dim wk_dr As DataRow = prm_dt.Rows(wk_intPos)

                '献立判定
                Dim wk_strYmd As String = wk_dr.Item("献立日").ToString()
                ' Only changes between neighbouring rows are counted, so the count is right only
                ' when rows come grouped by date. For example, dates A,A,B give 2, but A,B,A give
                ' 3.
                If wk_strYmd <> wk_strYmd_Old Then
                    wk_intRation = wk_intRation + 1
                    wk_strYmd_Old = wk_strYmd
                End If

                ' Builds the food key and reads the per-person grams, food-structure code, 戻し率 and
                ' compound flag. subCalcSesshuRyou then adds these into pro_ListShnKsi for the
                ' selected group. Text that does not parse throws and is wrapped by the Catch,
                ' ending the report.
                Dim wk_srtShn As clsBasePrint.srtShnKey = fncCreateShnKey(wk_dr)
                Dim wk_decShnRyou As Decimal = Decimal.Parse(CStr(wk_dr("一人分量g")))
                Dim wk_shnKsiCd As Integer = Integer.Parse(CStr(wk_dr("食品構成コード")))
                Dim wk_decModshRitsu As Decimal = Decimal.Parse(CStr(wk_dr("戻し率")))
                Dim wk_intFukugou As Integer = Integer.Parse(CStr(wk_dr("複合食品存在フラグ")))

                '食品群別の摂取量計算
                Call pro_clsHPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, wk_srtShn, wk_decShnRyou, wk_shnKsiCd, wk_decModshRitsu, wk_intFukugou, pri_srtCdtn.srtShnKsiGrp.intNo)

                'プログレスバーのメーターを進める
                If fncPrgrsBarCountUp() = False Then
                    ' Leaving here skips both the division and the output, so partial sums are
                    ' never printed.
                    Exit Sub
                End If

            Next

            '人数加重による割り算
            Call pro_clsPrintFunc.subCalcRation(wk_intRation, pro_ListShnKsi)


            '帳票への出力
            Call subOutputData()

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    '/ Sub   : 帳票への出力
    '/ Summary   : 
    '/                   
    '/ Argment   :In        Nothing()
    '/               :Out       Nothing
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Sub subOutputData()

        Try

            Dim wk_intGrpCnt As Integer         '食品群数
            Dim wk_intLoop As Integer           'ループ用
            Dim wk_intSetStartIdx As Integer    'バーに表示する開始インデックス番号
            Dim wk_intSetEndIdx As Integer      'バーに表示する終了インデックス番号

            '本体データの設定
            wk_intGrpCnt = pro_intShnKsiCdList.Length   '食品群ごとの食品コードリスト数 Ex.2群なら米、小麦(=2)

            '設定したバー数で割り切れない場合は+1
            Dim wk_intPageCnt As Integer = CInt(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, CDec(wk_intGrpCnt / pri_conBarCnt), 0))

            If wk_intGrpCnt Mod pri_conBarCnt <> 0 Then
                wk_intPageCnt = wk_intPageCnt + 1
            End If

            ' The slot on the current page alternates 0, 1, 0, 1, so two blocks share each page.
            Dim wk_i As Integer = 0

            ' A new Sheet1 page starts whenever the slot comes back to 0 after the first block,
            ' that is, before the third, fifth and later blocks.
            For wk_intLoop = 0 To wk_intPageCnt - 1 Step 1
                'ページ内のバーのインデックスの処理
                '2ページ目でもバーの開始インデックス が０からにする
                If wk_i = 0 And wk_intLoop <> 0 Then
                    Call subNewPage("Sheet1")
                End If
                ' Block n covers indices n×12 through n×12+11; for example, block 1 covers 12 to
                ' 23.
                wk_intSetStartIdx = wk_intLoop * pri_conBarCnt
                wk_intSetEndIdx = (wk_intLoop + 1) * pri_conBarCnt - 1

                '食品群を超えないようにする
                If wk_intSetEndIdx > wk_intGrpCnt - 1 Then
                    ' The last block is clipped; with 14 groups, block 1 ends at 13 instead of 23.
                    wk_intSetEndIdx = wk_intGrpCnt - 1
                End If

                'スプレッドにデータセット
                Call subCreateGrpah(wk_i, wk_intSetStartIdx, wk_intSetEndIdx)

                ' Flips the slot so the next block goes to the other position, or to a new page.
                wk_i = CInt(IIf(wk_i = 0, 1, 0))
            Next wk_intLoop

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
End Class
