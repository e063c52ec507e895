' Fills a report layout built on clsPrintGakkouEiyouHoukoku2. The constructor picks the header
' columns, and the init override sets the start row. The header override writes the title, branch,
' prefecture, facility kind and facility name on fixed rows. The data-table override reads menu
' records for the facility, branch and date range chosen in pro_srtCdtn. The data override then
' writes up to five rows, each with a per-day count and a menu kind, and puts their sum on a total
' row.
Option Strict On
Option Explicit On
Imports AdvanceSoftware.VBReport7
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports System
Imports System.Reflection


Public Class clsPrintGakkouEiyouHoukoku2_5
    Inherits clsPrintGakkouEiyouHoukoku2

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="prm_form">baseとなる表示form</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, so the column fields assigned below replace any values
        ' it set with this layout's columns.
        MyBase.New(prm_form)

        pro_intCol_title = CInt(c_header_col.title)  'タイトル
        pro_intCol_todofuken = CInt(c_header_col.todofuken) '都道府県
        pro_intCol_eda = CInt(c_header_col.eda)  '枝番
        pro_intCol_school = CInt(c_header_col.school) '施設名
    End Sub

    ''' <summary>
    ''' data setting前処理(override)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Dim blnBack As Boolean = MyBase.fncOvrInitBefore()
            ' If the base preparation returns False, that result is passed on and the start row is
            ' never set.
            If blnBack = False Then Return blnBack

            '開始行
            subSetRowStart(10)

            Return True
        Catch ex As ThrowException
            ' A ThrowException gets this class and method added to its path and is rethrown
            ' unchanged.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once, so callers only ever receive ThrowException.
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#Region "override function"
    ''' <summary>
    ''' ヘッダー項目set(override)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRowNo As Integer

            'タイトルの設定
            intRowNo = 1
            ' Rows count from 1: title on row 1, then branch on 5, prefecture on 7, facility kind
            ' on 8 and facility name on 9.
            subHeadItemSetTitle(pro_intCol_title, intRowNo, String.Empty)

            '枝番
            intRowNo += 4
            subHeadItemSetItem(pro_intCol_eda, intRowNo, pro_srtCdtn.srtEda.strNm, False)

            '都道府県
            intRowNo += 2
            Dim arrStr_todofuken() As String = pro_clsCom.fncGetTodofukenList
            subHeadItemSetItem(pro_intCol_todofuken, intRowNo, arrStr_todofuken(pro_sys_inf.todofuken), False)

            '施設区分
            intRowNo += 1
            subHeadItemSetItem(pro_intCol_school, intRowNo, fncGetSchoolKbn(), False)

            '施設名
            intRowNo += 1
            subHeadItemSetItem(pro_intCol_school, intRowNo, pro_srtCdtn.srtSchool.strNm, False)

        Catch ex As ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データテーブル取得(override)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strWhere As String = ""     'where文

            ' The filter for 献立実績 is built from the selected facility number, branch number and
            ' the start and end date strings.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績", pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, _
                                pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)
            Return pro_clsDb.fncGetTblData(e_data_kind.p_Print4_jsk, "", strWhere, "")

        Catch ex As ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データ設定(override)
    ''' </summary>
    ''' <param name="prm_dt">data元となるdatatable型</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intLineCnt As Integer
            Dim lngJininSum As Long
            Dim strShisetu As String = ""
            Dim drwOne As DataRow
            Dim intDspRowNo As Integer

            'データ設定
            intLineCnt = 0
            lngJininSum = 0

            ' intLineCnt rises with intDspRowNo, so the check below stops the loop at the sixth
            ' record; only rows 13 to 17 are filled and later records are ignored.
            For intDspRowNo = 0 To prm_dt.Rows.Count - 1
                drwOne = prm_dt.Rows(intDspRowNo)

                If intLineCnt > 4 Then Exit For

                ' strShisetu receives the 献立日 value as text and is passed to fncGetJinin with the
                ' facility and branch numbers.
                strShisetu = drwOne.Item("献立日").ToString()
                Dim lngprice As Long = fncGetJinin(pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, strShisetu, False)
                ' The target row is 13 plus the line count, matching c_list_row.row_start_item;
                ' for example, the third record goes to row 15, column 3.
                subDataItemSet(CInt(c_list_col.jinin), 13 + intLineCnt, CDbl(lngprice))
                lngJininSum += lngprice

                Dim arrstr_konkbn() As String = pro_clsCom.fncGetKonKbnList()
                ' 献立区分 must parse as an integer inside the list's bounds, or the exception is
                ' wrapped by the handler.
                subDataItemSet(CInt(c_list_col.kon_kbn), 13 + intLineCnt, arrstr_konkbn(Integer.Parse(CStr(drwOne.Item("献立区分")))), False)
                intLineCnt += 1
                ' When fncPrgrsBarCountUp returns False the method leaves at once, and the total
                ' on row 18 is not written.
                If fncPrgrsBarCountUp() = False Then Exit Sub
            Next

            ' Row 18 sits just below the five detail rows; for example, counts 120, 118 and 0
            ' write 238.
            subDataItemSet(CInt(c_list_col.jinin), 18, CDbl(lngJininSum))
        Catch ex As ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "Private function"

    ''' <summary>
    ''' 単独、親、子を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSchoolKbn() As String
        Try
            Dim strSql As String = ""
            Dim intSstKbn As Integer
            Dim strInKbn As String
            strSql = ""
            intSstKbn = 0
            strInKbn = CStr(0)

            strSql = "施設番号 = {0} "
            strSql = String.Format(strSql, pro_srtCdtn.srtSchool.intNo)

            ' The returned kind code only decides whether a prefix is added; the text itself comes
            ' from strInKbn, which starts as "0".
            intSstKbn = pro_clsPrintFunc.fncGetSstKbn(pro_srtCdtn.srtSchool.intNo, strInKbn)

            ' Or evaluates both comparisons. Codes 3 and 4 get 単独 put before strInKbn, and every
            ' other code returns strInKbn alone.
            If intSstKbn = 3 Or intSstKbn = 4 Then
                Return "単独" & strInKbn

            Else
                Return strInKbn

            End If

        Catch ex As ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "Define"

    ''' <summary>
    ''' These are the detail-area column numbers: counts go in column 3 and menu kinds in column 5.
    ''' </summary>
    Private Enum c_list_col As Integer 'LIST出力列設定
        jinin = 3
        kon_kbn = 5
    End Enum

    Private Enum c_header_col As Integer  '項目出力列設定 Header
        title = 4
        eda = 2
        todofuken = 5
        school = 5
    End Enum

    ''' <summary>
    ''' row_start_item equals the literal 13 that subOvrDataSet adds its line count to.
    ''' </summary>
    Private Enum c_list_row
        row_start_item = 13
    End Enum
#End Region
End Class
