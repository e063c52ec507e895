' Builds a food-composition graph for a 原案献立 menu. subSetCondition stores the menu keys and also
' sets the inherited school number and group code. fncOvrInitBefore runs the base initialisation
' and then reads the 食事対象区分 name for that school, which is why subSetCondition must be called
' first. fncOvrGetDataTable selects T_献立基本食品 rows for one menu. subOvrDataSet then totals them
' into the inherited pro_ListShnKsi and draws the graph.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Public Class clsPrintShnKsiGraph_Gen
    Inherits clsPrintShnKsiGraph

#Region "構造体定義"
    ''' <summary>
    ''' Conditions for a single menu, set by subSetCondition; strDate is placed in quotes in the
    ''' SQL, and the numeric keys are placed in the SQL as is.
    ''' </summary>
    Private Structure srtCdtn

        Public srtKonGen As CdtnSub_No
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public strDate As String
        Public intKonNo As Integer

        Public intShnKsiGrpCd As Integer
    End Structure

#End Region

#Region " メンバー変数定義エリア "

    '抽出条件
    Private pri_srtCdtn As srtCdtn

    '食事対象区分
    Private pri_strSstKbnNm As String = ""

#End Region

#Region " コンストラクタ "

    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, _
                    ByVal pri_paperKind As e_youshi, _
                    ByVal prm_srtPrmkey As srtPrmKey, _
                    ByVal prm_clsDb As clsDbMain)
        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)

    End Sub

#End Region

