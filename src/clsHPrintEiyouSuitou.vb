' Builds a nutrient intake report for one facility, date range, food type and menu variant. Each
' food row is totalled by per-person amount into food-composition groups, and each group's total
' is averaged over the number of days and compared with its base amount. The footer adds overall
' nutrient averages, reference values, sufficiency rates and intake ratios. subSetCondition must
' fill pri_srtCdtn before the overridden steps, since they all read it. fncOvrInitBefore seeds
' pro_ListShnKsi and pri_ListEiyo, and subOvrDataSet accumulates into them (and into
' pri_clsPrintFuncEiyoHiritu) before subOutputData writes the sheet.
Imports System.Data.SqlServerCe
Imports AdvanceSoftware.VBReport7
Imports FarPoint.Win.Spread.CellType

Public Class clsHPrintEiyouSuitou
    Inherits clsBasePrint

#Region "宣言　変数、定数など"
#Region "列挙"
    '*** ヘッダー関係列挙 ***
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Header column numbers only; the row is chosen by the caller in subOvrHeadItemSet, so
        ''' shisetsu (row 2) and date_YMD (row 3) can both use column 1.
        ''' </summary>
        title = 6
        shisetsu = 1
        date_YMD = 1
        kon_kind = 5
        shokushu = 7
        eda = 11
        ShnKsiGrp = 13
        print_date = 19
        ouin = 15
        ouin_offx = 1
    End Enum

    '*** フッター関係列挙 ***
    Private Enum c_footer_col As Integer
        ''' <summary>
        ''' Columns of the intake-ratio footer line, filled in subSetListFooter with fncGetRatio(1)
        ''' to fncGetRatio(5) in this order.
        ''' </summary>
        kokumotsu = 10
        tansuikabutsu = 12
        shishitsu = 14
        tanpaku_d = 16
        shishitsu_d = 18
    End Enum

    '*** 帳票レイアウトに関わる列挙 ***
    Private Enum c_list As Integer
        ''' <summary>
        ''' Sheet row positions: header lines, the first detail row, the first footer row, and how
        ''' many detail rows the template holds before rows must be inserted.
        ''' </summary>
        row_start_header = 1
        row_start_header_m = 5      '複数行にまたがって表示する時最上段
        row_start_item = 8
        row_start_footer = 60
        ''' <summary>
        ''' When the group count exceeds this value, subPageFormat inserts one copied row per extra
        ''' group, e.g. 55 groups give 3 inserted rows.
        ''' </summary>
        row_max = 52 '晩ごはんがある場合はここを変更
    End Enum

    '*** リスト列情報列挙 ***
    Protected Enum c_list_col As Integer
        ''' <summary>
        ''' Detail columns, passed as the first (column) argument of subDataItemSet; nutrient values
        ''' start at column 8 and use one column per nutrient.
        ''' </summary>
        shnksi_nm = 2
        kyuuyo_sum = 3
        kyuuyo_avr = 4
        kijun = 5
        sai_g = 6
        sai_hi = 7
        eiyo_start = 8
        eiyo_interval = 1
    End Enum

#End Region


#Region "構造体"
    '*****************************************************************
    '*** メンバー変数 ***
    '*****************************************************************
    '*** 検索条件構造体 ***
    Private Structure srtCdtn
        ''' <summary>
        ''' Filter chosen on the screen; each number/name pair feeds both the SQL conditions and the
        ''' header text.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No           '施設選択
        Dim srtDate As CdtnSub_RangeDt          '期間選択
        Dim srtShokushu As CdtnSub_No           '給食区分

        Dim srtEda As CdtnSub_No                '献立内容枝番号 
        Dim intKonKind As clsEnum.e_kon_kind    '食数区分
        Dim strKonKindNm As String              '食数名称

        Dim srtShnKsiGrp As CdtnSub_No          '食品構成グループ
    End Structure
    ''' <summary>
    ''' Single copy of the filter, read by every later step, so subSetCondition has to be called
    ''' before printing starts.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn                              '画面から受け取った検索条件

#End Region
#End Region


