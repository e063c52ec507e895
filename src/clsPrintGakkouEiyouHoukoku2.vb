' Builds the header and detail setup for one of four report sheets and collects menu days with
' their head counts, on top of the inherited print class. The caller stores its search conditions
' in pro_srtCdtn through subSetCondition. fncOvrInitBefore and subOvrHeadItemSet read those
' conditions, so subSetCondition has to run before them. fncOvrInitBefore chooses the sheet from
' intYoshiki and fixes the detail start row. subOvrHeadItemSet writes the title, prefecture, date,
' school and branch values at the pro_intCol_* columns, which derived classes are expected to set.
' fncGetKonday queries 献立実績 rows and returns at most five days, each paired with its head count.
Option Strict On
Option Explicit On 
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Windows.Forms

Public Class clsPrintGakkouEiyouHoukoku2
	Inherits ComCalLib.clsPrintGakkouEiyouHoukoku1
	''' <summary>
	''' Sheet names selected in fncOvrInitBefore, one for each intYoshiki value from 0 to 3.
	''' </summary>
	Const pri_conSheet1 As String = "様式２（１）（２）"
	Const pri_conSheet2 As String = "様式２（３）"
	Const pri_conSheet3 As String = "様式２（４）"
	Const pri_conSheet4 As String = "様式２（５）"
	''' <summary>見出し・年度の列index</summary>
	Protected pro_intCol_title As Integer
	''' <summary>見出し・援助開始年月日の列index</summary>
	Protected pro_intCol_date As Integer
	''' <summary>見出し・都道府県の列index</summary>
	Protected pro_intCol_todofuken As Integer
	''' <summary>見出し・市区町村の列index</summary>
	Protected pro_intCol_eda As Integer
	''' <summary>見出し・施設等の区分・数の列index</summary>
	Protected pro_intCol_school As Integer
	''' <summary>検索条件 設定用Structure</summary>
	Protected Structure srtCdtn
		''' <summary>検索条件・学校・No情報</summary>
		Dim srtSchool As CdtnSub_No
		''' <summary>検索条件・枝番・No情報</summary>
		Dim srtEda As CdtnSub_No
		''' <summary>検索条件・計上年月・年月範囲</summary>
		Dim srtDate As CdtnSub_RangeDt
		''' <summary>
		''' Index of the sheet to print: 0 to 3 maps to pri_conSheet1 to pri_conSheet4.
		''' </summary>
		Dim intYoshiki As Integer
	End Structure
	Protected pro_srtCdtn As srtCdtn
	Protected Structure srtKonDay
		Dim strKonDay As String			'献立日
		Dim lngJituin As Long			'実員数
	End Structure
	''' <summary>c_print_list comの列index</summary>
	Protected Enum c_list_com
		row_start_header = 1			'ヘッダー部の開始行
		row_start_item_head = 7			'項目見出し部の開始行
		row_start_item = 10				'明細部の開始行
	End Enum
	Protected Enum c_shuho_bunrui
		pan = 1							'パン
		men = 2							'めん
		komugi = 3						'麦
		sonota = 4						'その他
	End Enum
	Protected pro_intSesshuArray As Integer = 4
	Public Sub New(ByVal prm_form As frmBasePrintOrg)
		MyBase.New(prm_form)

	End Sub
	''' <summary>
	''' Each call overwrites every stored condition, so later init and header steps see only the
	''' latest values.
	''' </summary>
	Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intYoshiki As Integer)
		pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
		pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm
		pro_srtCdtn.srtEda.intNo = prm_intEdaNo
		pro_srtCdtn.srtEda.strNm = prm_strEdaNm
		pro_srtCdtn.srtDate.strS = prm_strDateS
		pro_srtCdtn.srtDate.strE = prm_strDateE
		pro_srtCdtn.intYoshiki = prm_intYoshiki
	End Sub
	''' <summary>
	''' 初期処理
	''' </summary>
	Protected Overrides Function fncOvrInitBefore() As Boolean
		Dim blnRet As Boolean
		Try
			blnRet = MyBase.fncOvrInitBefore()
			If blnRet = False Then
				Return blnRet
			End If
			' Any intYoshiki outside 0 to 3 matches no case and leaves pro_strSheetNm at whatever
			' value it already held; for example, 2 gives "様式２（４）".
			Select Case pro_srtCdtn.intYoshiki
				Case 0
					pro_strSheetNm = pri_conSheet1
				Case 1
					pro_strSheetNm = pri_conSheet2
				Case 2
					pro_strSheetNm = pri_conSheet3
				Case 3
					pro_strSheetNm = pri_conSheet4
			End Select
			' Detail lines start at row 10, below the item heading block that begins at row 7.
			subSetRowStart(CType(c_list_com.row_start_item, Integer))
			Return True
		Catch cthEx As clsShard.ThrowException
			cthEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		End Try
	End Function
	''' <summary>
	''' 帳票個別部分・ヘッダー項目をplcの所定の場所に【項目名:値】の態様でセットする。
	''' </summary>
	Protected Overrides Sub subOvrHeadItemSet()
		Try
			Dim intRow As Integer
			' The header rows are: title on row 1, prefecture on row 3, date and school on row 4,
			' branch on row 5.
			intRow = 1
			subHeadItemSetTitle(pro_intCol_title, intRow, "")

			intRow = intRow + 2
			Dim aryTodo() As String = pro_clsCom.fncGetTodofukenList
			''ここは、元々は、都道府県名をセットしていたので、新たに、都道府県Ｎｏから県名を引き当てる処理は不要だが、流用型なので残しておく。
			subHeadItemSetItem(pro_intCol_todofuken, intRow, aryTodo(pro_sys_inf.todofuken), False)

			intRow = intRow + 1
			' A column index of 0, the field's default, suppresses the date, so a subclass opts in
			' by setting a positive column.
			If pro_intCol_date > 0 Then
				Dim strZen As String = fncGetYmdJp(pro_srtCdtn.srtDate, False, True)
				subHeadItemSetItem(pro_intCol_date, intRow, strZen, False)
			End If
			subHeadItemSetItem(pro_intCol_school, intRow, pro_srtCdtn.srtSchool.strNm, False)
			intRow = intRow + 1
			subHeadItemSetItem(pro_intCol_eda, intRow, pro_srtCdtn.srtEda.strNm, False)
		Catch cthEx As clsShard.ThrowException
			cthEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		End Try
	End Sub
	''' <summary>献立日付の取得(実員数)</summary>
	Protected Sub fncGetKonday(ByRef prm_srtKonDay() As srtKonDay, ByVal prm_intSchoolNo As Integer, ByVal prm_intEdaNo As Integer, ByVal prm_strSDate As String, ByVal prm_strEDate As String)
		Try
			Dim intCnt As Integer = 0
			Dim strKonDay As String = ""
			Dim strWere As String = ""
			' When the query returns no rows, the caller gets Nothing rather than an empty array.
			prm_srtKonDay = Nothing

			strWere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績", prm_intSchoolNo, prm_intEdaNo, prm_strSDate, prm_strEDate)
			Using dtbMain As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print4_jsk, "", strWere, "", "", "")
				For intLoop As Integer = 0 To dtbMain.Rows.Count - 1
					strKonDay = dtbMain.Rows(intLoop).Item("献立日").ToString
					' The check runs before each store, so entries 0 to 4 are kept and a sixth row
					' ends the loop; that caps the result at five days.
					If intCnt > 4 Then
						Exit For
					End If
					' The array grows by one element per accepted row, and Preserve keeps the days
					' already stored.
					ReDim Preserve prm_srtKonDay(intCnt)
					prm_srtKonDay(intCnt).strKonDay = strKonDay
					' Each day's count comes from a separate fncGetJinin call with the same school
					' and branch numbers.
					prm_srtKonDay(intCnt).lngJituin = fncGetJinin(prm_intSchoolNo, prm_intEdaNo, strKonDay, True)
					intCnt = intCnt + 1
				Next
			End Using
		Catch cthEx As clsShard.ThrowException
			cthEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		End Try
	End Sub
End Class
