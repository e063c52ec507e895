''' <summary>献立帳票(基本献立番号)喫食数使用・しないの基底クラス</summary>
Public Class clsHPrintPFCGraph_Gen
    Inherits clsHPrintPFCGraph


    ''' <summary>
    ''' Separate from the base class's private structure of the same name, so the overrides here
    ''' read only what this class's subSetCondition stores; the date range is replaced by a basic
    ''' number and a menu number range.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim intKihonNo As Integer
        Dim srtKonNo As clsBasePrint.CdtnSub_RangeNo
        Dim srtShokushu As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure
    Dim pri_srtCdtn As srtCdtn

    Private Enum c_header_col As Integer
        title = 1
        shisetsu = 1
        kon_no = 1
        notes = 1
        kon_kind = 6
        shokushu = 8
        eda = 13

        zanshoku = 11
        print_date = 25
    End Enum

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
    ''' The base constructor already creates pro_clsHPrintFunc and calls subSetEiyoNoList with the
    ''' base list, so nothing more is set here.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

    End Sub

    ''' <summary>
    ''' Relies on the base constructor in the same way as the form-only constructor.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, ByVal pri_paperKind As clsEnum.e_youshi, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)

        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)

    End Sub

    '条件設定
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                               ByVal prm_intKihonNo As Integer, _
                               ByVal prm_intKonNoS As Integer, ByVal prm_intKonNoE As Integer, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)

        ' Same name as the base method but different parameters and no Overloads keyword, so VB
        ' hides the base date-based version by name for callers holding this type.
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pri_srtCdtn.intKihonNo = prm_intKihonNo
        ' Start and end go straight into a BETWEEN with no ordering check; a start above the end
        ' matches no rows.
        pri_srtCdtn.srtKonNo.intS = prm_intKonNoS
        pri_srtCdtn.srtKonNo.intE = prm_intKonNoE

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

            Dim strWhere As String = ""
            ' Placeholders are filled by String.Format below; integers are inserted as plain
            ' digits with no quoting.
            strWhere = "T_献立基本料理.献立原案番号 =  {0} " & Environment.NewLine
            strWhere += "AND T_献立基本料理.食種区分 = {1} " & Environment.NewLine
            strWhere += "AND T_献立基本料理.献立枝番 = {2} " & Environment.NewLine
            strWhere += "AND T_献立基本料理.献立番号 BETWEEN {3} AND {4} " & Environment.NewLine
            ' Placeholder {2} always receives "0", not the stored branch; e.g. basic number 5,
            ' meal type 2, range 3 to 7 gives 献立原案番号 = 5, 食種区分 = 2, 献立枝番 = 0 and 献立番号 BETWEEN 3
            ' AND 7.
            strWhere = String.Format(strWhere, pri_srtCdtn.intKihonNo, pri_srtCdtn.srtShokushu.intNo, "0", pri_srtCdtn.srtKonNo.intS, pri_srtCdtn.srtKonNo.intE)

            Dim enmDataKind As clsEnum.e_data_kind = clsEnum.e_data_kind.p_Print120_khn

            ' Unlike the base query, pro_strTblNm_Pre is passed as a fourth argument.
            Return pro_clsDb.fncGetTblData(enmDataKind, , strWhere, pro_strTblNm_Pre)

        Catch ex As clsShard.ThrowException
            ' Same route-appending and wrapping as the base class handlers: ThrowException is
            ' extended and rethrown, anything else wrapped.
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
            Dim strDateYMD As String = "基本番号：" & pri_srtCdtn.intKihonNo.ToString _
            & "　献立番号：" & pri_srtCdtn.srtKonNo.intS.ToString _
            & "～" & pri_srtCdtn.srtKonNo.intE.ToString
            subHeadItemSetItem(c_header_col.shisetsu, intLineNo, strDateYMD)

            '実施予定
            subHeadItemSetItem(c_header_col.kon_kind, intLineNo, pri_srtCdtn.strKonKindNm)

            subHeadItemSetItem(c_header_col.shokushu, intLineNo, pri_srtCdtn.srtShokushu.strNm)
            subHeadItemSetItem(c_header_col.eda, intLineNo, pri_srtCdtn.srtEda.strNm)

            subHeadItemSetPrintDate(c_header_col.print_date, intLineNo)

            intLineNo = 5
            ' A range prints the note that intake is output as an average, matching subOvrDataSet,
            ' which hands the number of menus to subCalcRation along with the summed totals.
            If pri_srtCdtn.srtKonNo.intS = pri_srtCdtn.srtKonNo.intE Then
                subHeadItemSetItem(c_header_col.shisetsu, intLineNo)
            Else
                subHeadItemSetItem(c_header_col.shisetsu, intLineNo, "範囲指定した場合に摂取量は平均で出力されます")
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

            Return pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, prm_Base_PFC, , pri_srtCdtn.srtShokushu.intNo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function


    ''' <summary>データセット</summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            ' Counts distinct menu numbers met, later used as the divisor side of the averaging.
            Dim intRowCnt As Integer = 0
            ' Starts at -1 so the first row always opens a new group, assuming real menu numbers
            ' are never -1.
            Dim intKonNoBuf As Integer = -1
            ' Zero-filled, one slot per nutrient, and filled only by subGetKonEiyo.
            Dim dblTotalNetu(pro_intEiyoCnt - 1) As Double
            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dtrBuf As DataRow = prm_dt.Rows(ii)
                ' Item returns Object and is parsed as text; a null or non-numeric value throws
                ' and is wrapped below.
                Dim intKonNo As Integer = Integer.Parse(dtrBuf.Item("献立番号"))
                ' Rows must come grouped by menu number: for numbers 3,3,4,4,4,7 totals are
                ' fetched three times and intRowCnt ends at 3, but a number reappearing after
                ' another would be fetched and counted again.
                If intKonNo <> intKonNoBuf Then
                    subGetKonEiyo(intKonNo, dblTotalNetu)
                    intRowCnt += 1
                    intKonNoBuf = intKonNo
                End If
                ' A False result ends the method at once, so no calculation, graph or output
                ' happens for that run.
                If fncPrgrsBarCountUp() = False Then Exit Sub

            Next

            ' Receives the summed totals and the menu count; an empty table passes all zeros and a
            ' count of 0.
            subCalcRation(dblTotalNetu, intRowCnt)

            ' Graph data is prepared only after the totals are calculated, and output follows
            ' last.
            subSetGraphData()

            subOutputData()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>栄養量データ設定</summary>
    Private Sub subGetKonEiyo(ByVal prm_intKonNo As Integer, ByRef prm_dblTotalNetu() As Double)

        Try

            ' Looked up by basic number rather than facility, together with meal type, the stored
            ' branch and the menu number, with fixed 0 and -1 arguments.
            Dim dblEiyo() As Double = pro_clsCom.fncGetGenEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.intKihonNo, 0 _
        , pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_intKonNo _
        , -1, pro_sys_inf.netu)

            ' Adds this menu's values to the running totals, e.g. 600 held plus 550 gives 1150;
            ' dblEiyo must have at least pro_intEiyoCnt elements.
            For ii As Integer = 0 To pro_intEiyoCnt - 1

                prm_dblTotalNetu(ii) += dblEiyo(ii)

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
