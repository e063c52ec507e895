''' <summary>献立帳票(ｺﾄﾞ選択)喫食数使用・しないの基底クラス</summary>
Public Class clsHPrintPFCGraph
    Inherits clsPrintPFCGraph

    ''' <summary>
    ''' Created in each constructor with this instance and used by fncOvrGetDataTable to build the
    ''' WHERE clause; because it is protected and set in the constructors, derived report classes
    ''' that call these constructors receive it too.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Print conditions stored by subSetCondition and read by the query, header, reference-value
    ''' and nutrient overrides, so subSetCondition must run before printing, or those reads see zero
    ''' numbers and Nothing names.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim srtShokushu As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure
    Dim pri_srtCdtn As srtCdtn

    Private Enum c_header_col As Integer
        title = 1
        shisetsu = 1
        date_YMD = 1
        notes = 1
        kon_kind = 6
        shokushu = 8
        eda = 13

        zanshoku = 11
        print_date = 25
    End Enum

    ''' <summary>
    ''' Twelve nutrient numbers handed to subSetEiyoNoList in exactly this order.
    ''' </summary>
    Private pri_intEiyoNoList() As Integer = _
                                {1, _
                                 3, _
                                 7, _
                                 11, _
                                 15, _
                                 18, _
                                 31, _
                                 38, _
                                 39, _
                                 46, _
                                 54, _
                                 53}

    ''' <summary>
    ''' In VB, instance field initializers run right after MyBase.New returns, so pri_intEiyoNoList
    ''' is already filled when subSetEiyoNoList reads it, and the helper exists only after base
    ''' construction has finished.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        subSetEiyoNoList(pri_intEiyoNoList)

    End Sub

    ''' <summary>
    ''' Same order as the other constructor: base first, then the helper bound to this instance,
    ''' then the nutrient list.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, ByVal pri_paperKind As clsEnum.e_youshi, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)

        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        subSetEiyoNoList(pri_intEiyoNoList)

    End Sub

    '条件設定
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)

        ' Only stores values and queries nothing; the selection number and name become the branch
        ' (srtEda) condition.
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo

        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDateS

        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo

        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pri_srtCdtn.srtEda.intNo = prm_intSelNo

        pri_srtCdtn.srtEda.strNm = prm_strSelNm
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        subSetCdtnZanshoku(clsEnum.e_zanshoku.no)    '残食なし固定

    End Sub

    ''' <summary>データ取得</summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            ' A kind of jisseki selects the p_Print3_jsk query and every other kind selects
            ' p_Print3_yti; IIf returns Object, so the result is converted to the enum on
            ' assignment.
            Dim enmDataKind As clsEnum.e_data_kind = IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print3_jsk, clsEnum.e_data_kind.p_Print3_yti)

            ' The table name embeds the string pro_strKonKind holds for the kind, so the kind
            ' given to subSetCondition decides both the query kind and the table the WHERE clause
            ' names.
            Dim strTblNm As String = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "料理"
            ' The helper receives the table name, facility, start and end date strings, meal type
            ' and branch, and its returned text is the only filter passed to the query.
            Dim strWhr As String = pro_clsHPrintFunc.fncGetSqlWhere(strTblNm _
                            , pri_srtCdtn.srtShisetsu.intNo _
                            , pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE _
                            , pri_srtCdtn.srtShokushu.intNo _
                            , pri_srtCdtn.srtEda.intNo)

            Return pro_clsDb.fncGetTblData(enmDataKind, , strWhr)

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method appended to its route and is rethrown as
            ' is; any other exception is wrapped in a new ThrowException with the same location,
            ' so callers only ever see ThrowException from here.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>ヘッダ項目設定</summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intLineNo As Integer

            'タイトル
            intLineNo = 1
            subHeadItemSetTitle(c_header_col.title, intLineNo)

            '施設、日付など
            intLineNo = 3
            Dim strShisetsu As String = pri_srtCdtn.srtShisetsu.strNm
            subHeadItemSetItem(c_header_col.shisetsu, intLineNo, strShisetsu)

            intLineNo = 4
            Dim strDateYMD As String = fncGetYmdJp(pri_srtCdtn.srtDate)
            subHeadItemSetItem(c_header_col.date_YMD, intLineNo, strDateYMD)

            '実施予定
            subHeadItemSetItem(c_header_col.kon_kind, intLineNo, pri_srtCdtn.strKonKindNm)

            subHeadItemSetItem(c_header_col.shokushu, intLineNo, pri_srtCdtn.srtShokushu.strNm)

            subHeadItemSetItem(c_header_col.eda, intLineNo, pri_srtCdtn.srtEda.strNm)

            subHeadItemSetPrintDate(c_header_col.print_date, intLineNo)

            intLineNo = 5
            If pri_srtCdtn.srtDate.strS = pri_srtCdtn.srtDate.strE Then
                subHeadItemSetItem(c_header_col.shisetsu, intLineNo)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>栄養価基準値の取得</summary>
    Protected Overrides Function fncGetKijun(ByRef prm_Base_PFC() As Integer) As Double()
        Try

            ' Reference values depend on facility and meal type only, not on dates or branch;
            ' prm_Base_PFC is passed on ByRef so the callee can fill it for the caller.
            Return pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, prm_Base_PFC, , pri_srtCdtn.srtShokushu.intNo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>栄養総量データの取得</summary>
    Protected Overrides Sub subGetEiyoData(ByRef prm_dblNetu() As Double, ByVal prm_strDate As String, _
                                            Optional ByVal prm_intRyoNo As Integer = -1)

        Try

            ' Totals for one date are looked up by facility, meal type, branch, the date and the
            ' stored kind, with fixed 0 and -1 arguments and pro_strTblNm_Pre passed last.
            Dim dblEiyo() As Double = _
                pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, 0 _
        , pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_strDate, -1, pro_sys_inf.netu, , pri_srtCdtn.intKonKind _
        , , pro_strTblNm_Pre)


            ' Adds into the caller's array instead of replacing it, so calls over several dates
            ' build a running total; e.g. 500 already held plus 620 for this date gives 1120. Both
            ' arrays need at least pro_intEiyoCnt elements, otherwise the index error is wrapped
            ' into a ThrowException.
            For ii As Integer = 0 To pro_intEiyoCnt - 1

                prm_dblNetu(ii) += dblEiyo(ii)

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