#Region "条件設定"

    ''' <summary>
    ''' pro_intSstNo is needed by fncOvrInitBefore to look up the category name, and
    ''' pro_intShnKsiGrpCd passes the group code to the base class.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intKonGenNo As Integer, ByVal prm_strKonGenNm As String, _
                                ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                                ByVal prm_strDate As String, ByVal prm_intKonNo As Integer, _
                                Optional ByVal prm_intShnKsiGrpCd As Integer = 0 _
                               )

        With pri_srtCdtn
            .srtKonGen.intNo = prm_intKonGenNo
            .srtKonGen.strNm = prm_strKonGenNm

            .srtSchool.intNo = prm_intSchoolNo
            .srtSchool.strNm = prm_strSchoolNm

            .srtEda.intNo = prm_intEdaNo
            .srtEda.strNm = prm_strEdaNm

            .strDate = prm_strDate
            .intKonNo = prm_intKonNo
            .intShnKsiGrpCd = prm_intShnKsiGrpCd
        End With

        '明細部CDのセット
        pro_intSstNo = prm_intSchoolNo

        '総合群コード
        pro_intShnKsiGrpCd = prm_intShnKsiGrpCd

    End Sub

#End Region

#Region " オーバーライド関数 "

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            '親クラス処理
            Dim blnRet As Boolean
            ' When the base initialisation returns False, that result is passed back and the
            ' category-name lookup is skipped.
            blnRet = MyBase.fncOvrInitBefore()
            If blnRet = False Then
                Return blnRet
            End If

            '食事対象区分の取得
            pri_strSstKbnNm = pro_clsPrintFunc.fncGetSstKbnNm(pro_intSstNo)

            Return True

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    'Head部項目セット
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intRowNum As Integer
            intRowNum = 1

            'タイトル
            Dim strText As String
            strText = ""
            subHeadItemSetTitle(1, intRowNum, strText)

            '日付
            intRowNum = 3
            ' The date is formatted into Japanese form by pro_clsDate; the menu number follows in
            ' column 3, so a number of 12 prints as "No:12".
            strText = pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True)
            subHeadItemSetItem(1, intRowNum, strText)

            strText = "No:" & pri_srtCdtn.intKonNo
            subHeadItemSetItem(3, intRowNum, strText)

            'ページ（頁取得）
            subHeadItemSetPrintDate(18, intRowNum)

            intRowNum = 4
            strText = ""
            subHeadItemSetItem(1, intRowNum, strText)


            '献立表名・適用開始年月日
            intRowNum = 5
            strText = "原案献立"
            subHeadItemSetItem(7, intRowNum, strText)

            subHeadItemSetItem(9, intRowNum, pri_srtCdtn.srtEda.strNm)

            subHeadItemSetItem(11, intRowNum, pri_strSstKbnNm)

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            'データセット作成
            Dim strSQL As String
            strSQL = ""

            ' Placeholders {0} to {5} are the 原案 number, the year-month, the time division, the
            ' meal-type division, the branch and the menu number.
            strSQL = "T_献立基本食品.献立原案番号 =  {0} " & System.Environment.NewLine & _
                        "AND T_献立基本食品.献立年月 = '{1}' " & System.Environment.NewLine & _
                        "AND T_献立基本食品.時間区分 = {2} " & System.Environment.NewLine & _
                        "AND T_献立基本食品.食種区分 = {3} " & System.Environment.NewLine & _
                        "AND T_献立基本食品.献立枝番 = {4} " & System.Environment.NewLine & _
                        "AND T_献立基本食品.献立番号 = {5} " & System.Environment.NewLine
            ' Single quotes in the date are doubled because that value sits inside a quoted SQL
            ' literal, so O'x becomes O''x; the numeric values are inserted as they are.
            strSQL = String.Format(strSQL, pri_srtCdtn.srtKonGen.intNo, _
                            Replace(pri_srtCdtn.strDate, "'", "''"), _
                            pro_timeKbn, _
                            pro_shokushuKbn, _
                            pri_srtCdtn.srtEda.intNo, _
                            pri_srtCdtn.intKonNo)

            ' Uses the same 個付 rule as the list report, matched against the inherited
            ' pro_intBaseKozukeNo.
            strSQL = strSQL & _
                     "AND (T_献立基本食品.個付フラグ = 0 OR (T_献立基本食品.個付フラグ = 1 AND T_献立基本食品.個付番号 = " & pro_intBaseKozukeNo & "))" & System.Environment.NewLine

            'データセット取得
            Return pro_clsDb.fncGetTblData(e_data_kind.p_print15 _
                                            , , _
                                            strSQL, pro_strTblNm_Pre)

        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    '明细数据设定
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Counts distinct menus, totals every row into pro_ListShnKsi, then passes the menu count
        ' to subCalcRation before drawing the graph.
        Try

            '献立数分、食品を集計
            Dim intCnt As Integer = 0

            Dim work As Integer = -1

            '次回キー
            Dim key As clsBasePrint.srtShnKey

            '献立数
            Dim decKz As Decimal
            Dim decKz2 As Decimal

            Dim inHijyoControlNo As Integer
            Dim intFukugouFlg As Integer

            '明細部出力
            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtrRowTmp As DataRow = prm_dt.Rows(ii)

                '食品一覧データの献立番号を一献立として数を抽出
                inHijyoControlNo = Integer.Parse(dtrRowTmp("献立番号"))
                ' The menu count rises each time 献立番号 differs from the previous row's value; work
                ' starts at -1 so the first row always counts.
                If inHijyoControlNo <> work Then
                    intCnt += 1
                    work = inHijyoControlNo
                End If

                '新しい献立キーVIWからセット
                key = fncCreateShnKey(dtrRowTmp)
                decKz = Decimal.Parse(dtrRowTmp("一人分量g"))
                ' inHijyoControlNo is reused here to hold the composition code, which is safe
                ' because the loop re-reads 献立番号 into it at the top of each pass.
                inHijyoControlNo = Integer.Parse(dtrRowTmp("食品構成コード"))
                decKz2 = Decimal.Parse(dtrRowTmp("戻し率"))
                intFukugouFlg = Integer.Parse(dtrRowTmp("複合食品存在フラグ"))
                ' This call passes only the amount, composition code, 戻し率 and 複合 flag, with no
                ' nutrient or 熱損耗 arguments.
                pro_clsPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, key, decKz, inHijyoControlNo, decKz2, intFukugouFlg)

                ' When the progress count-up returns False, the sub returns before subCalcRation
                ' and subCreateGrpah, so no graph is drawn.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            pro_clsPrintFunc.subCalcRation(intCnt, pro_ListShnKsi)
            subCreateGrpah()


        Catch exptThrow As ThrowException
            exptThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

#End Region

End Class
