' Builds the extraction conditions for a monthly report and turns them into one query against
' T_献立予定料理. A caller constructs it with a form and then calls subSetCondition, which fills
' pro_srtCdtn and then runs the subOvrSetCondition hook. fncOvrGetDataTable later reads that same
' structure, so it depends on subSetCondition having run first. Otherwise every condition is still
' at its default value. Subclasses can add time-category filtering by overriding fncOvrGetTimeKbn,
' which is passed straight into the WHERE builder.
Option Strict On
Option Explicit On

Public Class clsHPrintGekkanKon
    Inherits clsPrintGekkanKon

    Protected pro_clsHPrintFunc As clsHPrintFunc

    '***
    '*** 構造体
    '***
    Protected Structure srtCdtn                         '抽出条件
        Public srtShisetsu As clsBasePrint.CdtnSub_No         '施設
        Public strDate As String                        '年月
        Public srtDate As clsBasePrint.CdtnSub_RangeDt        '献立日
        Public srtShokushu As clsBasePrint.CdtnSub_No         '食種
        Public srtEda As clsBasePrint.CdtnSub_No              '献立枝番
        Public srtTimeKbn As clsBasePrint.CdtnSub_No          '時間区分名
        Public eDateKind As clsEnum.e_data_kind         '本日献立データ区分
    End Structure

    '***
    '*** メンバー変数
    '***
    Protected pro_srtCdtn As srtCdtn                    '抽出条件

    '***
    '*** メソッド
    '***
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' The helper receives this instance and later builds the WHERE clause from the condition
        ' values.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        ' Runs once per instance, only after the base constructor and the helper are both in
        ' place.
        subGetEiyoInfoRyaku()

    End Sub

    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                                        ByVal prm_strDate As String, _
                                        ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                                        ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                                        ByVal prm_intTimeKbnNo As Integer, ByVal prm_strTimeKbnNm As String, _
                                        ByVal prm_eDateKind As clsEnum.e_data_kind)

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pro_srtCdtn.strDate = prm_strDate
        ' Month start is the year-month text with "01" appended, so prm_strDate is expected in
        ' yyyyMM form to yield a yyyyMMdd day.
        pro_srtCdtn.srtDate.strS = prm_strDate & "01"
        ' The last day of the same month is requested in yyyyMMdd, so start and end share one text
        ' form.
        pro_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm

        pro_srtCdtn.srtTimeKbn.intNo = prm_intTimeKbnNo
        pro_srtCdtn.srtTimeKbn.strNm = prm_strTimeKbnNm

        pro_srtCdtn.eDateKind = prm_eDateKind

        ' Called last so an override sees every condition field already filled.
        subOvrSetCondition()

    End Sub

    ''' <summary>
    ''' Empty here; subclasses override it to act on freshly set conditions.
    ''' </summary>
    Protected Overridable Sub subOvrSetCondition()

    End Sub

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try

            Dim strSqlWhere As String = ""

            ' Facility, the full-month date range, food kind, branch number and the time-category
            ' array are all taken from pro_srtCdtn.
            strSqlWhere = pro_clsHPrintFunc.fncGetSqlWhere("T_献立予定料理", _
                                                           pro_srtCdtn.srtShisetsu.intNo, _
                                                           pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                                           pro_srtCdtn.srtShokushu.intNo, _
                                                           pro_srtCdtn.srtEda.intNo, _
                                                           fncOvrGetTimeKbn())

            ' The data kind stored by subSetCondition picks the source passed as the first
            ' argument; all other query parts stay empty strings.
            Return pro_clsDb.fncGetTblData(pro_srtCdtn.eDateKind, "", strSqlWhere, "", "", "", clsEnum.e_db_kind.main)

        Catch exth As clsShard.ThrowException
            ' Adds this class and method to the exception's route and rethrows it; any other
            ' exception is wrapped at the next Catch.
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing here; an override supplies the time-category numbers handed to
    ''' fncGetSqlWhere.
    ''' </summary>
    Protected Overridable Function fncOvrGetTimeKbn() As Integer()
        Dim intTimeKbn() As Integer = Nothing
        Return intTimeKbn
    End Function


End Class