#Region "システム関数"
#Region "サブ"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        '*** システム関数 ***
        MyBase.New(prm_form)

        ' Created first because the ratio helper below is constructed with this instance.
        pro_clsHPrintFunc = New clsHPrintFunc(Me) '改＠20150911

        pri_clsPrintFuncEiyoHiritu = New clsPrintFuncEiyoHiritu(pro_clsHPrintFunc)
    End Sub

    '*******************************************************************************
    '*　機能：印刷データ検索条件の設定（画面から受け取った検索条件を構造体に設定） 
    '*******************************************************************************
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String, ByVal prm_intShnKsiGrpCd As Integer, ByVal prm_strShnKsiGrpNm As String)

        '*** 引数から値を取り出して設定 ***
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE

        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        ' The kind decides the data kind and table name in fncOvrGetDataTable, and yotei also adds
        ' a lot-number condition there.
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        pri_srtCdtn.srtShnKsiGrp.intNo = prm_intShnKsiGrpCd
        pri_srtCdtn.srtShnKsiGrp.strNm = prm_strShnKsiGrpNm
    End Sub
#End Region


#Region "ファンクション"
    ''' <summary>
    ''' Prepares per-group containers before any data row is read; subOvrDataSet and subGetEiyo rely
    ''' on the keys created here.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        '*** クラス初期化前処理 ***

        Try
            ' Detail output begins at row 8 of the template.
            Call subSetRowStart(c_list.row_start_item)
            Call pri_clsPrintFuncEiyoHiritu.subSetInit(False)

            ' Fills pro_ListShnKsi and pro_intShnKsiCdList for the chosen group set; the returned
            ' count drives the list loops, the row insertion and the seeding loop below.
            pri_intOutputCnt = pro_clsHPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.srtShnKsiGrp.intNo, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtShokushu.intNo, pro_ListShnKsi, pro_intShnKsiCdList)

            For ii As Integer = 0 To pri_intOutputCnt - 1
                ' One zeroed sum per nutrient; subGetEiyo adds into this array by index, so its
                ' length must match pro_intEiyoMax.
                Dim ary(pro_intEiyoMax - 1) As Double
                Dim intShnKsiCd As Integer = pro_intShnKsiCdList(ii)
                ' Hashtable.Add raises ArgumentException on a repeated key, so each code in the
                ' list must be distinct; a code missing here is skipped later by subGetEiyo and
                ' subSetListData_Eiyo.
                pri_ListEiyo.Add(intShnKsiCd, ary)
            Next

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Selects actual or planned meal-plan food rows for the filter, restricted to the chosen
    ''' food-composition group set.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        '**********************************************************************************
        '*　機能：実績・予定データの検索を行うSQL文を生成し、DBアクセスを行う。
        '**********************************************************************************

        Try
            Dim eDataKind As clsEnum.e_data_kind
            ' Actual (jisseki) uses the p_Print2_jsk query, any other kind the planned one.
            eDataKind = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print2_jsk, clsEnum.e_data_kind.p_Print2_yti), clsEnum.e_data_kind)

            Dim strTbl As String
            ' Table name is built from the kind's prefix so the WHERE clause can qualify its
            ' columns with the same name.
            strTbl = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "食品"

            'WHERE句を取得
            Dim strSqlWhere As String = pro_clsHPrintFunc.fncGetSqlWhere(strTbl, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo) '改＠20150911

            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                ' Planned data is limited to rows whose lot number is 0.
                strSqlWhere = strSqlWhere & " AND (" & strTbl & ".ロット番号 = 0)" & Environment.NewLine
            End If

            ' The group code is passed as text as the last argument to narrow the rows to that
            ' group set.
            Return pro_clsDb.fncGetTblData(eDataKind, "", strSqlWhere, "", CStr(pri_srtCdtn.srtShnKsiGrp.intNo))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Fills title, seal, filter names and print date on rows 1 to 3, then nutrient names and units
    ''' across the detail columns.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        '***************************************************************
        '*　機能：ヘッダー部に表示するデータを設定する
        '****************************************************************   
        Try
            Dim intRowCnt As Integer

            '＜ヘッダー項目の設定＞
            intRowCnt = 1
            ' Row 1 holds title and seal; row 2 the facility; row 3 the period, kind, food type,
            ' menu variant, group set and print date.
            Call subHeadItemSetTitle(c_header_col.title, intRowCnt)
            Call subHeadItemSetOuin(c_header_col.ouin, intRowCnt)

            intRowCnt = 2
            Call subHeadItemSetItem(c_header_col.shisetsu, intRowCnt, pri_srtCdtn.srtShisetsu.strNm, False)        '施設名
            intRowCnt = 3
            Dim strDate As String = fncGetYmdJp(pri_srtCdtn.srtDate, False, False)             '期間
            Call subHeadItemSetItem(c_header_col.date_YMD, intRowCnt, strDate, False)                          '期間
            Call subHeadItemSetItem(c_header_col.kon_kind, intRowCnt, pri_srtCdtn.strKonKindNm, False)          '食数区分
            Call subHeadItemSetItem(c_header_col.shokushu, intRowCnt, pri_srtCdtn.srtShokushu.strNm, False)     '給食区分
            Call subHeadItemSetItem(c_header_col.eda, intRowCnt, pri_srtCdtn.srtEda.strNm, False)               '栄養別献立表名
            Call subHeadItemSetItem(c_header_col.ShnKsiGrp, intRowCnt, pri_srtCdtn.srtShnKsiGrp.strNm, False)    '食品構成グループ
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRowCnt)

            ' Nutrient names start at row 5 and units are written two rows lower, at row 7, both
            ' from column 8.
            intRowCnt = c_list.row_start_header_m
            Call subHeadItemSetEiyoNm(intRowCnt, c_list_col.eiyo_start, 1)
            intRowCnt += 2
            Call subHeadItemSetEiyoTani(intRowCnt, c_list_col.eiyo_start)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads every data row, adds its amount to the matching group and its nutrients to that
    ''' group's sums, then formats the sheet and writes the list and footer.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        '**************************************************
        '*　機能：帳票データ設定
        '**************************************************
        Dim rowData As DataRow

        Try

            ' The day count rises each time the date differs from the previous row, so it equals
            ' the number of distinct dates only when rows arrive grouped by date.
            Dim strOldDate As String = ""       '改ページ用
            Dim intOldTimeKbn As Integer = -1
            Dim intDayCnt As Integer = 0        'ページ集計用

            Dim strDate As String
            Dim intTimeKbn As Integer
            Dim shnKey As srtShnKey
            Dim decHitoriG As Decimal
            Dim decWariai As Decimal
            Dim intFukugouFlg As Integer
            Dim blnShushokuFlg As Boolean

            Dim intShnKsiCd As Integer

            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                rowData = prm_dt.Rows(ii)
                strDate = rowData("献立日").ToString
                intTimeKbn = Integer.Parse(CStr(rowData("時間区分")))
                intShnKsiCd = Integer.Parse(CStr(rowData("食品構成コード")))
                ' Example: dates A, A, B, B, C give 3 days; A, B, A would give 3 as well.
                If strDate <> strOldDate Then
                    intDayCnt += 1
                End If

                shnKey = fncCreateShnKey(rowData)

                decHitoriG = Decimal.Parse(CStr(rowData("一人分量g")))
                decWariai = Decimal.Parse(CStr(rowData("戻し率")))
                intFukugouFlg = Integer.Parse(CStr(rowData("複合食品存在フラグ")))

                blnShushokuFlg = Boolean.Parse(CStr(rowData("熱損耗フラグ")))

                ' A compound food (flag 1) is split into its component foods, each charged to its
                ' own group; otherwise the row is charged directly to its own group code.
                If intFukugouFlg = 1 Then
                    '複合食品の場合
                    Call fucCalcSesshuRyouExec_Fukugou(clsEnum.e_shnkousei_grp.shnksi, pro_ListShnKsi, shnKey, decHitoriG, -1, Nothing, blnShushokuFlg, pri_srtCdtn.srtShnKsiGrp.intNo)
                Else
                    ' Adds the row's amount to its group total, then adds its nutrient values to
                    ' that group's sums.
                    Call pro_clsHPrintFunc.subCalcSesshuRyou(pro_ListShnKsi, shnKey, decHitoriG, intShnKsiCd, decWariai, intFukugouFlg, pri_srtCdtn.srtShnKsiGrp.intNo)
                    Call subGetEiyo(shnKey, Double.Parse(CStr(decHitoriG)), blnShushokuFlg, intShnKsiCd)      '栄養取得
                End If

                strOldDate = strDate
                intOldTimeKbn = intTimeKbn

                '*** 処理件数、経過表示カウントUP ***
                If Not fncPrgrsBarCountUp() Then
                    ' When fncPrgrsBarCountUp returns False the loop stops here and neither the
                    ' frame nor the data is written.
                    Exit Sub
                End If
            Next

            ' Formatting and row insertion must happen before subOutputData, which writes rows
            ' that may only exist after insertion.
            Call subPageFormat()        '枠出力

            Call subOutputData(intDayCnt)    '項目出力

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the nutrients of one food portion to the running per-group sums and to the intake-ratio
    ''' helper; the group code argument is only read.
    ''' </summary>
    Private Sub subGetEiyo(ByVal prm_srtShnKey As srtShnKey, ByVal prm_dblHitoriBunG As Double, ByVal prm_blnNetuFlg As Boolean, ByRef prm_intShnKsiCd As Integer)
        '*******************************************************************************
        '*　機能：栄養価取得処理 
        '*******************************************************************************
        Try
            Dim dblSumEiyo() As Double
            Dim dblEiyo() As Double
            Dim ii As Integer

            ' Foods whose group was not seeded in fncOvrInitBefore contribute nothing, not even to
            ' the intake ratios.
            If Not pri_ListEiyo.ContainsKey(prm_intShnKsiCd) Then Exit Sub

            ' Without nutrient definitions the sums are left unchanged, but the ratio helper still
            ' receives the portion.
            If pro_srtEiyoInfo IsNot Nothing Then

                ' Nutrient values for the given grams, taking the heat-loss flag and the system
                ' heat setting into account.
                dblEiyo = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, CStr(prm_srtShnKey.intGun), CStr(prm_srtShnKey.intCode), prm_srtShnKey.strEda, prm_dblHitoriBunG, prm_blnNetuFlg, pro_sys_inf.netu)

                ' Values are rounded to each nutrient's display digits before summing, so the sums
                ' add up rounded figures.
                dblEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)

                dblSumEiyo = CType(pri_ListEiyo(prm_intShnKsiCd), Double())

                ' Element-wise addition; the stored array from fncOvrInitBefore must be at least
                ' as long as dblEiyo.
                For ii = 0 To dblEiyo.Length - 1
                    dblSumEiyo(ii) = dblSumEiyo(ii) + dblEiyo(ii)
                Next
                ' Writing the array back keeps the Hashtable entry pointing at the updated sums.
                pri_ListEiyo(prm_intShnKsiCd) = dblSumEiyo ' 合計を更新した配列をHashtableにセット
            End If

            ' The portion is also fed to pri_clsPrintFuncEiyoHiritu, whose totals fncGetRatio
            ' reads in the footer.
            pri_clsPrintFuncEiyoHiritu.subSumEiyo(prm_srtShnKey, prm_dblHitoriBunG)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Splits a compound food's per-person grams among its components from M_複合食品 and charges each
    ''' component to its group; returns True once components were processed, False when none exist.
    ''' </summary>
    Private Function fucCalcSesshuRyouExec_Fukugou(ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp, ByRef prm_ListShnKsi As Hashtable, ByVal prm_srtShnKey As srtShnKey, ByVal decHitoriG As Decimal, ByVal prm_intEiyoMax As Integer, ByVal prm_srtEiyoInfo() As clsShard.srtEiyoka, ByVal prm_blnNetsu As Boolean, Optional ByVal prm_intShnKsiGrpCd As Integer = -1) As Boolean
        Try

            Dim blnImmediately As Boolean = False
            Dim strSQL As String = ""

            strSQL = "TBL.食品群 = {0} AND TBL.食品コード = {1} AND TBL.食品枝番 = '{2}' "
            strSQL = strSQL.Replace("TBL.", "M_複合食品.")
            ' Numbers are formatted in directly; the branch text goes through fncStzSql before
            ' being placed inside quotes.
            strSQL = String.Format(strSQL, prm_srtShnKey.intGun, prm_srtShnKey.intCode, pro_clsDb.fncStzSql(prm_srtShnKey.strEda))

            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_fukugou, "", strSQL)
                With dt
                    ' With no component rows the compound food adds nothing and the function
                    ' returns False.
                    If .Rows.Count = 0 Then
                        Exit Function
                    End If
                    Dim hituyou As Decimal
                    Dim goukei As Decimal = 0
                    Dim saishu As Integer

                    Dim rowData As DataRow
                    Dim srtFukugou As srtShnKey

                    Dim srtShnKsiKey As srtShnKsi
                    Dim intShnKsiCd As Integer
                    Dim decShnKsiCd As Decimal


                    saishu = .Rows.Count - 1
                    For ii As Integer = 0 To saishu
                        rowData = .Rows(ii)

                        srtFukugou = New srtShnKey
                        srtFukugou.intGun = Integer.Parse(CStr(rowData("構成食品群")))
                        srtFukugou.intCode = Integer.Parse(CStr(rowData("構成食品コード")))
                        srtFukugou.strEda = rowData("構成食品枝番").ToString

                        ' Every component but the last gets grams times its percentage, rounded
                        ' with fncHasuShori; example 200 g with 60, 25, 15 percent gives 120 and
                        ' 50.
                        If ii <> saishu Then
                            hituyou = decHitoriG * (Decimal.Parse(CStr(rowData("構成比率"))) / 100D)
                            hituyou = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, hituyou, 2) '小数点第二位四捨五入
                            goukei += hituyou
                        Else
                            ' The last component takes the remainder (200 − 170 = 30 in the
                            ' example), so the parts add up to the original grams; if rounding
                            ' made earlier parts exceed it, the last gets 0.
                            hituyou = decHitoriG - goukei
                            If hituyou < 0 Then hituyou = 0
                        End If

                        ' Component group code comes back through the ByRef argument, -1 when the
                        ' component has no assignment in the chosen group set.
                        decShnKsiCd = fncGetShnKsiCd(prm_intGrpCd, srtFukugou, intShnKsiCd, prm_intShnKsiGrpCd)

                        If intShnKsiCd <> -1 Then
                            ' Components whose group is not part of the printed list are skipped
                            ' entirely.
                            If prm_ListShnKsi.ContainsKey(intShnKsiCd) Then
                                srtShnKsiKey = CType(prm_ListShnKsi(intShnKsiCd), srtShnKsi)
                                srtShnKsiKey.decTotal = srtShnKsiKey.decTotal + hituyou
                                ' The retrieved srtShnKsi is a working value, so the new total
                                ' must be stored back into the Hashtable.
                                prm_ListShnKsi(intShnKsiCd) = srtShnKsiKey

                                ' The component's own key and grams are used for nutrients, so the
                                ' compound food itself is never looked up for nutrient values.
                                Call subGetEiyo(srtFukugou, Double.Parse(CStr(hituyou)), prm_blnNetsu, intShnKsiCd)    '栄養価取得
                            End If
                        End If
                    Next
                    ' Reached only after every component row was handled.
                    blnImmediately = True
                End With
            End Using

            Return blnImmediately

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Looks up a food's composition code within one group set in m_shnksi_wariate; the code is
    ''' returned through prm_intShnKsiCd (-1 when absent), which is what callers use.
    ''' </summary>
    Private Function fncGetShnKsiCd(ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp, ByVal prm_srtShnKey As srtShnKey, ByRef prm_intShnKsiCd As Integer, ByVal prm_intShnKsiGrpCd As Integer) As Integer
        '*******************************************************************************
        '*　機能：食品構成コード取得
        '*　戻値：True(食品構成の献立即出力真) False(食品構成の献立即出力偽)
        '*******************************************************************************
        Try
            Dim blnImmediately As Boolean = False
            Dim intNewGrpCd As Integer = -1
            Dim strCol As String = ""
            Dim strSQL As String = ""
            strSQL = "TBL.食品群 = {0} AND TBL.食品コード = {1} AND TBL.食品枝番 = '{2}' "
            strSQL = strSQL.Replace("TBL.", "")
            ' Column names are left unqualified here; the branch text goes through fncStzSql
            ' before being placed inside quotes.
            strSQL = String.Format(strSQL, prm_srtShnKey.intGun, prm_srtShnKey.intCode, pro_clsDb.fncStzSql(prm_srtShnKey.strEda))

            Dim strWhere As String
            strWhere = " AND 食品構成グループコード = {0} "
            ' Limits the lookup to the group set chosen on the screen.
            strSQL = strSQL & String.Format(strWhere, prm_intShnKsiGrpCd)

            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi_wariate, "", strSQL)
                With dt
                    If .Rows.Count > 0 Then
                        strCol = "食品構成コード"
                        ' If several rows match, the first one decides the code.
                        intNewGrpCd = Integer.Parse(CStr(.Rows(0)(strCol)))
                        blnImmediately = True
                    End If
                End With
            End Using
            ' Overwrites the caller's variable on every call, so a stale code never survives a
            ' failed lookup.
            prm_intShnKsiCd = intNewGrpCd

            ' CInt of a Boolean in Visual Basic gives -1 for True and 0 for False.
            Return CInt(blnImmediately)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

