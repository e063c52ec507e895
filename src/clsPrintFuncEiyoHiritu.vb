''' <summary>
''' Accumulates nutrient values over several calls and turns the totals into energy ratios and PFC
''' shares for printing. After construction, subSetInit fetches the nutrient definitions for a fixed
''' list of nutrient numbers, and for a second list only when its flag is True; it must run before
''' anything else. Each subSumEiyo call (menu keys, or a dish key with per-person grams) fetches one
''' set of values through the private fncGetEiyo overloads and adds it to running totals.
''' fncGetRatio and fncGetRatioSMP read those totals, and subSumEiyoClear zeroes them between
''' groups.
''' </summary>
Public Class clsPrintFuncEiyoHiritu
    Private pri_clsCom As clsCommon = New clsCommon
    Private pri_clsPrintFunc As clsPrintFunc
    Private pri_srtHirituInfo() As clsShard.srtEiyoka
    Private pri_srtHirituInfo_S() As clsShard.srtEiyoka
    ''' <summary>
    ''' Position i in this list is index i in pri_srtHirituInfo, pri_dblEiyoHi and
    ''' pri_dblEiyoHi_Koku, so fncGetRatio's fixed indexes 0 to 5 depend on this order.
    ''' </summary>
    Private pri_intEiyoNoListHiritu() As Integer = New Integer() {1, 3, 4, 7, 8, 11}
    ''' <summary>
    ''' These three entries feed only pri_dblEiyoHi_Sibou, and fncGetRatioSMP sums exactly indexes 0
    ''' to 2, so it expects exactly three.
    ''' </summary>
    Private pri_intEiyoNoListHiritu_S() As Integer = New Integer() {47, 48, 49}
    Private pri_intHirituMax As Integer
    Private pri_intHirituMax_S As Integer
    ''' <summary>
    ''' Running totals over all foods; the Koku and Sibou arrays below hold grain-only totals and
    ''' the second-list totals.
    ''' </summary>
    Private pri_dblEiyoHi() As Double
    Private pri_dblEiyoHi_Koku() As Double
    Private pri_dblEiyoHi_Sibou() As Double
    ''' <summary>
    ''' Set only by subSetInit; it decides whether the second list is fetched, summed, cleared and
    ''' used by fncGetRatioSMP.
    ''' </summary>
    Private pri_blnShibou As Boolean = False

    Public Sub New(ByVal prm_clsPrintFunc As clsPrintFunc)
        ' Array sizes come from the list lengths, so adding a nutrient number to a list also grows
        ' its accumulators.
        pri_intHirituMax = pri_intEiyoNoListHiritu.Length
        pri_intHirituMax_S = pri_intEiyoNoListHiritu_S.Length

        'エネルギー比率の計算
        ReDim pri_dblEiyoHi(pri_intHirituMax - 1)

        '(タンパク：脂質：糖質)算出用、穀類エネルギー量 
        ReDim pri_dblEiyoHi_Koku(pri_intHirituMax - 1)

        'PFC比算出用、自己比較表用、PFC比欄を印字する場合Boolean=True
        ReDim pri_dblEiyoHi_Sibou(pri_intHirituMax_S - 1)

        ' Shared helper used for nutrient lookup, ratio calculation and decimal formatting.
        pri_clsPrintFunc = prm_clsPrintFunc
    End Sub

    '***************************************************
    '機能説明：PFC算出用の栄養価の算出　初期処理
    '機能説明：基本は False
    '***************************************************
    Public Sub subSetInit(Optional ByVal prm_blnShibou As Boolean = False)
        Try
            ' The info arrays are only ever passed here, so a subSumEiyo call before subSetInit
            ' hands Nothing to the fetch routines.
            pri_clsPrintFunc.subGetEiyoInfo(pri_intEiyoNoListHiritu, pri_srtHirituInfo)
            pri_blnShibou = prm_blnShibou
            '自己比較表欄を印字する場合の取得
            If pri_blnShibou = True Then
                pri_clsPrintFunc.subGetEiyoInfo(pri_intEiyoNoListHiritu_S, pri_srtHirituInfo_S)
            End If
        Catch oExcept As clsShard.ThrowException
            ' ThrowException is rethrown with this method added to its call path; any other
            ' exception is wrapped into a new ThrowException with this method as its origin.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    '*********************************************************************************
    '機能      : データを取得して、栄養価にデータを加算する 献立用
    '
    'MOD 2015/10/09 Ⅱ5.不具合一覧№401
    '*********************************************************************************
    Public Sub subSumEiyo(ByVal prm_intShisetsuNo As Integer, ByVal prm_strDate As String, ByVal prm_intShokushuKbn As Integer, _
                          ByVal prm_intEda As Integer, ByVal prm_intTimeKbn As Integer, ByVal prm_konkind As clsEnum.e_kon_kind)

        Dim dblEiyoCal() As Double '栄養素データ 食品エネルギー+穀類エネルギー
        Dim dblEiyoCal_Koku() As Double '栄養素データ 穀類エネルギーだけ

        Dim dblEiyoCal_S() As Double '栄養素データ 食品エネルギー+穀類エネルギー
        Try

            ' The same keys are fetched twice: once across all foods and once for grain only,
            ' which fncGetRatio case 1 compares.
            dblEiyoCal = fncGetEiyo(pri_srtHirituInfo, prm_intShisetsuNo, prm_strDate, prm_intShokushuKbn, prm_intEda, prm_intTimeKbn, prm_konkind, False)

            dblEiyoCal_Koku = fncGetEiyo(pri_srtHirituInfo, prm_intShisetsuNo, prm_strDate, prm_intShokushuKbn, prm_intEda, _
                                         prm_intTimeKbn, prm_konkind, True)

            '栄養価を加算
            For i As Integer = 0 To pri_intHirituMax - 1
                ' Totals add across calls until subSumEiyoClear; each fetched array must have at
                ' least pri_intHirituMax entries, or the index error is wrapped and rethrown.
                pri_dblEiyoHi(i) = pri_dblEiyoHi(i) + dblEiyoCal(i)
                pri_dblEiyoHi_Koku(i) = pri_dblEiyoHi_Koku(i) + dblEiyoCal_Koku(i)
            Next i


            '自己比較表欄を印字する場合
            If pri_blnShibou = True Then

                ' The second list is fetched across all foods only; it has no grain-only
                ' counterpart.
                dblEiyoCal_S = fncGetEiyo(pri_srtHirituInfo_S, prm_intShisetsuNo, prm_strDate, prm_intShokushuKbn, prm_intEda, prm_intTimeKbn, prm_konkind, False)

                '栄養価を加算
                For i As Integer = 0 To pri_intHirituMax_S - 1
                    pri_dblEiyoHi_Sibou(i) = pri_dblEiyoHi_Sibou(i) + dblEiyoCal_S(i)
                Next i

            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''*********************************************************************************
    ''機能      : データを取得して、栄養価にデータを加算する 食事栄養計算用
    ''*********************************************************************************
    Public Sub subSumEiyo(ByVal prm_srtShnKey As clsBasePrint.srtShnKey, ByVal prm_dblHitoriBunG As Double)

        Dim dblEiyoCal() As Double '栄養素データ 食品エネルギー+穀類エネルギー
        Dim dblEiyoCal_Koku() As Double '栄養素データ 穀類エネルギーだけ

        Dim dblEiyoCal_S() As Double '栄養素データ 食品エネルギー+穀類エネルギー

        Try
            ' For this overload, values are looked up from the dish's group, code and branch for
            ' the given per-person grams rather than from menu keys.
            dblEiyoCal = fncGetEiyo(pri_srtHirituInfo, prm_srtShnKey, prm_dblHitoriBunG, False)
            dblEiyoCal_Koku = fncGetEiyo(pri_srtHirituInfo, prm_srtShnKey, prm_dblHitoriBunG, True)

            '栄養価を加算
            For i As Integer = 0 To pri_intHirituMax - 1
                pri_dblEiyoHi(i) = pri_dblEiyoHi(i) + dblEiyoCal(i)
                pri_dblEiyoHi_Koku(i) = pri_dblEiyoHi_Koku(i) + dblEiyoCal_Koku(i)
            Next i

            '自己比較表欄を印字する場合
            If pri_blnShibou = True Then
                dblEiyoCal_S = fncGetEiyo(pri_srtHirituInfo_S, prm_srtShnKey, prm_dblHitoriBunG, False)

                '栄養価を加算
                For i As Integer = 0 To pri_intHirituMax_S - 1
                    pri_dblEiyoHi_Sibou(i) = pri_dblEiyoHi_Sibou(i) + dblEiyoCal_S(i)
                Next i

            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    Public Function fncGetRatio(ByVal prm_intKind As Integer) As Double
        Try
            ' Any kind outside 1 to 6 returns 0.
            fncGetRatio = 0

            Select Case prm_intKind
                Case 1
                    'タンパク：脂質：糖質のエネルギー比
                    fncGetRatio = pri_clsPrintFunc.fncGetCalRatio(pri_dblEiyoHi_Koku(0), pri_dblEiyoHi(0), clsEnum.e_cal_ratio_kbn.kokurui)
                Case 2
                    'PFC比：炭水化物（g)
                    fncGetRatio = pri_clsPrintFunc.fncGetCalRatio(pri_dblEiyoHi(5), pri_dblEiyoHi(0), clsEnum.e_cal_ratio_kbn.tansuikabutu)
                Case 3
                    'PFC比：脂質（g)
                    fncGetRatio = pri_clsPrintFunc.fncGetCalRatio(pri_dblEiyoHi(3), pri_dblEiyoHi(0), clsEnum.e_cal_ratio_kbn.sisitu)

                Case 4
                    '水　達成率(％)
                    fncGetRatio = pri_clsPrintFunc.fncGetRatio(pri_dblEiyoHi(2), pri_dblEiyoHi(1), 1)
                Case 5
                    '無機質１（食塩）達成率(％)
                    fncGetRatio = pri_clsPrintFunc.fncGetRatio(pri_dblEiyoHi(4), pri_dblEiyoHi(3), 1)
                Case 6
                    'PFC比：タンパク質（g)
                    fncGetRatio = pri_clsPrintFunc.fncGetCalRatio(pri_dblEiyoHi(1), pri_dblEiyoHi(0), clsEnum.e_cal_ratio_kbn.tanpaku)
            End Select
            Return fncGetRatio
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function
    ''' <summary>
    ''' ＰＦＣ比の計算SMP　自己比較表用計算　
    ''' </summary>
    ''' <param name="prm_intKind"></param>
    ''' <returns></returns>
    Public Function fncGetRatioSMP(ByVal prm_intKind As Integer) As Double
        Dim dblTtl As Double
        Try
            fncGetRatioSMP = 0
            '自己比較表欄を設定しない場合、0を返却
            If pri_blnShibou = False Then
                Return fncGetRatioSMP
            End If

            ' Each share below is its value over this sum times 10, so the three shares sum to
            ' about 10 before rounding.
            dblTtl = pri_dblEiyoHi_Sibou(0) + pri_dblEiyoHi_Sibou(1) + pri_dblEiyoHi_Sibou(2)

            Select Case prm_intKind
                Case 1
                    'PFC比合計がゼロではない時計算実施
                    If dblTtl <> 0 Then
                        ' Example: totals 20, 30 and 50 give a sum of 100, so kind 1 is 20 / 100 *
                        ' 10 = 2, passed to fncHasuShori in sisyagonyu mode with 1; a zero sum
                        ' leaves 0.
                        fncGetRatioSMP = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (pri_dblEiyoHi_Sibou(0) / dblTtl * 10), 1)
                    End If
                Case 2
                    If dblTtl <> 0 Then
                        fncGetRatioSMP = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (pri_dblEiyoHi_Sibou(1) / dblTtl * 10), 1)
                    End If
                Case 3
                    If dblTtl <> 0 Then
                        fncGetRatioSMP = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (pri_dblEiyoHi_Sibou(2) / dblTtl * 10), 1)
                    End If

            End Select

            Return fncGetRatioSMP
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    Private Function fncGetEiyo(ByVal prm_srtEiyoInfo() As clsShard.srtEiyoka, ByVal prm_intShisetsuNo As Integer, ByVal prm_strDate As String, _
                                ByVal prm_intShokushuKbn As Integer, ByVal prm_intEda As Integer, ByVal prm_intTimeKbn As Integer, _
                                ByVal prm_konkind As clsEnum.e_kon_kind, ByVal prm_kokurui As Boolean) As Double()
        Try
            'prm_kokurui = True 穀類栄養素 の値を取得
            'prm_kokurui = False 食品栄養素の兼ね合わせを取得　(既存の献立機能をクラス変換したのみ）
            If prm_kokurui = False Then
                ' For menu keys, either routine's array is returned as is, without the
                ' fncEiyoDecKetaFormat step the dish-key overload applies.
                Return pri_clsCom.fncGetKonEiyokaSisetu(prm_srtEiyoInfo, prm_intShisetsuNo, prm_intTimeKbn, prm_intShokushuKbn, _
                                                        prm_intEda, prm_strDate, , , , prm_konkind)
            Else
                Return pri_clsCom.fncGetKokuruiEiyoka(prm_srtEiyoInfo, prm_intShisetsuNo, prm_intTimeKbn, prm_intShokushuKbn, prm_intEda, prm_strDate, , False, prm_konkind)
            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    Private Function fncGetEiyo(ByVal prm_srtEiyoInfo() As clsShard.srtEiyoka, ByVal prm_srtShnKey As clsBasePrint.srtShnKey, ByVal prm_dblHitoriBunG As Double, _
                                ByVal prm_kokurui As Boolean) As Double()
        Dim dblBuf() As Double = Nothing
        Dim strWhere As String

        Try
            'prm_kokurui = True 穀類栄養素の値を取得
            'prm_kokurui = False 食品栄養素の兼ね合わせを取得　(既存の献立機能をクラス変換したのみ）
            If prm_kokurui = False Then
                '兼ね合わせまたは食品
                dblBuf = pri_clsCom.fncGetEiyoka(prm_srtEiyoInfo, prm_srtShnKey.intGun, prm_srtShnKey.intCode, prm_srtShnKey.strEda, prm_dblHitoriBunG)
            Else
                ' This condition limits the lookup to foods whose grain flag is 1, giving the
                ' grain-only values.
                strWhere = "M_食品.穀類フラグ = 1"
                dblBuf = pri_clsCom.fncGetEiyoka(prm_srtEiyoInfo, prm_srtShnKey.intGun, prm_srtShnKey.intCode, prm_srtShnKey.strEda, prm_dblHitoriBunG, , , strWhere)
            End If

            ' Both branches pass through the same decimal formatting, so the totals add values
            ' already formatted per nutrient definition.
            Return pri_clsPrintFunc.fncEiyoDecKetaFormat(dblBuf, prm_srtEiyoInfo)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    ''' <summary>
    ''' 栄養価を初期化します
    ''' </summary>
    Public Sub subSumEiyoClear()

        Try
            ' Only the totals are reset; the fetched nutrient definitions stay, so subSetInit need
            ' not run again between groups.
            For i As Integer = 0 To pri_intHirituMax - 1
                pri_dblEiyoHi(i) = 0
                pri_dblEiyoHi_Koku(i) = 0
            Next i

            ' The Sibou totals are zeroed only while the flag is True, matching the only case in
            ' which subSumEiyo adds to them.
            If pri_blnShibou = True Then
                For i As Integer = 0 To pri_intHirituMax_S - 1
                    pri_dblEiyoHi_Sibou(i) = 0
                Next i
            End If
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub
End Class
