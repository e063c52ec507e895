''' <summary>
''' Produces a report that compares average daily nutrient intake with intake standards and shows
''' protein, fat and carbohydrate as shares of energy, each drawn as a radar chart image placed on
''' the sheet. As overrides of clsBasePrint, fncOvrInitBefore sizes the per-nutrient arrays and
''' loads nutrient master data and standard values, fncOvrGetDataTable selects dish rows for the
''' conditions stored by subSetCondition, and subOvrDataSet sums nutrients per menu date, derives
''' averages, ratios and PFC percentages, copies them into the graph arrays and, when output is on,
''' writes cells and charts. subOvrOutputFinal then deletes the chart image files. The nutrient
''' arrays, pri_EiyoNoList and pro_srtEiyoInfo share one index order taken from pri_intEiyoNoList,
''' so fncOvrInitBefore must run before subOvrDataSet, and any change to the number list must come
''' before the arrays are sized. The protected per-dish helpers recompute both charts' data for a
''' chosen subset of dishes from the sums kept by subOvrDataSet.
''' </summary>
Public Class clsPrintPFCGraph
    Inherits clsBasePrint

    ''' <summary>
    ''' Bare file names of the two chart images; subCreateGrpah prefixes them with pro_picDir when
    ''' drawing and passes the bare name when placing the image on the sheet.
    ''' </summary>
    Private Const conImgFileNm_S As String = "TSS_PFC_S.bmp"
    Private Const conImgFileNm_P As String = "TSS_PFC_P.bmp"

    '■項目行情報
    Protected Enum c_list
        row_start_header = 1
        ''' <summary>
        ''' First sheet row of the intake table; subOutputData writes one row per nutrient downward
        ''' from here, so the default 14 nutrients fill rows 10 to 23, below the PFC block that
        ''' starts at row 34.
        ''' </summary>
        row_start_list_s = 10
        row_start_list_p = 34
    End Enum
    '■ヘッダ項目情報
    Protected Enum c_header_col
        ''' <summary>
        ''' Column positions for header items in subOvrHeadItemSet; several members share a value
        ''' (title and sst_kbn_nm are both 14, date_YMD and notes are both 1) and are told apart
        ''' only by the second position argument passed with them.
        ''' </summary>
        title = 14      ''タイトル
        date_YMD = 1
        kon_no = 3
        notes = 1
        kon_kind = 7
        eda = 9
        zanshoku = 11
        sst_kbn_nm = 14
        school = 22
        print_date = 25
    End Enum
    ''' <summary>
    ''' Size of every PFC array; slot 0 is protein, 1 fat and 2 carbohydrate, the order
    ''' subCalcRation_PFC fills and pri_strGraph_P_Nm labels.
    ''' </summary>
    Private Const pri_conPFCCnt As Integer = 3
    ''' <summary>
    ''' Highest dish number; the per-dish arrays run 0 to 12, fncGetEiyoData reads only slots 1 to
    ''' 12, and a dish number from the data must stay within 0 to 12 to index pri_dblRyoNetu.
    ''' </summary>
    Private Const pri_conRyoNoMax As Integer = 12

    ''料理名
    Private pri_strListRyoNm() As String

    ''摂取基準 赤表示基準
    Private pri_intSesshuRed As Integer

    '■検索情報
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No                         '学校情報
        Dim srtEda As CdtnSub_No                            '枝番情報
        Dim srtDate As CdtnSub_RangeDt                      '日付
        '献立区分
        Dim intKonKind As e_kon_kind
        Dim strKonKindNm As String
        '残食考慮をするかどうか
        Dim intZanshoku As e_zanshoku
    End Structure
    ''' <summary>
    ''' Search conditions filled by subSetCondition and read by the query, the header and every
    ''' nutrient lookup in subGetEiyoData; subSetCdtnZanshoku can change only the leftover flag
    ''' afterward.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn
    ''学校番号=材料倍数
    Protected pro_intSstNo As Integer
    ''表示対象栄養価番号
    ''エネルギー,たんぱく質,脂質,炭水化物
    Private pri_intEiyoNoList() As Integer = {1, 3, 7, 15, 16, 18, 19, 31, 38, 39, 46, _
                                                13, 54, 53}
    ''表示対象栄養価数
    Protected pro_intEiyoCnt As Integer
    ''' <summary>
    ''' Copy of the nutrient numbers in list order, rebuilt by subGetEiyoInfo; IndexOf on it turns a
    ''' nutrient number into the array slot used by pro_srtEiyoInfo, the intake arrays and the
    ''' summed totals.
    ''' </summary>
    Private pri_EiyoNoList As New ArrayList    ''栄養価NO順

    ''エネルギー摂取量
    Protected Structure srtListData
        '名称
        Dim strName As String
        '単位
        Dim strTani As String
        '小数点桁数
        Dim intKeta As Integer
        '基準値(基準値)
        Dim dblBase As Double
        '実績値
        Dim dblJisseki As Double
        '充足率
        Dim dblRation As Double
    End Structure
    ''' <summary>
    ''' One entry per nutrient, sized in fncOvrInitBefore; dblBase comes from subGetBaseInfo, the
    ''' other fields from subCalcRation_Sesshu.
    ''' </summary>
    Private pri_SesshuData() As srtListData    ''摂取基準
    ''' <summary>
    ''' Fixed three PFC entries; dblBase holds the integer PFC standard from fncGetKijun and
    ''' dblJisseki the percentage of energy computed in subCalcRation_PFC.
    ''' </summary>
    Private pri_PFCData(pri_conPFCCnt - 1) As srtListData    ''PFC
    '' グラフデータ
    Protected pro_strGraph_S_Nm() As String       ''項目情報
    ''' <summary>
    ''' Filled from pri_SesshuData (or a per-dish copy) by subGetSesshuData and passed as the values
    ''' of the intake radar chart.
    ''' </summary>
    Protected pro_decGraph_S_Ration() As Decimal  ''6大栄養素
    Protected pro_dblGraph_S_Jisseki() As Double  ''6大栄養素
    ''' <summary>
    ''' Labels of the PFC chart, also returned as names by subGetEiyoInfo for graph kind 1.
    ''' </summary>
    Private pri_strGraph_P_Nm() As String = {"たんぱく質", "脂質", "炭水化物"}     ''項目情報
    ''' <summary>
    ''' Ratio of actual to standard PFC percentage; subGetPFCData writes a slot only when that
    ''' slot's standard is nonzero, so otherwise it keeps its earlier value, initially 0.
    ''' </summary>
    Protected pro_decGraph_P_Ration(pri_conPFCCnt - 1) As Decimal  ''PFC
    Protected pro_dblGraph_P_Jisseki(pri_conPFCCnt - 1) As Double  ''PFC

    '''''PFCバランスグラフ
    ''実績
    Protected pro_dblTotalNetu() As Double
    ''料理別 熱量
    Private pri_dblRyoNetu(pri_conRyoNoMax)() As Double
    ''' <summary>
    ''' Full paths returned by fncCreateImg for chart 0 and chart 1; a slot stays Nothing when its
    ''' chart was never drawn, and subOvrOutputFinal skips such slots.
    ''' </summary>
    Private pri_strFileNmList(1) As String    ''グラフ画像ファイル

    ''' <summary>
    ''' When False, subOvrDataSet skips the per-dish pass, so pri_dblRyoNetu stays all zeros and
    ''' pri_strListRyoNm holds only its slot 0.
    ''' </summary>
    Protected pro_blnRyoInfo As Boolean = False     ''料理情報を集計するかどうか
    ''' <summary>
    ''' Each constructor only forwards its arguments to the matching base constructor; no state of
    ''' this class is set, so subSetCondition is still needed before data is fetched.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub
    Public Sub New(ByVal prm_form As frmBaseOrg, _
                   ByVal prm_scale As Integer, _
                   ByVal pri_paperKind As e_youshi, _
                   ByVal prm_srtPrmkey As srtPrmKey, _
                   ByVal prm_clsDb As clsDbMain)
        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)

    End Sub
    Public Sub New(ByVal prm_form As frmBaseOrg, _
                   ByVal prm_srtPrmkey As srtPrmKey, _
                   ByVal prm_clsDb As clsDbMain)
        MyBase.New(prm_form, prm_srtPrmkey, prm_clsDb)

    End Sub
    '***************************************************************************
    '   機能: 検索条件の設定
    '   引数:   prm_intSchoolNo     (I) 学校番号
    '           prm_strSchoolNm     (I) 学校名
    '           prm_intEdaNo        (I) 枝番番号
    '           prm_strEdaNm        (I) 枝番名
    '           prm_strDateS        (I) 開始日
    '           prm_strDateE        (I) 終了日
    '           prm_intKonKind      (I) 献立区分
    '           prm_strKonKindNm    (I) 献立区分名
    '           prm_intZanshoku     (I) 残食考慮
    '   戻値: なし
    '   備考: なし
    '***************************************************************************
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
                               ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, _
                               ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intKonKind As e_kon_kind, _
                               ByVal prm_strKonKindNm As String, _
                               ByVal prm_intZanshoku As e_zanshoku)
        ''//検索条件
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        ' Dates are kept as given strings; the header treats equal start and end strings as a
        ' single-day report.
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        ''　献立区分
        pri_srtCdtn.intKonKind = prm_intKonKind
        ' The name is used only for the header text, while intKonKind picks the dish table and
        ' data kind in fncOvrGetDataTable and is passed on to every nutrient lookup.
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        ''　残食考慮をするかどうか
        pri_srtCdtn.intZanshoku = prm_intZanshoku

        ''//材料倍数は学校番号
        pro_intSstNo = prm_intSchoolNo

    End Sub
    '***************************************************************************
    '   機能: 料理名情報の取得
    '   引数: prm_intRyoCnt   料理数
    '         prm_strRyoNm      料理名
    '            ※0次元目は「欠食」であり、それは含まない
    '   戻値:  なし
    '   備考:  なし
    '***************************************************************************
    Public Sub subGetListRyoInfo(ByRef prm_intRyoCnt As Integer, _
                                 ByRef prm_strRyoNm() As String)
        ' Slot 0 of the name array is filled with no dish, so the count is the length minus one;
        ' the array is Nothing until subOvrDataSet has met at least one row, and it holds only the
        ' dishes of the last date processed.
        prm_intRyoCnt = pri_strListRyoNm.Length - 1
        ' Hands back the member array itself, so changes the caller makes to its elements show up
        ' here too.
        prm_strRyoNm = pri_strListRyoNm
    End Sub

    '***************************************************************************
    '   機能: データポート作成時の事前処理
    '   引数:   なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' The radar object is used here only to read the chart maximum, which becomes the red
        ' threshold in subOutputData; Using disposes it when initialization ends or throws.
        Using clsRadar As New uscGraphImgRadar
            Try
                ''//タイトルバー設定
                subOvrSetInitData()

                ''//栄養価情報取得
                pro_intEiyoCnt = pri_intEiyoNoList.Length
                ''//摂取基準 赤表示基準
                pri_intSesshuRed = clsRadar.fncGetGraphMax()
                ' Every per-nutrient array is sized to the count just read, which must happen
                ' before subGetBaseInfo writes pri_SesshuData and before subOvrDataSet fills the
                ' graph arrays; because subOvrSetInitData runs first, an override that calls
                ' subSetEiyoNoList changes these sizes.
                ReDim pri_SesshuData(pro_intEiyoCnt - 1)
                ReDim pro_strGraph_S_Nm(pro_intEiyoCnt - 1)
                ReDim pro_decGraph_S_Ration(pro_intEiyoCnt - 1)
                ReDim pro_dblGraph_S_Jisseki(pro_intEiyoCnt - 1)
                ReDim pro_dblTotalNetu(pro_intEiyoCnt - 1)
                ''//栄養価情報取得
                subGetEiyoInfo()
                ''//栄養素 摂取基準取得
                subGetBaseInfo()

                ' Success is reported as True; every failure leaves by an exception, never by
                ' False.
                Return True
            Catch ex As ThrowException
                ' A ThrowException gets this class and method added to its route and is rethrown
                ' as is; any other exception is wrapped in a new ThrowException carrying the same
                ' route, the pattern each method here repeats.
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                Throw
            Catch ex As Exception
                Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Try
        End Using
    End Function
    '***************************************************************************
    '   機能: タイトルバーの設定(ｵｰﾊﾞｰﾗｲﾄﾞ用)
    '   引数:   なし
    '   戻値:   なし
    '   備考: なし
    '***************************************************************************
    Protected Overridable Sub subOvrSetInitData()
        ' Does nothing in this class; it exists to be overridden and runs before the nutrient
        ' count is read in fncOvrInitBefore.
        Try


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 栄養価番号一覧Setter
    '   引数: prm_intEiyoNoList   栄養価番号一覧
    '   戻値:   なし
    '   備考:なし
    '***************************************************************************
    Protected Sub subSetEiyoNoList(Optional ByVal prm_intEiyoNoList() As Integer = Nothing)
        ' Nothing keeps the current list but still recomputes the count; the arrays sized in
        ' fncOvrInitBefore are not resized here, so a later call leaves them at the old length.
        If Not IsNothing(prm_intEiyoNoList) Then
            pri_intEiyoNoList = prm_intEiyoNoList
        End If
        pro_intEiyoCnt = pri_intEiyoNoList.Length
    End Sub
    '***************************************************************************
    '   機能: 栄養価情報取得
    '   引数: なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subGetEiyoInfo()
        Dim intkkc As Integer

        Try
            ' pro_srtEiyoInfo is rebuilt with one slot per listed nutrient, in list order, so
            ' every index-based loop in this class lines up with it.
            Erase pro_srtEiyoInfo
            ReDim pro_srtEiyoInfo(pro_intEiyoCnt - 1)
            ' Clearing first keeps pri_EiyoNoList equal to the current number list when this
            ' method runs again, as it does from the subGetEiyoInfo overload.
            pri_EiyoNoList.Clear()

            '栄養価情報取得
            Dim strEiyokaList As String = ""
            intkkc = 0
            ' Builds the comma list for the IN clause and the index list together; for the numbers
            ' 1, 3 and 7 the string becomes "1,3,7".
            For Each intEiyoNo As Integer In pri_intEiyoNoList
                If intkkc <> 0 Then strEiyokaList &= ","
                strEiyokaList &= intEiyoNo
                pri_EiyoNoList.Add(intEiyoNo)
                intkkc = intkkc + 1
            Next

            Dim strWhere As String = ""
            ' The {0} placeholder is filled by String.Format with the integer list, so only digits
            ' and commas enter the SQL text.
            strWhere = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine
            ''//Whereを生成する
            strWhere = String.Format(strWhere, strEiyokaList)

            ' Nutrient master rows are read for just the listed numbers; the DataTable is disposed
            ' when the block ends.
            Using dtEiyokaInfo As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_eiyoka, , strWhere)
                '■データなしエラー
                If dtEiyokaInfo.Rows.Count = 0 Then
                    ' With no master rows the print cannot label any nutrient, so a message is
                    ' shown and a PrintException stops the run.
                    fncShowMessage(e_msg_no.w_no_save, pro_form.Text, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Hand, System.Windows.Forms.MessageBoxDefaultButton.Button1, "栄養価", False)
                    Throw New PrintException
                End If
                For intRow As Integer = 0 To dtEiyokaInfo.Rows.Count - 1
                    Dim srtWkyEiyoka As New srtEiyoka
                    srtWkyEiyoka.no = dtEiyokaInfo.Rows(intRow)("栄養価番号")
                    ' Only ASCII spaces are removed from the name; full-width spaces stay.
                    srtWkyEiyoka.name = dtEiyokaInfo.Rows(intRow)("名称").ToString.Replace(" ", "")
                    srtWkyEiyoka.tani = dtEiyokaInfo.Rows(intRow)("表示単位").ToString
                    srtWkyEiyoka.deci_keta = dtEiyokaInfo.Rows(intRow)("小数桁")
                    srtWkyEiyoka.netu_no = dtEiyokaInfo.Rows(intRow)("熱損耗番号")
                    srtWkyEiyoka.netu_ritu = dtEiyokaInfo.Rows(intRow)("熱損耗率")

                    ' Rows may come back in any order, so each row is stored at the position of
                    ' its number in the list; a listed number with no master row leaves its slot
                    ' at the structure's default values.
                    Dim intIndex As Integer = pri_EiyoNoList.IndexOf(srtWkyEiyoka.no)
                    pro_srtEiyoInfo(intIndex) = srtWkyEiyoka
                Next
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: 基準値情報の取得
    '   引数:   なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Private Sub subGetBaseInfo()

        Try
            ''摂取基準取得
            Dim intBase_PFC(pri_conPFCCnt - 1) As Integer
            Dim dblBase() As Double
            ' fncGetKijun fills intBase_PFC through ByRef and returns the per-nutrient standards,
            ' which must have at least pro_intEiyoCnt entries in list order.
            dblBase = fncGetKijun(intBase_PFC)

            ' The one-based loop copies standards into slots 0 to count minus one of
            ' pri_SesshuData.
            For i As Integer = 1 To pro_intEiyoCnt
                pri_SesshuData(i - 1).dblBase = dblBase(i - 1)
            Next
            For i As Integer = 1 To 3
                ' The integer PFC standards are widened to Double for the same structure used by
                ' the intake rows.
                pri_PFCData(i - 1).dblBase = intBase_PFC(i - 1)

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 栄養素 摂取基準適用
    '   引数:   prm_Base_PFC()     (O) PFC基準値(たんぱく質、脂質、炭水化物)
    '   戻値:   栄養素 摂取基準一覧
    '   備考:   なし
    '***************************************************************************
    Protected Overridable Function fncGetKijun(ByRef prm_Base_PFC() As Integer) As Double()
        Try
            ' Standards are taken from the shared helper using the nutrient info and pro_intSstNo,
            ' which subSetCondition sets to the school number; subclasses can override this to
            ' supply other standards.
            Return pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pro_intSstNo, prm_Base_PFC)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    '***************************************************************************
    '   機能: DataTableの取得
    '   引数:   なし
    '   戻値:   DataTable
    '   備考:   なし
    '***************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            ' The WHERE text is built against the dish table whose name is "T_献立" plus the
            ' menu-kind part from pro_strKonKind plus "料理", limited by school, branch and date
            ' range.
            Dim strWhere As String = ""
            ''//Whereを生成する
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "料理", _
                                                       pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, _
                                                       pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' Actual-result menus read the p_Print3_jsk data kind and every other menu kind reads
            ' p_Print3_yti; IIf returns Object, which is converted back to e_data_kind here.
            Dim dataKind As e_data_kind = IIf(pri_srtCdtn.intKonKind = e_kon_kind.jisseki, e_data_kind.p_Print3_jsk, e_data_kind.p_Print3_yti)
            ' The table prefix pro_strTblNm_Pre is passed through so the same query can run
            ' against prefixed tables.
            Return pro_clsDb.fncGetTblData(dataKind, , strWhere, pro_strTblNm_Pre)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    '***************************************************************************
    '   機能: ヘッダ項目情報設定(ｵｰﾊﾞｰﾗｲﾄﾞ用)
    '   引数: なし
    '   戻値: なし
    '   備考: なし
    '***************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Dim intCol As Integer
        Dim strWork As String
        Try
            ''//　1行目
            ''　1列目　検索条件
            intCol = 1
            ' The title goes in with position 1; the date uses position 3 and every later header
            ' item position 4.
            subHeadItemSetTitle(c_header_col.title, intCol)
            '年月日
            intCol = 3
            ' The date text is formatted from the stored date range by fncGetYmdJp.
            strWork = fncGetYmdJp(pri_srtCdtn.srtDate)
            subHeadItemSetItem(c_header_col.date_YMD, intCol, strWork)

            intCol = 4

            '　3列目　献立名
            If pri_srtCdtn.srtDate.strS = pri_srtCdtn.srtDate.strE Then
                ' The notes item is written, empty, only for a single-day report; for a date range
                ' it is not written at all.
                subHeadItemSetItem(c_header_col.notes, intCol, "")
            End If
            ''　4列目　食種
            subHeadItemSetItem(c_header_col.kon_kind, intCol, pri_srtCdtn.strKonKindNm)
            ''　5列目　枝番名
            subHeadItemSetItem(c_header_col.eda, intCol, pri_srtCdtn.srtEda.strNm)
            ''　6列目　残食考慮
            If pri_srtCdtn.intZanshoku = e_zanshoku.yes Then
                ' The leftover label is written only when leftovers are taken into account;
                ' otherwise that header cell is not set.
                subHeadItemSetItem(c_header_col.zanshoku, intCol, pro_conZanshoku)
            End If
            ''　学校名
            subHeadItemSetItem(c_header_col.school, intCol, pri_srtCdtn.srtSchool.strNm)

            ''　印刷日
            subHeadItemSetPrintDate(c_header_col.print_date, intCol)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: データをレポートにセット(ｵｰﾊﾞｰﾗｲﾄﾞ用)
    '   引数: prm_dt     データテーブル
    '   戻値: なし
    '   備考: なし
    '***************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ''//データ処理件数とRowCount
            Dim intRecCnt As Integer = 0
            Dim intRow As Integer = 0
            Dim strTgtDate As String = ""
            Dim intTgtRyoNo As Integer = 0

            ' A fresh zeroed total array is made on each call, so totals from an earlier run are
            ' not carried over.
            Dim dblTotalNetu(pro_intEiyoCnt - 1) As Double
            Const conRyoNoMax As Integer = pri_conRyoNoMax
            ' Jagged array of 13 dish slots (0 to 12), each one nutrient-count long, all starting
            ' at zero.
            Dim dblRyoNetu(conRyoNoMax)() As Double
            For intCnt As Integer = 0 To conRyoNoMax
                ReDim dblRyoNetu(intCnt)(pro_intEiyoCnt - 1)
            Next
            ' The fields now point at these local arrays, and later steps add into the shared
            ' arrays through the fields.
            pro_dblTotalNetu = dblTotalNetu
            pri_dblRyoNetu = dblRyoNetu

            ' Rows must arrive grouped by menu date, since each change of date counts as a new
            ' day; if the progress-bar step returns False the method exits before ratios, graph
            ' data or output are computed.
            For intDataCnt As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(intDataCnt)
                ''//同一献立かどうか
                Dim strCurDate As String = dr("献立日").ToString
                ' Integer.Parse needs the dish number as digit text; a non-numeric value throws
                ' and is wrapped like any other error.
                Dim intCurRyoNo As Integer = Integer.Parse(dr("料理番号"))
                If strCurDate <> strTgtDate Then
                    ''//総熱量
                    subGetEiyoData(pro_dblTotalNetu, strCurDate)
                    intTgtRyoNo = 0
                    intRow = 0
                    ' Dish names restart at each new date with an empty slot 0, so after the loop
                    ' only the last date's dishes remain.
                    ReDim pri_strListRyoNm(intRow)
                    ' This reassigns the same arrays, so per-dish sums are not cleared and keep
                    ' adding across all dates, matching the all-date total they are later capped
                    ' against.
                    pri_dblRyoNetu = dblRyoNetu

                    ' intRecCnt counts distinct date groups and later divides the totals into
                    ' daily averages; with no rows it stays 0.
                    intRecCnt = intRecCnt + 1
                    strTgtDate = strCurDate
                End If

                '//料理情報を集計する場合
                If pro_blnRyoInfo Then
                    ' Consecutive rows with the same dish number form one dish, fetched once;
                    ' because intTgtRyoNo restarts at 0 each date, the first dish of a date is
                    ' always picked up unless its number is 0.
                    If intTgtRyoNo <> intCurRyoNo Then
                        intRow = intRow + 1
                        ReDim Preserve pri_strListRyoNm(intRow)
                        pri_strListRyoNm(intRow) = dr("料理名").ToString
                        ' The dish's nutrients are added into the slot indexed by its dish number,
                        ' not by its position in the name list.
                        subGetEiyoData(pri_dblRyoNetu(intCurRyoNo), strCurDate, intCurRyoNo)
                        intTgtRyoNo = intCurRyoNo
                    End If
                End If
                ''//PCバーの表示
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

            ''//栄養素ごとに計算を行う
            subCalcRation(pro_dblTotalNetu, intRecCnt)
            ''//グラフデータ準備
            subSetGraphData()

            ''//データ出力
            If pro_blnOutput Then subOutputData()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: 指定した献立の栄養価の取得
    '   引数: prm_dblNetu         集計先の栄養価
    '         prm_strDate         献立日
    '         prm_intRyoNo        料理番号
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Overridable Sub subGetEiyoData(ByRef prm_dblNetu() As Double, ByVal prm_strDate As String, Optional ByVal prm_intRyoNo As Integer = -1)
        Try
            ' The dish number is -1 for a whole-menu total; the returned array is in the same
            ' order as pro_srtEiyoInfo and must have at least pro_intEiyoCnt entries.
            Dim dblEiyoData() As Double = pro_clsCom.fncGetKonEiyoka(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, _
                                                       pri_srtCdtn.srtEda.intNo, prm_strDate, prm_intRyoNo, _
                                                       pro_sys_inf.netu, 0, pri_srtCdtn.intKonKind, pri_srtCdtn.intZanshoku, pro_strTblNm_Pre)
            ''//栄養価番号＝栄養価Index
            For intEiyoCnt As Integer = 0 To pro_intEiyoCnt - 1
                ' Values are added, not assigned, so the caller's array accumulates across calls.
                prm_dblNetu(intEiyoCnt) += dblEiyoData(intEiyoCnt)
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 充足率計算
    '   引数:   prm_dblTotalNetu    総熱量
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subCalcRation(ByVal prm_dblTotalNetu() As Double, ByVal prm_intBaseCnt As Integer)
        Try
            ' Intake figures are averaged per day, while PFC uses the raw totals because its
            ' percentages are ratios within the same totals, and dividing all of them by the day
            ' count would change nothing but rounding.
            subCalcRation_Sesshu(prm_dblTotalNetu, prm_intBaseCnt, pri_SesshuData)

            subCalcRation_PFC(prm_dblTotalNetu, pri_PFCData)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 充足率計算_摂取基準
    '   引数:   prm_dblNetu     集計した栄養価量
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Private Sub subCalcRation_Sesshu(ByVal prm_dblNetu() As Double, ByVal prm_intBaseCnt As Integer, _
                                     ByRef prm_SesshuData() As srtListData)
        Try
            ''//摂取量計算
            For intItem As Integer = 0 To pro_intEiyoCnt - 1
                ''摂取量設定
                With pro_srtEiyoInfo(intItem)
                    ' Names are widened to full-width and units narrowed to half-width for the
                    ' sheet.
                    prm_SesshuData(intItem).strName = StrConv(.name, VbStrConv.Wide)
                    prm_SesshuData(intItem).strTani = StrConv(.tani, VbStrConv.Narrow)
                    prm_SesshuData(intItem).intKeta = .deci_keta
                    ' The total is divided by the day count and rounded to the nutrient's decimal
                    ' digits, e.g. 1800 kcal over 3 days gives 600; since the division is in
                    ' Double, a count of 0 yields NaN or Infinity instead of an error.
                    prm_SesshuData(intItem).dblJisseki = prm_dblNetu(intItem) / prm_intBaseCnt
                    prm_SesshuData(intItem).dblJisseki = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, prm_SesshuData(intItem).dblJisseki, prm_SesshuData(intItem).intKeta)

                    ' The ratio uses the already rounded actual value, e.g. 600 against a standard
                    ' of 750 gives 80.0; with a zero standard the ratio is left at whatever the
                    ' entry already held.
                    If prm_SesshuData(intItem).dblBase <> 0 Then
                        prm_SesshuData(intItem).dblRation = prm_SesshuData(intItem).dblJisseki / prm_SesshuData(intItem).dblBase * 100
                        prm_SesshuData(intItem).dblRation = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, prm_SesshuData(intItem).dblRation, 1)
                    End If
                End With
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: 充足率計算_PFC
    '   引数:   prm_dblNetu     集計した栄養価の量
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Private Sub subCalcRation_PFC(ByVal prm_dblNetu() As Double, _
                                  ByRef prm_PFCData() As srtListData)
        Try
            Dim dblEnergy As Double
            Dim dblTanpaku As Double
            Dim dblShibou As Double
            Dim intIndex As Integer

            ' The energy, protein and fat slots are found by nutrient number, so the list must
            ' contain all three; a missing one gives index -1 and an out-of-range error.
            intIndex = pri_EiyoNoList.IndexOf(CInt(clsEnum.e_eiyo_no.KCAL))
            dblEnergy = prm_dblNetu(intIndex)
            intIndex = pri_EiyoNoList.IndexOf(CInt(clsEnum.e_eiyo_no.TANPAKU))
            dblTanpaku = prm_dblNetu(intIndex)
            intIndex = pri_EiyoNoList.IndexOf(CInt(clsEnum.e_eiyo_no.SHISHITSU))
            dblShibou = prm_dblNetu(intIndex)

            If dblEnergy <> 0 Then
                With prm_PFCData(0)
                    ' Protein at 4 kcal per gram and fat at 9 kcal per gram become percentages of
                    ' energy rounded to whole numbers, e.g. 25 g protein and 20 g fat with 600
                    ' kcal give 17 and 30.
                    .dblJisseki = dblTanpaku * 4 / dblEnergy * 100
                    .dblJisseki = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, .dblJisseki, 0)
                End With

                With prm_PFCData(1)
                    .dblJisseki = dblShibou * 9 / dblEnergy * 100
                    .dblJisseki = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, .dblJisseki, 0)
                End With
                ' Carbohydrate is the remainder, not a measured value, so the example gives 100 -
                ' 47 = 53; it is held at 0 when protein and fat together pass 100.
                prm_PFCData(2).dblJisseki = 100 - (prm_PFCData(0).dblJisseki + prm_PFCData(1).dblJisseki)
                If prm_PFCData(2).dblJisseki < 0 Then
                    prm_PFCData(2).dblJisseki = 0
                End If
            Else
                ' With zero energy no percentage can be formed, so all three are set to 0 instead
                ' of dividing by zero.
                For i As Integer = 0 To 2
                    prm_PFCData(i).dblJisseki = 0
                Next
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 充足率計算_摂取基準_1料理分
    '   引数:   prm_blnRyo     料理使用判定
    '           prm_decRation  充足理
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subCalcRyoRation_Sesshu(ByVal prm_blnRyo() As Boolean, ByVal prm_decRation() As Decimal)
        Try
            Dim dblNetu() As Double
            dblNetu = fncGetEiyoData(prm_blnRyo, prm_decRation)

            Dim SesshuData() As srtListData
            ' Clone copies the array, and because its elements are structures the copy holds
            ' separate values, so the per-dish figures leave pri_SesshuData untouched while still
            ' keeping its standards.
            SesshuData = pri_SesshuData.Clone
            ' The divisor is 1 because the selected dishes' sums are not spread over days; the
            ' result then overwrites the shared intake graph arrays.
            subCalcRation_Sesshu(dblNetu, 1, SesshuData)

            ' After this call the pro_*_S_* graph arrays hold the per-dish figures, not the
            ' full-period ones, until subSetGraphData runs again.
            subGetSesshuData(SesshuData)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: 充足率計算_PFC_1料理分
    '   引数:   prm_blnRyo     料理使用判定
    '           prm_decRation  充足理
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subCalcRyoRation_PFC(ByVal prm_blnRyo() As Boolean, ByVal prm_decRation() As Decimal)
        Try
            Dim dblNetu() As Double
            ' Same per-dish sum as for intake; the copied PFC array keeps the standards so
            ' subGetPFCData can still form ratios.
            dblNetu = fncGetEiyoData(prm_blnRyo, prm_decRation)

            Dim objData() As srtListData
            objData = pri_PFCData.Clone

            subCalcRation_PFC(dblNetu, objData)

            subGetPFCData(objData)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 栄養価算出_1料理分
    '   引数:   prm_blnRyo     料理使用判定
    '           prm_decRation  充足理
    '   戻値:   料理分栄養価
    '   備考:   なし
    '***************************************************************************
    Private Function fncGetEiyoData(ByVal prm_blnRyo() As Boolean, ByVal prm_decRation() As Decimal) As Double()
        Try
            Dim dblNetu(pro_intEiyoCnt - 1) As Double
            '料理毎
            For intRyoCnt As Integer = 1 To pri_conRyoNoMax
                If prm_blnRyo(intRyoCnt) Then
                    Dim decRyoRation = prm_decRation(intRyoCnt)
                    For intEiyoCnt As Integer = 0 To pro_intEiyoCnt - 1
                        ' Each selected dish adds its summed nutrients scaled by its ratio, e.g.
                        ' ratio 0.5 on a dish with 300 kcal adds 150.
                        dblNetu(intEiyoCnt) += pri_dblRyoNetu(intRyoCnt)(intEiyoCnt) * decRyoRation
                    Next
                End If
            Next
            '最終チェック
            For intEiyoCnt As Integer = 0 To pro_intEiyoCnt - 1
                ' Each sum is capped at the full total, so a selection with ratios above 1 never
                ' shows more than the whole menu.
                If dblNetu(intEiyoCnt) > pro_dblTotalNetu(intEiyoCnt) Then
                    dblNetu(intEiyoCnt) = pro_dblTotalNetu(intEiyoCnt)
                End If
            Next
            Return dblNetu

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '***************************************************************************
    '   機能: グラフデータ準備
    '   引数:   なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Overridable Sub subSetGraphData()
        Try
            ' Intake data comes first and PFC second; both read the member arrays because no
            ' argument is passed.
            subGetSesshuData()

            subGetPFCData()
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: グラフデータ準備_摂取基準
    '   引数:  なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subGetSesshuData(Optional ByVal prm_SesshuData() As srtListData = Nothing)
        Try
            Dim objData() As srtListData
            ' Nothing selects the member results; otherwise the caller's per-dish copy is used.
            objData = IIf(prm_SesshuData Is Nothing, pri_SesshuData, prm_SesshuData)
            For intItem As Integer = 0 To pro_intEiyoCnt - 1
                ''摂取量設定
                pro_strGraph_S_Nm(intItem) = objData(intItem).strName
                pro_decGraph_S_Ration(intItem) = objData(intItem).dblRation
                pro_dblGraph_S_Jisseki(intItem) = objData(intItem).dblJisseki
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: グラフデータ準備_PFC
    '   引数:   なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subGetPFCData(Optional ByVal prm_PFCData() As srtListData = Nothing)
        Try

            Dim objData() As srtListData
            Dim dblBaseRyoko As Double

            objData = IIf(prm_PFCData Is Nothing, pri_PFCData, prm_PFCData)
            '' 栄養素　P　F　C
            For i As Integer = 0 To 2
                With objData(i)
                    ' The ratio compares the actual percentage with the standard percentage, e.g.
                    ' 17 against 15 gives 113.3; with a zero standard the ratio slot is left
                    ' unchanged while the actual value is still copied.
                    If .dblBase <> 0 Then
                        dblBaseRyoko = .dblJisseki / .dblBase * 100
                        pro_decGraph_P_Ration(i) = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dblBaseRyoko, 1)
                    End If
                    pro_dblGraph_P_Jisseki(i) = .dblJisseki
                End With
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************************************
    '   機能: データ出力
    '   引数:   なし
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Overridable Sub subOutputData()
        Try
            Dim intRow As Integer
            Dim strWork As String
            '集計結果
            '.摂取基準
            intRow = c_list.row_start_list_s

            ' Each nutrient fills one row from row 10, with the name at column 13, unit at 15,
            ' standard at 16 to 18, actual at 19 to 21 and ratio at 22; both number ranges are
            ' formatted to the nutrient's decimal digits.
            For intCnt As Integer = 0 To pro_intEiyoCnt - 1
                With pri_SesshuData(intCnt)
                    '項目名称
                    strWork = .strName
                    subDataItemSet(4 + 9, intRow, strWork)

                    '単位
                    strWork = .strTani
                    subDataItemSet(4 + 11, intRow, strWork)

                    ''//基準値(基準値)
                    subCellFormat(4 + 12, intRow, 4 + 14, intRow, .intKeta)
                    subDataItemSet(4 + 12, intRow, .dblBase)

                    '実績値(基準値)
                    subCellFormat(4 + 15, intRow, 4 + 17, intRow, .intKeta)
                    subDataItemSet(4 + 15, intRow, .dblJisseki)

                    '充足率(基準値)
                    Dim intColor As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Black
                    ' The ratio turns red at or above the chart maximum read in fncOvrInitBefore,
                    ' e.g. 152.3 against a maximum of 150; RGB gives an Integer that is stored in
                    ' the color variable.
                    If .dblRation >= pri_intSesshuRed Then intColor = RGB(255, 0, 0)
                    subDataItemSet(4 + 18, intRow, .dblRation, intColor)
                End With
                intRow = intRow + 1
            Next
            ''Ｐ Ｆ Ｃ
            intRow = c_list.row_start_list_p
            For intCnt As Integer = 0 To pri_conPFCCnt - 1
                With pri_PFCData(intCnt)
                    ''基準値・実績値
                    subDataItemSet(4 + 18, intRow, .dblBase)
                    subDataItemSet(4 + 20, intRow, .dblJisseki)

                End With
                intRow = intRow + 1
            Next
            ' Charts are drawn after the cells so they use the graph arrays that subSetGraphData
            ' filled.
            subCreateGrpah(0)

            subCreateGrpah(1)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: データ出力_グラフ作成
    '   引数:   prm_intTgtGraph    (0:摂取基準、1:PFC)
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Private Sub subCreateGrpah(ByVal prm_intTgtGraph As Integer)
        ' The file name is picked by graph kind: 0 for intake, 1 for PFC.
        Dim strImgFileNm() As String = {conImgFileNm_S, conImgFileNm_P}

        Using clsRadar As New uscGraphImgRadar
            Try
                ' Any kind other than 0 or 1 draws nothing and records no file.
                Select Case prm_intTgtGraph
                    Case 0
                        clsRadar.subSetInit(pro_strGraph_S_Nm, pro_decGraph_S_Ration, pro_picDir & strImgFileNm(prm_intTgtGraph), 2)
                        ' The returned path is kept so subOvrOutputFinal can delete the image
                        ' after output.
                        pri_strFileNmList(prm_intTgtGraph) = clsRadar.fncCreateImg
                        ''//レポートの写真位置設定
                        subDataItemSetImage(2, 8, 11, 30, strImgFileNm(prm_intTgtGraph))
                    Case 1
                        clsRadar.subSetInit(pri_strGraph_P_Nm, pro_decGraph_P_Ration, pro_picDir & strImgFileNm(prm_intTgtGraph), 1)
                        pri_strFileNmList(prm_intTgtGraph) = clsRadar.fncCreateImg
                        ''//レポートの写真位置設定
                        subDataItemSetImage(9, 28, 16, 41, strImgFileNm(prm_intTgtGraph))
                End Select
            Catch ex As ThrowException
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                Throw
            Catch ex As Exception
                Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Try
        End Using
    End Sub
    '***************************************************************************
    '   機能: 栄養価情報取得
    '   引数:   prm_intTgtGraph     グラフ種別
    '           prm_strEiyoName     栄養価名称
    '           prm_strEiyoTani     栄養価単位
    '           prm_intEiyoKeta     栄養価桁数
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subGetEiyoInfo(ByVal prm_intTgtGraph As Integer, _
                                ByRef prm_strEiyoName() As String, _
                                 ByRef prm_strEiyoTani() As String, _
                                 ByRef prm_intEiyoKeta() As Integer)
        Try
            Select Case prm_intTgtGraph
                Case 0
                    ' Kind 0 queries the nutrient master again, rebuilding pro_srtEiyoInfo and
                    ' pri_EiyoNoList, before copying names, units and digits.
                    subGetEiyoInfo()

                    Dim strEiyoName() As String
                    Dim strEiyoTani() As String
                    Dim intEiyoKeta() As Integer
                    ReDim strEiyoName(pro_intEiyoCnt - 1)
                    ReDim strEiyoTani(pro_intEiyoCnt - 1)
                    ReDim intEiyoKeta(pro_intEiyoCnt - 1)
                    For intCnt As Integer = 0 To pro_intEiyoCnt - 1
                        With pro_srtEiyoInfo(intCnt)
                            strEiyoName(intCnt) = StrConv(.name, VbStrConv.Wide)
                            ' Units are passed as stored, unlike subCalcRation_Sesshu, which
                            ' narrows them to half-width.
                            strEiyoTani(intCnt) = .tani
                            intEiyoKeta(intCnt) = .deci_keta
                        End With
                    Next
                    prm_strEiyoName = strEiyoName
                    prm_strEiyoTani = strEiyoTani
                    prm_intEiyoKeta = intEiyoKeta
                Case 1
                    ' Kind 1 returns only the PFC names; the unit and digit arguments keep
                    ' whatever the caller passed, and any other kind changes nothing.
                    prm_strEiyoName = pri_strGraph_P_Nm
            End Select

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 基準値Getter
    '   引数:  prm_intTgtGraph  グラフ種別
    '   戻値:   基準値一覧
    '   備考:   なし
    '***************************************************************************
    Protected Function fncGetBaseData(ByVal prm_intTgtGraph As Integer) As Double()
        Dim dblData() As Double
        Dim tgtData() As srtListData
        Try
            ' The member arrays are read but not changed; the values are copied into a new array,
            ' and an unknown graph kind gives a zero-length result.
            tgtData = fncGetTgtData(prm_intTgtGraph)
            ReDim dblData(tgtData.Length - 1)
            For intCheck As Integer = 0 To tgtData.Length - 1
                dblData(intCheck) = tgtData(intCheck).dblBase
            Next
            Return dblData

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    '***************************************************************************
    '   機能: 実績値Getter
    '   引数:  prm_intTgtGraph  グラフ種別
    '   戻値:   実績値一覧
    '   備考:   なし
    '***************************************************************************
    Protected Function fncGetJissekiData(ByVal prm_intTgtGraph As Integer) As Double()
        Dim dblData() As Double
        Dim tgtData() As srtListData
        Try
            ' Same lookup as fncGetBaseData, copying the actual values instead.
            tgtData = fncGetTgtData(prm_intTgtGraph)
            ReDim dblData(tgtData.Length - 1)
            For intCheck As Integer = 0 To tgtData.Length - 1
                dblData(intCheck) = tgtData(intCheck).dblJisseki
            Next
            Return dblData

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    '***************************************************************************
    '   機能: 充足率Getter
    '   引数:  prm_intTgtGraph  グラフ種別
    '   戻値:   充足率一覧
    '   備考:   なし
    '***************************************************************************
    Protected Function fncGetRationData(ByVal prm_intTgtGraph As Integer) As Decimal()
        Try
            Dim decData() As Decimal
            ' An unknown kind returns the empty array; kinds 0 and 1 return the graph arrays
            ' themselves, so a caller's changes to them also change the chart data.
            ReDim decData(-1)
            Select Case prm_intTgtGraph
                Case 0
                    decData = pro_decGraph_S_Ration
                Case 1
                    decData = pro_decGraph_P_Ration
            End Select
            Return decData

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 対象Graph情報Getter
    ''' </summary>
    Private Function fncGetTgtData(ByVal prm_intTgtGraph As Integer) As srtListData()
        Dim tgtData() As srtListData
        ' Returns references to the member arrays, which the getters above copy before returning.
        ReDim tgtData(-1)
        Select Case prm_intTgtGraph
            Case 0
                tgtData = pri_SesshuData
            Case 1
                tgtData = pri_PFCData
        End Select
        Return tgtData
    End Function
    '***************************************************************************
    '   機能:出力後処理(オーバーライド用)
    '   引数:  なし
    '   戻値: なし
    '   備考:   なし
    '***************************************************************************
    Protected Overrides Sub subOvrOutputFinal()
        Try
            ' Each recorded chart image is deleted; File.Delete does not complain about a missing
            ' file, and the slots are not cleared afterward.
            For intCnt As Integer = 0 To pri_strFileNmList.Length - 1
                If Not IsNothing(pri_strFileNmList(intCnt)) Then
                    System.IO.File.Delete(pri_strFileNmList(intCnt))
                End If
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    '***************************************************************************
    '   機能: 残食考慮SETTER
    '   引数:   prm_intZanshoku     残食考慮
    '   戻値:   なし
    '   備考:   なし
    '***************************************************************************
    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As e_zanshoku)
        ' Only the leftover flag changes; it affects later nutrient lookups and the header written
        ' after this call.
        pri_srtCdtn.intZanshoku = prm_intZanshoku
    End Sub
    '***************************************************************************
    '   機能: 料理数getter
    '   引数:   なし
    '   戻値:   料理数
    '   備考:   なし
    '***************************************************************************
    Protected Function fncGetRyoNoMax()
        ' Returns the highest dish index, 12, as Object because no return type is declared; arrays
        ' passed to the per-dish methods need one more slot than this value.
        Return pri_conRyoNoMax
    End Function
End Class