#End Region
#End Region


#Region "帳票用関数"
    '*******************************************************************************
    '*　機能：ページの書式設定処理
    '*******************************************************************************
    Private Sub subPageFormat()

        ' Applies each nutrient's decimal digits to its column and adds rows for groups beyond the
        ' template capacity.
        Try
            Dim intCnt As Integer
            Dim intStartRow As Long

            For intCnt = 0 To pro_intEiyoMax - 1
                ' The first argument uses 8 + index, the same position at which
                ' subSetListData_Eiyo writes nutrient index as a column, so each nutrient column
                ' gets its own digits.
                Call subCellFormat(c_list.row_start_item + intCnt, c_list_col.eiyo_start, c_list.row_start_item + intCnt, 61, pro_srtEiyoInfo(intCnt).deci_keta)

            Next

            ' Up to 52 groups fit the template without changes.
            If pri_intOutputCnt > c_list.row_max Then '＠複数件表示
                intStartRow = 53 '＠複数件数表示
                ' The loop runs from 53 to the group count inclusive, adding one copied row per
                ' extra group.
                For irch As Long = intStartRow To pri_intOutputCnt '＠複数件数表示
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2) '＠複数件表示
                Next
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the nutrient grand-total array, fills it while writing the list, then hands it to
    ''' the footer, so the two calls must stay in this order.
    ''' </summary>
    Private Sub subOutputData(ByVal prm_intDayCnt As Integer)
        '*******************************************************************************
        '*　機能：データ出力処理
        '*******************************************************************************
        Try
            Dim dblEiyoTotal(pro_intEiyoMax - 1) As Double

            Call subSetListData(prm_intDayCnt, dblEiyoTotal)

            Call subSetListFooter(prm_intDayCnt, dblEiyoTotal)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per group in pro_intShnKsiCdList order: name, total grams, daily average,
    ''' base amount, difference and ratio, then the nutrient averages.
    ''' </summary>
    Private Sub subSetListData(ByVal prm_intDayCnt As Integer, ByRef prm_dblEiyoTotal() As Double)
        '*******************************************************************************
        '*　機能：リストにデータを設定する処理
        '*******************************************************************************
        Try
            Dim intColCnt As Integer
            Dim srtShnKsiKey As srtShnKsi
            Dim decKyuuyouG As Decimal
            Dim decTorihikiHi As Decimal
            Dim intRyouKbn As Integer

            ' pro_intRowCnt advances once per group, so the row after the last group is where the
            ' footer logic starts looking.
            For ii As Integer = 0 To pri_intOutputCnt - 1
                intRyouKbn = pro_intShnKsiCdList(ii)

                srtShnKsiKey = CType(pro_ListShnKsi(intRyouKbn), srtShnKsi)

                '食品構成名
                intColCnt = c_list_col.shnksi_nm
                Call subDataItemSet(intColCnt, pro_intRowCnt, srtShnKsiKey.strNm, False)

                '合計支給量
                intColCnt = c_list_col.kyuuyo_sum
                decKyuuyouG = srtShnKsiKey.decTotal
                Call subDataItemSet(intColCnt, pro_intRowCnt, CDbl(decKyuuyouG))

                '平均支給量、数値型
                intColCnt = c_list_col.kyuuyo_avr
                ' Average per day; with no data rows the day count is 0 and the Decimal division
                ' raises DivideByZeroException, which the Catch below wraps.
                decTorihikiHi = decKyuuyouG / prm_intDayCnt
                decTorihikiHi = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTorihikiHi, 2) '小数点第二位四捨五入
                Call subDataItemSet(intColCnt, pro_intRowCnt, CDbl(decTorihikiHi))
                ' From here the average, not the total, is used for difference and ratio; example
                ' 700 g over 7 days gives 100 g per day.
                decKyuuyouG = decTorihikiHi

                '摂取量基準
                intColCnt = c_list_col.kijun
                decTorihikiHi = srtShnKsiKey.decBase
                Call subDataItemSet(intColCnt, pro_intRowCnt, CDbl(decTorihikiHi))

                '摂取量差
                intColCnt = c_list_col.sai_g
                ' Example: average 100 g and base 80 g give a difference of 20 g.
                decTorihikiHi = decKyuuyouG - decTorihikiHi '摂取量差
                Call subDataItemSet(intColCnt, pro_intRowCnt, CDbl(decTorihikiHi))

                '摂取量比 
                intColCnt = c_list_col.sai_hi
                decTorihikiHi = 0                   '摂取量基準が未入力の場合は100％にしない、データ確認時に摂取量基準すべき食品が算出されないため
                ' Ratio is computed only for a positive base; example 100 / 80 × 100 = 125. A zero
                ' or negative base leaves the ratio at 0.
                If srtShnKsiKey.decBase > 0 Then
                    decTorihikiHi = (decKyuuyouG / srtShnKsiKey.decBase) * 100D    '摂取量比
                End If
                decTorihikiHi = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTorihikiHi, 1) '小数点第一位四捨五入
                Call subDataItemSet(intColCnt, pro_intRowCnt, CDbl(decTorihikiHi))

                '明細の栄養価(平均)を出力する
                Call subSetListData_Eiyo(prm_intDayCnt, intRyouKbn, prm_dblEiyoTotal)

                ' Moves to the next detail row.
                pro_intRowCnt += 1
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one group's nutrient averages across the row and adds its raw sums into the grand
    ''' total for the footer.
    ''' </summary>
    Private Sub subSetListData_Eiyo(ByVal prm_intDayCnt As Integer, ByVal prm_intShnKsiCd As Integer, ByRef prm_dblEiyoTotal() As Double)
        '**********************************************************************************
        '*　機能：リストの栄養価に設定する
        '**********************************************************************************
        Try
            Dim dblEiyo() As Double
            Dim dblEiyoAvr As Double

            ' Groups without a seeded sum array leave their nutrient columns and the grand total
            ' untouched.
            If Not pri_ListEiyo.ContainsKey(prm_intShnKsiCd) Then Exit Sub

            dblEiyo = CType(pri_ListEiyo(prm_intShnKsiCd), Double())

            '栄養素の平均値を編集する
            For jj As Integer = 0 To pro_intEiyoMax - 1
                '栄養価(平均値)
                dblEiyoAvr = pro_clsPrintFunc.fncGetHeikin(dblEiyo(jj), prm_intDayCnt, pro_srtEiyoInfo(jj).deci_keta)
                ' Column 8 + jj, matching the nutrient name and unit columns set in the header.
                subDataItemSet(c_list.row_start_item + jj, pro_intRowCnt, dblEiyoAvr)

                ' Unaveraged sums are accumulated, so the footer average divides the grand sum by
                ' the same day count.
                prm_dblEiyoTotal(jj) += dblEiyo(jj)
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes overall nutrient averages, reference values and sufficiency rates on three
    ''' consecutive rows, then the five intake ratios five rows below the first.
    ''' </summary>
    Private Sub subSetListFooter(ByVal prm_intDayCnt As Integer, ByVal prm_dblEiyoTotal() As Double)
        '**********************************************************************************
        '*　機能：リストフッター情報を設定する
        '**********************************************************************************
        Try
            Dim dblRitu As Double
            Dim intRowCnt As Integer
            Dim dblSumEiyoAvr As Double
            Dim dblKijun As Double()

            ' The footer starts at row 60 unless the detail rows already reached it; e.g. if 55
            ' groups start at row 8, the counter ends at 63 and the footer starts at row 63.
            If pro_intRowCnt < c_list.row_start_footer Then
                intRowCnt = c_list.row_start_footer
            Else
                intRowCnt = pro_intRowCnt
            End If

            ' Reference values for the facility and food type, one per nutrient index.
            dblKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, , , pri_srtCdtn.srtShokushu.intNo)

            For ii As Integer = 0 To pro_intEiyoMax - 1
                '栄養価(平均値)
                dblSumEiyoAvr = pro_clsPrintFunc.fncGetHeikin(prm_dblEiyoTotal(ii), prm_intDayCnt, pro_srtEiyoInfo(ii).deci_keta)
                ' Average on the first footer row, reference value on the next, sufficiency rate
                ' on the third, each in the nutrient's column.
                subDataItemSet(c_list.row_start_item + ii, intRowCnt, dblSumEiyoAvr)
                '基準値
                subDataItemSet(c_list.row_start_item + ii, intRowCnt + 1, dblKijun(ii))
                '充足率
                dblRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblSumEiyoAvr, dblKijun(ii))
                ' Rate is derived from the rounded average and the reference value.
                subDataItemSet(c_list.row_start_item + ii, intRowCnt + 2, dblRitu)
            Next

            '<栄養素等摂取割合>
            intRowCnt = intRowCnt + 5
            '穀類
            dblRitu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(1)
            ' Intake ratios come from the totals that subGetEiyo fed into the ratio helper.
            subDataItemSet(CInt(c_footer_col.kokumotsu), intRowCnt, dblRitu)
            '糖質
            dblRitu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            subDataItemSet(CInt(c_footer_col.tansuikabutsu), intRowCnt, dblRitu)
            '脂質
            dblRitu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            subDataItemSet(CInt(c_footer_col.shishitsu), intRowCnt, dblRitu)
            '動物性たんぱく質
            dblRitu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)
            subDataItemSet(CInt(c_footer_col.tanpaku_d), intRowCnt, dblRitu)
            '動物性脂質
            dblRitu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(5)
            subDataItemSet(CInt(c_footer_col.shishitsu_d), intRowCnt, dblRitu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region


#Region "変数"
    '***********************
    '*** メンバー変数 ***
    '***********************
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Collects portions during data reading and supplies the five footer ratios; initialised with
    ''' subSetInit(False) before reading starts.
    ''' </summary>
    Private pri_clsPrintFuncEiyoHiritu As clsPrintFuncEiyoHiritu

    ''' <summary>
    ''' Number of groups returned by fncGetShnKsiInfo; bounds the list loop and decides row
    ''' insertion.
    ''' </summary>
    Private pri_intOutputCnt As Integer

    ''' <summary>
    ''' Group codes in print order, read by index together with pri_intOutputCnt.
    ''' </summary>
    Protected pro_intShnKsiCdList() As Integer
    ''' <summary>
    ''' Group code to srtShnKsi holding name, base and the running gram total.
    ''' </summary>
    Protected pro_ListShnKsi As New Hashtable

    ''' <summary>
    ''' Group code to Double array of per-nutrient sums, seeded with zeros in fncOvrInitBefore.
    ''' </summary>
    Private pri_ListEiyo As New Hashtable
#End Region


End Class
