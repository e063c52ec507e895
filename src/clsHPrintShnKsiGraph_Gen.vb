' Variant of the food-group intake graph that selects menu rows by basic number and a range of
' menu numbers instead of dates, and reuses the parent's block paging in subOutputData.
' subSetCondition fills this class's own pri_srtCdtn, and every override here reads that structure
' rather than the parent's. fncOvrInitBefore loads the group's food list, and fncOvrGetDataTable
' queries T_献立基本食品 through pro_strTblNm_Pre. subOvrHeadItemSet writes the number range and an
' averaging note, and subOvrDataSet adds up intake through pro_clsPrintFunc, passes the count of
' distinct menus to subCalcRation and prints.
Option Strict On
Option Explicit On
Public Class clsHPrintShnKsiGraph_Gen
    Inherits clsHPrintShnKsiGraph

    ''' <summary>
    ''' Own column map: kon_no takes column 1 in place of the date, shared with title and notes.
    ''' </summary>
    Private Enum c_header_col
        title = 1
        shisetsu = 6
        kon_no = 1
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

    '検索条件
    Private Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        Dim intKihonNo As Integer
        Dim srtKonNo As CdtnSub_RangeNo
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
    '/ Argment   :In        Nothing()
    '/               :Out       Nothing  
    '/ Returns   : なし
    '/*+++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' Replaces the helper that the parent constructor already created with a new one bound to
        ' the same object.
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
                                                                      ByVal prm_intKihonNo As Integer, _
                                                                        ByVal prm_intKonNoS As Integer, _
                                                                      ByVal prm_intKonNoE As Integer, _
                                                                      ByVal prm_intShokushuNo As Integer, _
                                                                      ByVal prm_strShokushuNm As String, _
                                                                      ByVal prm_intSelNo As Integer, _
                                                                      ByVal prm_strSelNm As String, _
                                                                      ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                                                                      ByVal prm_strKonKindNm As String, _
                                                                          ByVal prm_intShnKsiGrpCd As Integer, _
                                                                          ByVal prm_strShnKsiGrpNm As String)

        ' srtEda's number is stored, but the query below fixes the branch at 0, so only srtEda's
        ' name reaches the report, in the header.
        With pri_srtCdtn
            .srtShisetsu.intNo = prm_intShisetsuNo
            .srtShisetsu.strNm = prm_strShisetsuNm
            .intKihonNo = prm_intKihonNo
            .srtKonNo.intS = prm_intKonNoS
            .srtKonNo.intE = prm_intKonNoE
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

        ' Overridden because the parent's version reads the parent's private filters, which this
        ' class never fills. This copy passes the group, facility and meal type stored here.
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

            Dim wk_strWhere As String   '検索条件

            '検索条件作成
            wk_strWhere = ""
            ' String.Format fills the placeholders: {0} is the basic number, {1} the meal type,
            ' {2} a fixed "0" branch, and {3} to {4} an inclusive range of menu numbers. For
            ' example, 5, 2 and 1–7 give "献立原案番号 = 5 … 食種区分 = 2 … 献立枝番 = 0 … 献立番号 BETWEEN 1 AND
            ' 7".
            wk_strWhere = "T_献立基本食品.献立原案番号 =  {0} " & System.Environment.NewLine
            wk_strWhere &= "AND T_献立基本食品.食種区分 = {1} " & System.Environment.NewLine
            wk_strWhere &= "AND T_献立基本食品.献立枝番 = {2} " & System.Environment.NewLine
            wk_strWhere &= "AND T_献立基本食品.献立番号 BETWEEN {3} AND {4} " & System.Environment.NewLine
            wk_strWhere = String.Format(wk_strWhere, _
                                    pri_srtCdtn.intKihonNo, _
                                    pri_srtCdtn.srtShokushu.intNo, _
                                    "0", _
                                    pri_srtCdtn.srtKonNo.intS, _
                                    pri_srtCdtn.srtKonNo.intE)

            ' Keeps rows not flagged for per-item handling, plus flagged rows whose number equals
            ' pro_intBaseKozukeNo. The clause is appended after Format, so its text is not parsed
            ' for placeholders.
            wk_strWhere &= _
                    "AND (T_献立基本食品.個付フラグ = 0 " & _
                     "OR (T_献立基本食品.個付フラグ = 1 " & _
                      "AND T_献立基本食品.個付番号 = " & pro_intBaseKozukeNo & "))" & System.Environment.NewLine


            ' 通常献立の場合と4週7日サイクル献立の場合でフィールドが違う
            ' pro_strTblNm_Pre という変数にテーブル名が入っている

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print119_khn, _
                                        "", _
                                        wk_strWhere, _
                                        Me.pro_strTblNm_Pre, _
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
            Dim wk_Work As String


            '番号を保持
            wk_row = CInt(c_header_col.title)
            Call subHeadItemSetTitle(c_header_col.title, _
                                             wk_row, _
                                             "")

            '献立番号、施設名
            wk_row = 3
            wk_Work = "基本番号：" & pri_srtCdtn.intKihonNo.ToString & "　献立番号：" & pri_srtCdtn.srtKonNo.intS.ToString & "～" & pri_srtCdtn.srtKonNo.intE.ToString
            Call subHeadItemSetItem(c_header_col.kon_no, wk_row, wk_Work, False)

            Call subHeadItemSetItem(c_header_col.shisetsu, _
                                    wk_row, _
                                    pri_srtCdtn.srtShisetsu.strNm, _
                                    False)
            Call subHeadItemSetPrintDate(c_header_col.print_date, wk_row)


            wk_row = 4
            ' A single menu number leaves the note blank. A range prints the note that intake is
            ' averaged, which matches the division by menu count in subOvrDataSet.
            If pri_srtCdtn.srtKonNo.intS = pri_srtCdtn.srtKonNo.intE Then
                Call subHeadItemSetItem(c_header_col.notes, _
                                        wk_row, _
                                        "", _
                                        False)
            Else
                Call subHeadItemSetItem(c_header_col.notes, _
                                        wk_row, _
                                        "範囲指定した場合に摂取量は平均で出力されます", _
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
            Dim wk_intRation As Integer = 0         '人数分
            ' Starting at -1 makes the first row count as a new menu for any menu number other
            ' than -1. After that, each change in 献立番号 from the previous row counts, so rows must
            ' come grouped: 1,1,2 give 2, but 1,2,1 give 3.
            Dim wk_intCalc_Target_Row As Integer = -1

            'ワークテーブルに献立毎や食品毎に数量を計算してセットして
            For wk_intPos As Integer = 0 To prm_dt.Rows.Count - 1 Step 1

                Dim wk_dr As DataRow = prm_dt.Rows(wk_intPos)

                '献立判定
                Dim wk_intkonNo As Integer = Integer.Parse(CStr(wk_dr("献立番号")))
                If wk_intkonNo <> wk_intCalc_Target_Row Then
                    wk_intRation = wk_intRation + 1
                    wk_intCalc_Target_Row = wk_intkonNo
                End If

                ' Unlike the parent, intake is added through pro_clsPrintFunc.subCalcSesshuRyou,
                ' which takes no group number. The fields are parsed from text, so a non-numeric
                ' value throws and is wrapped by the Catch.
                Dim wk_srtShn As clsBasePrint.srtShnKey = fncCreateShnKey(wk_dr)
                Dim wk_decShnRyou As Decimal = Decimal.Parse(CStr(wk_dr("一人分量g")))
                Dim wk_shnKsiCd As Integer = Integer.Parse(CStr(wk_dr("食品構成コード")))
                Dim wk_decModshRitsu As Decimal = Decimal.Parse(CStr(wk_dr("戻し率")))
                Dim wk_intFukugou As Integer = Integer.Parse(CStr(wk_dr("複合食品存在フラグ")))

                '食品群別の摂取量計算
                Call pro_clsPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, wk_srtShn, wk_decShnRyou, wk_shnKsiCd, wk_decModshRitsu, wk_intFukugou)

                'プログレスバーのメーターを進める
                If fncPrgrsBarCountUp() = False Then
                    ' Leaving here skips the division by menu count and the output, so a partial
                    ' result is never printed.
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

End Class
