''' <summary>
''' Fills a spreadsheet report of planned or actual menus, one page per menu date, from food rows
''' read with the conditions stored by subSetCondition; that method must run before the overrides,
''' since each reads pri_srtCdtn. subOvrDataSet walks the rows in order, writing a dish row through
''' subSetRyoriINfo whenever the dish number changes and a food row through subSetShnINfo for every
''' row. subSetShnINfo adds each amount and tax into pri_srtTotalKin, which is reset on each new
''' date and read by subSetShokusu and subSetFooter when the page is closed. The footer ratios use
''' pri_srtHirituInfo, loaded once in fncOvrInitBefore. Each method with a Try block appends its
''' name to a ThrowException and rethrows it, and wraps any other exception in a new one.
''' </summary>
Public Class clsPrintKondate
	Inherits clsBasePrint

#Region "Enum"
	''' <summary>
	''' Sheet row positions and limits. A template page holds row_max (55) detail rows starting at
	''' row_start_item. When a date has more rows, the extra rows are inserted and the footer,
	''' normally at row_start_footer, moves down by the same number.
	''' </summary>
	Private Enum c_list
		row_start_header = 1
		row_start_header_m = 9
		row_start_item = 12
		row_start_footer = 67
		''' <summary>
		''' col_max, row_max and row_cnt_footer are passed together to subNewPageLine when a page is
		''' closed; col_max is also the right edge of every full-width bottom line.
		''' </summary>
		row_cnt_footer = 5

		row_max = 55
		col_max = 46
	End Enum

	''' <summary>
	''' Sheet column positions. Several members share values because they sit in different areas of
	''' the sheet, and some are also used as fixed row numbers elsewhere in this class.
	''' </summary>
	Private Enum c_list_col
		title = 15
		shurui = 1
		eda = 4
		zanshoku = 11
		school = 43

		printymd = 46
		ouin = 37

		'　予定
		konday = 1
		''' <summary>
		''' Dish names in the schedule area go three per row into these columns, chosen by (dish
		''' number - 1) Mod 3 in subSetRyoriINfo.
		''' </summary>
		kon_nm1 = 3
		kon_nm2 = 5
		kon_nm3 = 11

		'　ヘッダ項目
		nen_start = 18
		''' <summary>
		''' The n-th named grade in subSetShokusu goes to column nen_start + n * nen_interval, so
		''' the third one (n = 2) goes to 18 + 4 = 22.
		''' </summary>
		nen_interval = 2
		gyouji = 20

		'　フッダ項目
		goukei = 44
		kanzan = 45

		'　アイテム関連
		'　メイン
		Allergie = 1
		ryo_nm = 2
		netu = 9
		''' <summary>
		''' Nutrient i occupies column eiyo_start + i * eiyo_interval, so with values 10 and 2
		''' nutrient 3 lands in column 16.
		''' </summary>
		eiyo_start = 10
		eiyo_interval = 2


		'　実績関連
		kozuke = 4
		hitori = 5
		hitorig = 7

		siyou = 40
		gyousha = 43
		tanka = 44
		kingaku = 45

		'　栄養価計算
		f_header = 1
		''' <summary>
		''' Footer ratio columns, written on footer row +3 by subSetFooter.
		''' </summary>
		kokurui = 20
		tanpaku = 26
		sisitu = 32

		'　食種計算
		dtanpaku = 38

		'　アレルギーコメント
		alrComment = 12
	End Enum
#End Region

#Region "定数"
	''' <summary>
	''' subOvrHeadItemSet prints the second title for kind jisseki and this one for any other kind.
	''' </summary>
	Const pri_strTitleYotei As String = "献 立 予 定 表"
	Const pri_strTitleJisseki As String = "献 立 実 績 表"
#End Region

#Region "メンバー変数"
	'　栄養価率
	Private pri_srtHirituInfo() As clsShard.srtEiyoka
	''' <summary>
	''' Nutrient numbers loaded by subGetHirituInfo for the footer ratios. Their order fixes each
	''' entry's index in pri_srtHirituInfo, and subSetFooter reads the results by indexes 0 to 3.
	''' </summary>
	Private pri_intHirituNoList() As Integer = {1, 3, 4, 7}
	''' <summary>
	''' Initialized from the list above, so it must stay declared after it: field initializers run
	''' in declaration order, and the list would still be Nothing otherwise.
	''' </summary>
	Private pri_intHirituCnt As Integer = pri_intHirituNoList.Length
	''' <summary>
	''' Holds the same numbers as a list; it is used only for IndexOf when loaded rows are placed
	''' into pri_srtHirituInfo.
	''' </summary>
	Private pri_HirituList As New ArrayList

	'　検索条件
	Private pri_srtCdtn As srtCdtn

	''' <summary>
	''' Running totals for the current date's page: decKingaku is the sum of the food amounts, and
	''' decTax holds the tax per rate class, indexed by 消費税率区分.
	''' </summary>
	Private pri_srtTotalKin As srtTotalKin

#End Region

#Region "構造体"
	''' <summary>
	''' Search conditions stored by subSetCondition and read by every override. intKonKind selects
	''' between the planned and actual tables, the title and the unit-price logic.
	''' </summary>
	Private Structure srtCdtn
		Dim srtSchool As CdtnSub_No
		Dim srtEda As CdtnSub_No
		Dim srtDate As CdtnSub_RangeDt

		'　献立種別
		Public intKonKind As clsEnum.e_kon_kind
		Public strKonKindNm As String

		'　残食率考慮
		Public intZanshoku As clsEnum.e_zanshoku

	End Structure

	Private Structure srtTotalKin
		Dim decKingaku As Decimal
		''' <summary>
		''' Re-dimensioned to indexes 0 to 2 at each new date. Only slots 1 and 2 are added into the
		''' printed totals, and a rate class outside 0 to 2 throws in subSetShnINfo.
		''' </summary>
		Dim decTax() As Decimal
	End Structure
#End Region

#Region "コンストラクタ"
	Sub New(ByVal prm_form As frmBasePrintOrg)
		MyBase.New(prm_form)
		'　特にすることなし
	End Sub
#End Region

#Region "条件設定用"
	''' <summary>検索条件を設定します</summary>
	''' <param name="prm_intSchoolNo">学校番号</param>
	''' <param name="prm_strSchoolNm">学校名</param>
	''' <param name="prm_intEdaNo">枝番号</param>
	''' <param name="prm_strEdaNm">枝番名</param>
	''' <param name="prm_strDateS">開始献立日</param>
	''' <param name="prm_strDateE">終了献立日</param>
	''' <param name="prm_intKonKind">献立種別</param>
	''' <param name="prm_strKonKindNm">種別名</param>
	''' <param name="prm_intZanshoku">残食率考慮フラグ</param>
	''' <remarks></remarks>
	Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
						ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
						ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
						 ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String, ByVal prm_intZanshoku As clsEnum.e_zanshoku)
		'　学校
		pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
		pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm

		'　枝番
		pri_srtCdtn.srtEda.intNo = prm_intEdaNo
		pri_srtCdtn.srtEda.strNm = prm_strEdaNm

		'　日付範囲
		pri_srtCdtn.srtDate.strS = prm_strDateS
		pri_srtCdtn.srtDate.strE = prm_strDateE

		'　献立種別
		pri_srtCdtn.intKonKind = prm_intKonKind
		' The kind name is only printed in the header; intKonKind is what changes the behaviour.
		pri_srtCdtn.strKonKindNm = prm_strKonKindNm

		'　残食率考慮
		pri_srtCdtn.intZanshoku = prm_intZanshoku
	End Sub
#End Region

#Region "オーバーライド関連"
	''' <summary>初期処理(一番最初に実行)</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Overrides Function fncOvrInitBefore() As Boolean
		' Sets the first detail row before the ratio info is loaded; subOvrDataSet compares
		' pro_intRowCnt with this start row to find the first line of a page.
		Try
			'　基本初期化処理
			'　プロパティ初期化
			Call Me.subSetRowStart(c_list.row_start_item)

			'　栄養価率情報を取得
			Call subGetHirituInfo()

			fncOvrInitBefore = True
		Catch ex As clsShard.ThrowException
			' A ThrowException already carries a call route, so this method's type and name are
			' appended and the same exception is rethrown.
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Function


	''' <summary>データテーブルを取得</summary>
	''' <returns>データテーブル(プライベート変数として保持)</returns>
	''' <remarks></remarks>
	Protected Overrides Function fncOvrGetDataTable() As DataTable
		Dim dt_kind As clsEnum.e_data_kind
		Dim kon_tbl_nm As String
		Dim strWhere As String
		Try

			' The kind selects both the query type and the table named in the filter; any kind
			' other than jisseki reads planned data.
			If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
				dt_kind = clsEnum.e_data_kind.p_Print2_jsk
				kon_tbl_nm = "T_献立実績食品"
			Else
				dt_kind = clsEnum.e_data_kind.p_Print2_yti
				kon_tbl_nm = "T_献立予定食品"
			End If

			strWhere = ""
			strWhere = pro_clsPrintFunc.fncGetSqlWhere(kon_tbl_nm, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
			' This filter keeps only the rows whose 個付番号 is 0, so no other rows reach
			' subOvrDataSet.
			strWhere &= "AND (" & kon_tbl_nm & ".個付番号 = 0)" & Environment.NewLine

			' subOvrDataSet only notices changes between neighbouring rows, so the rows must come
			' back grouped by 献立日 and 料理番号 for each date and dish to print once.
			fncOvrGetDataTable = pro_clsDb.fncGetTblData(dt_kind, , strWhere)

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Function

	''' <summary>ヘッド情報をセットする(一度だけ実行)</summary>
	''' <remarks></remarks>
	Protected Overrides Sub subOvrHeadItemSet()
		Dim intRow As Integer
		Dim strTitle As String

		Try

			intRow = 0

			' Header layout: title and seal area on row 1, condition items on row 3, nutrient
			' names on row 9 and their units on row 11.
			intRow = c_list.row_start_header

			strTitle = ""
			If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
				strTitle = pri_strTitleJisseki
			Else
				strTitle = pri_strTitleYotei
			End If

			Call Me.subHeadItemSetTitle(c_list_col.title, intRow, strTitle)

			'　押印欄
			Call Me.subHeadItemSetOuin(c_list_col.ouin, intRow, 3, 0)

			intRow += 2

			'　作成日
			Call subHeadItemSetPrintDate(c_list_col.printymd, intRow)

			'　種別
			Call subHeadItemSetItem(c_list_col.shurui, intRow, pri_srtCdtn.strKonKindNm)

			'　残食率
			If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
				' The leftover-rate label is printed only when leftover rates are applied to the
				' quantities.
				Call subHeadItemSetItem(c_list_col.zanshoku, intRow, pro_conZanshoku)
			End If

			'　枝番
			Call subHeadItemSetItem(c_list_col.eda, intRow, pri_srtCdtn.srtEda.strNm)

			'　学校
			Call subHeadItemSetItem(c_list_col.school, intRow, pri_srtCdtn.srtSchool.strNm)

			intRow += 6
			'　栄養価名称
			Call subHeadItemSetEiyoNm(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

			intRow += 2
			'　栄養価単位
			Call subHeadItemSetEiyoTani(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

			'　熱源マーク枠
			intRow = c_list_col.netu
			If pro_sys_inf.netu = False Then
				Call subHeadItemSetItem(c_list_col.netu, intRow, "")
			End If

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>データセットする</summary>
	''' <param name="prm_dt">セットするデータテーブル</param>
	''' <remarks></remarks>
	Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
		Dim ryo_no_wk As Integer
		Dim ryo_no As Integer
		Dim kin_wk As Long
		Dim strDate As String
		Dim strDate_wk As String

		Try

			strDate = ""
			strDate_wk = ""

			ryo_no = 0
			ryo_no_wk = 0

			kin_wk = 0

			' strDate_wk is empty only before the first row, so the first date opens its page
			' without closing a previous one. Every later change of 献立日 closes the finished page
			' with its bottom line, per-grade figures, footer and page line, then opens a new
			' page.
			For intCnt As Integer = 0 To prm_dt.Rows.Count - 1

				' The per-grade figures receive the food total plus both tax classes, for example
				' 10000 + 800 + 0 = 10800. kin_wk is the date's detail-row count; it sizes the new
				' page and later places that page's footer.
				With prm_dt.Rows(intCnt)

					'　献立日
					strDate = .Item("献立日").ToString

					'　料理番号
					ryo_no = Integer.Parse(.Item("料理番号"))

					'　献立日が変わったら・・・
					If strDate <> strDate_wk Then

						'　最初のページじゃないなら罫線を引く
						If strDate_wk <> "" Then

							'　罫線を引く
							Call subSetLineBottom(1, c_list.col_max, pro_intRowCnt - 1)

							'　総額（食材、栄養量）をセット
							Call subSetShokusu(strDate_wk, pri_srtTotalKin.decKingaku + pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2))

							'　フッダー
							Call Me.subSetFooter(kin_wk, strDate_wk)

							'　改ページ
							Call Me.subNewPageLine(c_list.row_start_item - 1, c_list.col_max, c_list.row_max, kin_wk, c_list.row_cnt_footer)
							' The closing steps above use strDate_wk and the finished date's
							' kin_wk, so they must run before kin_wk is fetched again for the new
							' date.
							Call Me.subNewPage("Sheet1")
						End If

						'　ページの明細数を取得
						kin_wk = pro_clsPrintFunc.fncGetKonMeisaiCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, strDate, False, pri_srtCdtn.intKonKind, True)

						'　個別帳票の設定
						Call subPageFormat(kin_wk)

						'　リセット(通常、改ページだけ)
						ryo_no_wk = 0
						' Resetting ryo_no_wk makes the first row of a new date start a dish row,
						' even when its dish number equals the last one of the previous date.
						pri_srtTotalKin.decKingaku = 0	'　総額（食材）
						' ReDim without Preserve clears both tax classes to zero.
						ReDim pri_srtTotalKin.decTax(2)	'　内消費税
					End If

					'　1行目に日付をセット
					If Me.pro_intRowCnt = Me.fncGetRowStart Then
						' The date goes to row 2 and the event memo to row 8 only on the page's
						' first detail row.
						Call subDataItemSet(c_list_col.konday, 2, pro_clsDate.fncGetYmdJp(strDate, True, True))

						'　行事メモをセット
						Call Me.subDataItemSet(c_list_col.gyouji, 8, .Item("行事メモ").ToString)
					End If

					'　料理名をセット
					If ryo_no <> ryo_no_wk Then
						' A new dish number adds a dish row with its nutrient totals above its
						' foods, which pushes the food row down by one.
						Call subSetRyoriINfo(prm_dt.Rows(intCnt))
						Me.pro_intRowCnt += 1
					End If

					'　食品関連をセット
					Call subSetShnINfo(prm_dt.Rows(intCnt))

					strDate_wk = strDate
					ryo_no_wk = ryo_no
					' Every data row takes one food line, so pro_intRowCnt then points at the next
					' free row.
					Me.pro_intRowCnt += 1

					' A False result ends the fill at once, leaving the current page without its
					' bottom line, per-grade figures and footer.
					If fncPrgrsBarCountUp() = False Then
						Return
					End If

				End With

			Next

			'　罫線を引く
			Call subSetLineBottom(1, c_list.col_max, pro_intRowCnt - 1)

			'　総額をセット
			Call subSetShokusu(strDate, pri_srtTotalKin.decKingaku + pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2))

			'　フッダー
			Call Me.subSetFooter(kin_wk, strDate)

			'　改ページ
			Call Me.subNewPageLine(c_list.row_start_item - 1, c_list.col_max, c_list.row_max, kin_wk, c_list.row_cnt_footer)

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub
#End Region

#Region "プライベート関連"
	''' <summary>個別帳票の設定をする</summary>
	''' <param name="prm_RowCnt">セットする明細数</param>
	''' <remarks></remarks>
	Private Sub subPageFormat(ByVal prm_RowCnt As Long)
		Dim intCOl As Integer
		Dim lngCnt As Long

		Try
			'　文字書式をセット
			For intCOl = 0 To pro_intEiyoMax - 1
				' Each nutrient column gets its decimal places from pro_srtEiyoInfo over the
				' detail and footer rows, from row 12 through row 69.
				Call subCellFormat(c_list_col.eiyo_start + intCOl * c_list_col.eiyo_interval, c_list.row_start_item, c_list_col.eiyo_start + intCOl * c_list_col.eiyo_interval, c_list.row_start_footer + 2, pro_srtEiyoInfo(intCOl).deci_keta)
			Next

			' Each detail row beyond 55 inserts one copied row under the start row. For example,
			' 58 rows insert 3, which matches subSetFooter moving the footer from 67 to 70.
			If prm_RowCnt > c_list.row_max Then
				'　行コピーセット
				For lngCnt = c_list.row_max + 1 To prm_RowCnt
					Call Me.subRowInsertCopied(Me.fncGetRowStart + 1, Me.fncGetRowStart + 2)
				Next
			End If

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>料理情報をセット</summary>
	''' <param name="prm_dtRow">セットする列</param>
	''' <remarks></remarks>
	Private Sub subSetRyoriINfo(ByVal prm_dtRow As DataRow)
		Dim hitoriBunG As Double
		Dim RyoCol As Integer
		Dim arrEiyo() As Double

		Dim RyoRow As Integer
		Dim RyoNo As Integer

		Dim strFormat As String

		Try
			' In the detail list the dish name is shown inside these brackets.
			strFormat = "【{0}】"

			'　料理の設定
			RyoNo = CType(prm_dtRow.Item("料理番号"), Integer)

			'　料理番号列
			Select Case (RyoNo - 1) Mod 3
				' Dishes fill the schedule area three per row. Dish 5 gives (5 - 1) Mod 3 = 1,
				' which is column kon_nm2 (5), and row 5 + 4 \ 3 = 6. A number below 1 gives a
				' negative or zero remainder in VB and leaves RyoCol at 0 when no case matches.
				Case 0
					RyoCol = c_list_col.kon_nm1
				Case 1
					RyoCol = c_list_col.kon_nm2
				Case 2
					RyoCol = c_list_col.kon_nm3
			End Select

			'　行
			RyoRow = 5 + ((RyoNo - 1) \ 3)

			'　料理名
			Call subDataItemSet(RyoCol, RyoRow, prm_dtRow.Item("料理名").ToString)

			'　罫線をいれる
			Call subSetLineBottom(1, c_list.col_max, pro_intRowCnt - 1)
			' This line under the nutrient columns, together with the full-width line drawn just
			' above the dish row, frames the dish's totals apart from its foods.
			Call subSetLineBottom(c_list_col.eiyo_start, c_list.col_max, pro_intRowCnt)

			Call subDataItemSet(c_list_col.ryo_nm, pro_intRowCnt, String.Format(strFormat, prm_dtRow.Item("料理名").ToString), True)

			'　栄養価
			arrEiyo = fncGetEiyo(pro_srtEiyoInfo, prm_dtRow.Item("献立日"), pro_sys_inf.netu _
								, CType(prm_dtRow.Item("料理番号"), Integer), hitoriBunG)

			' arrEiyo holds this dish's totals for the date, already rounded to the sheet's
			' decimal places by fncGetEiyo.
			For intCnt As Integer = 0 To pro_intEiyoMax - 1
				Call subDataItemSet(c_list_col.eiyo_start + (intCnt * c_list_col.eiyo_interval), pro_intRowCnt, arrEiyo(intCnt))
			Next

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>食品関連を設定</summary>
	''' <param name="prm_dtRow">セットする列</param>
	''' <remarks></remarks>
	Private Sub subSetShnINfo(ByVal prm_dtRow As DataRow)
		Dim hitoriBunG As Double
		Dim ryoSu As Double

		Dim ryoSu_tmp As Decimal
		Dim tax_tmp As Decimal

		Dim tanka_tmp As Decimal
		Dim eiyo() As Double
		Try

			hitoriBunG = 0
			ryoSu = 0


			'　アレルギー
			subDataItemSet(c_list_col.Allergie, pro_intRowCnt, _
						   If(prm_dtRow.Item("アレルギーフラグ") = 1 _
						   Or prm_dtRow.Item("複合食品アレルギーフラグ") = 1 _
						   , clsShard.pub_strAryMark, ""))

			'　食品名
			subDataItemSet(c_list_col.ryo_nm, pro_intRowCnt, prm_dtRow.Item("呼び名").ToString)

			'　熱
			If pro_sys_inf.netu = True Then
				Call Me.subDataItemSet(c_list_col.netu, pro_intRowCnt, If(prm_dtRow.Item("熱損耗フラグ") = True, "*", ""))
			End If

			'　個付けマーク
			Call Me.subDataItemSet(c_list_col.kozuke, pro_intRowCnt, If(prm_dtRow.Item("個付フラグ") = True, "●", ""))

			' The per-person amount in its own unit is printed only when a unit is set. The gram
			' amount below is printed for every food and is the value the nutrient calculation
			' uses.
			If prm_dtRow.Item("一人分量単位") > 0 Then
				' 個付 foods take their own per-person fields, both here and for the gram value
				' below.
				If prm_dtRow.Item("個付フラグ") = False Then
					hitoriBunG = prm_dtRow.Item("一人分量")
				Else
					hitoriBunG = prm_dtRow.Item("個付一人分量")
				End If

				If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
					' When leftover rates are applied, the amount is passed through fncGetZanshoku
					' with the row's 残食率 before it is printed.
					hitoriBunG = pro_clsPrintFunc.fncGetZanshoku(hitoriBunG, CDec(prm_dtRow.Item("残食率")))
				End If

				'　一人分量
				subDataItemSet(c_list_col.hitori, pro_intRowCnt, hitoriBunG)

				'　一人分量の単位
				subDataItemSet(c_list_col.hitori + 1, pro_intRowCnt, prm_dtRow.Item("一人分量単位名").ToString)
			End If

			' This gram value, adjusted the same way, is what the nutrients below are computed
			' from, so the printed grams and nutrients agree.
			If prm_dtRow.Item("個付フラグ") = False Then
				hitoriBunG = prm_dtRow.Item("一人分量g")
			Else
				hitoriBunG = prm_dtRow.Item("個付一人分量g")
			End If

			If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
				hitoriBunG = pro_clsPrintFunc.fncGetZanshoku(hitoriBunG, CDec(prm_dtRow.Item("残食率")))
			End If

			'　g
			subDataItemSet(c_list_col.hitorig, pro_intRowCnt, hitoriBunG)

			'　栄養価
			If pro_srtEiyoInfo IsNot Nothing Then
				eiyo = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, prm_dtRow.Item("食品群"), prm_dtRow.Item("食品コード"), prm_dtRow.Item("食品枝番").ToString, hitoriBunG, prm_dtRow.Item("熱損耗フラグ"), pro_sys_inf.netu)
				For intCnt As Integer = 0 To pro_intEiyoMax - 1
					Call subDataItemSet(c_list_col.eiyo_start + (intCnt * c_list_col.eiyo_interval), pro_intRowCnt, eiyo(intCnt))
				Next
			End If

			' Only non-個付 foods show a use quantity and unit. 個付 foods print dashes and get their
			' amount from fncGetKozukeKin further down.
			If prm_dtRow.Item("個付フラグ") = False Then
				ryoSu = Double.Parse(prm_dtRow.Item("使用量"))
				'　使用量
				subDataItemSet(c_list_col.siyou, pro_intRowCnt, ryoSu)

				If prm_dtRow.Item("使用量単位") > 0 Then
					subDataItemSet(c_list_col.siyou + 2, pro_intRowCnt, prm_dtRow.Item("使用量単位名").ToString)
				End If
			Else
				subDataItemSet(c_list_col.siyou, pro_intRowCnt, "--------")
			End If

			'　業者名称
			subDataItemSet(c_list_col.gyousha, pro_intRowCnt, prm_dtRow.Item("業者略称").ToString)

			ryoSu_tmp = 0D
			tax_tmp = 0D
			tanka_tmp = 0D

			If prm_dtRow.Item("個付フラグ") = False Then
				If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
					' For actual menus the price is restated per use unit when the delivery unit
					' differs. For example, 単価 1000, 実績使用量換算 1 and 納品量換算 10 give 1000 * 1 / 10 =
					' 100.00 after rounding to 2 decimals. A zero 納品量換算 or a delivery unit of 0 or
					' less gives 0 instead of dividing.
					If prm_dtRow.Item("納品量単位") = prm_dtRow.Item("使用量単位") Then
						'　同じ換算なら実績単価
						tanka_tmp = prm_dtRow.Item("単価")
					ElseIf prm_dtRow.Item("納品量単位") > 0 Then
						'　発注単位から使用量単位に計算し直した単価を表示
						If prm_dtRow.Item("納品量換算") <> 0 Then
							tanka_tmp = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CType((prm_dtRow.Item("単価") * (prm_dtRow.Item("実績使用量換算"))) / prm_dtRow.Item("納品量換算"), Decimal), 2)
						Else
							tanka_tmp = 0D
						End If
					Else
						tanka_tmp = 0D
					End If
				Else
					'　予定なので今表示されているスロットの単価
					tanka_tmp = prm_dtRow.Item("単価")
				End If

				'　単価
				subDataItemSet(c_list_col.tanka, pro_intRowCnt, Double.Parse(CStr(tanka_tmp)))

				'　金額
				ryoSu_tmp = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CType(ryoSu * tanka_tmp, Decimal), 2)

				'　内消費税
				If prm_dtRow.Item("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
					' The amount above is quantity times unit price rounded to 2 decimals, for
					' example 2.5 * 100.00 = 250.00. Tax is computed on that rounded amount,
					' truncated to 2 decimals at the row's rate class, and only for soto_tax
					' items; other items add 0.
					tax_tmp = pro_clsPrintFunc.fncGetTax(CDbl(ryoSu_tmp), clsEnum.e_hasu_mode.kirisute, 2, CType(Integer.Parse(prm_dtRow.Item("消費税率区分")), clsEnum.e_tax_rate_kbn))
				End If
			Else
				'　個付
				'　単価
				subDataItemSet(c_list_col.tanka, pro_intRowCnt, CType(prm_dtRow.Item("個付単価"), Double))

				' For 個付 foods the amount comes from fncGetKozukeKin for this row's 連番, with
				' tax_tmp passed along; the price shown is 個付単価.
				ryoSu_tmp = pro_clsPrintFunc.fncGetKozukeKin(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, prm_dtRow.Item("献立日"), CType(prm_dtRow.Item("連番"), Integer), pri_srtCdtn.intKonKind, tax_tmp)
			End If

			'　金額
			subDataItemSet(c_list_col.kingaku, pro_intRowCnt, CDbl(ryoSu_tmp))
			' These totals feed the per-grade figures and the footer when the date's page is
			' closed.
			pri_srtTotalKin.decKingaku += ryoSu_tmp
			' 消費税率区分 selects the slot and must be between 0 and 2, the range that ReDim gave
			' decTax.
			pri_srtTotalKin.decTax(CInt(prm_dtRow.Item("消費税率区分"))) += tax_tmp

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>栄養価を取得する</summary>
	''' <param name="prm_strEiyoInfo">栄養価情報</param>
	''' <param name="prm_strDate">処理する献立日</param>
	''' <param name="prm_blnNetu">熱源表示</param>
	''' <param name="prm_intRyoNo">料理番号 default:-1</param>
	''' <param name="prm_hitoriBunG">一人分量 default:0</param>
	''' <param name="prm_kokurui">穀類の栄養価を取得するか default:False</param>
	''' <returns>栄養価(可変配列)</returns>
	''' <remarks></remarks>
	Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, ByVal prm_strDate As String, ByVal prm_blnNetu As Boolean, Optional ByVal prm_intRyoNo As Integer = -1, Optional ByRef prm_hitoriBunG As Double = 0, Optional ByRef prm_kokurui As Boolean = False) As Double()
		' subSetFooter calls this with the default dish number -1, and subSetRyoriINfo calls it
		' with a real dish number. prm_hitoriBunG is handed only to fncGetKonEiyoka, so the
		' kokurui path leaves it unchanged.
		Dim retEiyo() As Double
		Try
			'　栄養価を取得
			If prm_kokurui = False Then
				retEiyo = pro_clsCom.fncGetKonEiyoka(prm_strEiyoInfo, pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_strDate, prm_intRyoNo, prm_blnNetu, prm_hitoriBunG, pri_srtCdtn.intKonKind, pri_srtCdtn.intZanshoku)
			Else
				' Either result is then passed through fncEiyoDecKetaFormat, so the values match
				' the decimal places shown on the sheet.
				retEiyo = pro_clsCom.fncGetKokuruiEiyoka(prm_strEiyoInfo, pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_strDate, prm_intRyoNo, prm_blnNetu, pri_srtCdtn.intKonKind, pri_srtCdtn.intZanshoku)
			End If

			'　帳票上の小数桁に変換
			Return pro_clsPrintFunc.fncEiyoDecKetaFormat(retEiyo, prm_strEiyoInfo)
		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Function

	''' <summary>総額栄養価関連を設定</summary>
	''' <param name="prm_MeisaiCnt">スレッドの明細数</param>
	''' <param name="prm_strDate">処理する献立日</param>
	''' <remarks></remarks>
	Private Sub subSetFooter(ByVal prm_MeisaiCnt As Long, ByVal prm_strDate As String)
		Dim arrSisituG() As Double
		Dim arrKijun() As Double
		Dim arrKokuruiEiyo() As Double
		Dim Total_hinoku As Double

		Dim arrEiyo() As Double
		Dim arrNetuEiyo() As Double

		Dim intCOl As Integer

		Dim dblHitoriBunG As Double
		Dim dblTanpakuN As Double

		Dim shohiziFusyugoKisokoumoku As String
		Dim strTaxNm As String

		Try

			intCOl = 0
			Total_hinoku = 0

			' {0} is filled with a tax rate padded to 3 characters, so a rate printed as 10 gives
			' 消費税( 10%)合計.
			shohiziFusyugoKisokoumoku = "消費税({0}%)合計"

			'　行の設定
			If prm_MeisaiCnt > c_list.row_max Then
				' intCOl is the footer's base row. A page with more than 55 detail rows has its
				' footer pushed down by the excess, for example 60 rows put it at 67 + 5 = 72,
				' matching the rows subPageFormat inserted.
				intCOl = CInt(c_list.row_start_footer + (prm_MeisaiCnt - c_list.row_max))
			Else
				intCOl = c_list.row_start_footer
			End If


			' With heat marks off, the footer heading cell in column 1 is blanked.
			If pro_sys_inf.netu = False Then
				subDataItemSet(c_list_col.f_header, intCOl, "")
			End If

			'　基準栄養素の取得
			arrKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, , dblTanpakuN)

			' Day totals without heat loss go on footer row +1. The heat-adjusted day totals go on
			' the base row, but only for nutrients with a netu_no above 0 and only when heat marks
			' are on.
			arrEiyo = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, False, , dblHitoriBunG)

			arrNetuEiyo = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, pro_sys_inf.netu)

			'　基本栄養素セット
			subDataItemSet(c_list_col.hitorig, intCOl + 1, dblHitoriBunG)
			' Footer row +2 holds the school's standard values from fncGetKijun along with
			' dblTanpakuN.
			subDataItemSet(c_list_col.hitorig, intCOl + 2, dblTanpakuN)

			'　栄養価セット
			For intCnt As Integer = 0 To pro_intEiyoMax - 1
				subDataItemSet(c_list_col.eiyo_start + (intCnt * c_list_col.eiyo_interval), intCOl + 1, arrEiyo(intCnt))
				subDataItemSet(c_list_col.eiyo_start + (intCnt * c_list_col.eiyo_interval), intCOl + 2, arrKijun(intCnt))

				'　熱
				If pro_sys_inf.netu = True Then
					If pro_srtEiyoInfo(intCnt).netu_no > 0 Then
						subDataItemSet(c_list_col.eiyo_start + (intCnt * c_list_col.eiyo_interval), intCOl, arrNetuEiyo(intCnt))
					End If
				End If

			Next

			'　総額セット
			subDataItemSet(c_list_col.goukei, intCOl, CDbl(pri_srtTotalKin.decKingaku))

			'　消費税項目
			strTaxNm = String.Format(shohiziFusyugoKisokoumoku, pro_sys_inf.tax_rate(1).ToString.PadLeft(3))

			'　消費税
			subDataItemSet(c_list_col.siyou, intCOl + 1, strTaxNm)

			' When the two tax rates differ, each class gets its own label and amount on rows +1
			' and +2. Otherwise both classes are summed on row +1 under the rate-1 label. Row +3
			' always shows the food total plus both taxes.
			If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) = False Then
				'　旧消費税があった場合

				'　内消費税
				subDataItemSet(c_list_col.goukei, intCOl + 1, CDbl(pri_srtTotalKin.decTax(1)))

				'　消費税項目
				strTaxNm = String.Format(shohiziFusyugoKisokoumoku, pro_sys_inf.tax_rate(2).ToString.PadLeft(3))

				'　消費税
				subDataItemSet(c_list_col.siyou, intCOl + 2, strTaxNm)

				'　内消費税
				subDataItemSet(c_list_col.goukei, intCOl + 2, CDbl(pri_srtTotalKin.decTax(2)))

			Else
				'　内消費税
				subDataItemSet(c_list_col.goukei, intCOl + 1, CDbl(pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2)))

			End If

			'　総額
			subDataItemSet(c_list_col.goukei, intCOl + 3, CDbl(pri_srtTotalKin.decKingaku + pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2)))

			' Ratio inputs come from the entries of pri_srtHirituInfo, indexed in the order of
			' pri_intHirituNoList; the second call asks for the kokurui values. Each ratio below
			' compares one value with entry 0 through fncGetCalRatio, and the kind passed selects
			' the calculation.
			arrSisituG = fncGetEiyo(pri_srtHirituInfo, prm_strDate, False, , , False)
			arrKokuruiEiyo = fncGetEiyo(pri_srtHirituInfo, prm_strDate, False, , , True)

			'　穀類
			Total_hinoku = pro_clsPrintFunc.fncGetCalRatio(arrKokuruiEiyo(0), arrSisituG(0), clsEnum.e_cal_ratio_kbn.kokurui)
			subDataItemSet(c_list_col.kokurui, intCOl + 3, Total_hinoku)

			'　たんぱく質
			Total_hinoku = pro_clsPrintFunc.fncGetCalRatio(arrSisituG(1), arrSisituG(0), clsEnum.e_cal_ratio_kbn.tanpaku)
			subDataItemSet(c_list_col.tanpaku, intCOl + 3, Total_hinoku)

			'　脂質
			Total_hinoku = pro_clsPrintFunc.fncGetCalRatio(arrSisituG(3), arrSisituG(0), clsEnum.e_cal_ratio_kbn.sisitu)
			subDataItemSet(c_list_col.sisitu, intCOl + 3, Total_hinoku)


			'　動物性たんぱく質
			If arrSisituG(2) <> 0 And arrSisituG(1) <> 0 Then
				' Gives 0 when either value is 0. Otherwise it is entry 2 over entry 1 as a
				' percentage rounded to 1 decimal, for example 12 / 30 * 100 = 40.0.
				Total_hinoku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CType(arrSisituG(2) / arrSisituG(1) * 100, Decimal), 1)
			Else
				Total_hinoku = 0
			End If

			subDataItemSet(c_list_col.dtanpaku, intCOl + 3, Total_hinoku)

			' The allergy comment goes on footer row +4.
			subDataItemSet(c_list_col.alrComment, intCOl + 4, pro_conAlrComment)

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>食種計算</summary>
	''' <param name="prm_Date">セットする献立日</param>
	''' <param name="prm_TotalKin">セットする食材費</param>
	''' <remarks></remarks>
	Private Sub subSetShokusu(ByRef prm_Date As String, ByRef prm_TotalKin As Decimal)
		' Entries with gakunen_no 0 are printed as the overall figures and used as divisors, while
		' indexes 1 to 13 hold the grades; a gakunen_no outside 0 to 13 throws.
		Dim arrShokusu(0 To 13) As srtShokusu
		Dim taiRitu As Decimal
		Dim TaiKin As Decimal
		Dim arrShs() As clsShard.srtShs

		Dim shId As Integer
		Dim kmk_id As Integer
		Dim intCnt As Integer

		Dim shokusu_kin As Decimal

		Try


			taiRitu = 0
			TaiKin = 0

			'　食種情報を取得
			arrShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_Date, pri_srtCdtn.intKonKind)

			' Entries for the same grade are summed for actual and converted people. A later
			' entry's kan_ritu replaces the earlier one, and a blank name keeps the name already
			' stored.
			For intCnt = 0 To arrShs.Length - 1
				shId = arrShs(intCnt).gakunen_no

				If arrShs(intCnt).gakunen_name <> "" Then
					arrShokusu(shId).strGakunen_nm = arrShs(intCnt).gakunen_name
				End If

				arrShokusu(shId).intJitu_nin += arrShs(intCnt).jitu_nin
				arrShokusu(shId).dblKan_nin += arrShs(intCnt).kan_nin
				arrShokusu(shId).decKan_ritu = arrShs(intCnt).kan_ritu
			Next

			' Each per-head figure stays 0 when its divisor is 0. For example, 30000 over 100
			' converted people gives 300.00, and over 120 actual people gives 250.00.
			If arrShokusu(0).dblKan_nin > 0 Then
				taiRitu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalKin / arrShokusu(0).dblKan_nin, 2)
			End If

			If arrShokusu(0).intJitu_nin > 0 Then
				TaiKin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalKin / arrShokusu(0).intJitu_nin, 2)
			End If

			'　食種セット
			kmk_id = 0
			intCnt = 0
			For shId = 1 To arrShokusu.Length - 1
				' Only grades with a name are printed, packed left to right, so unnamed grades
				' leave no gap in the columns.
				If arrShokusu(shId).strGakunen_nm <> "" Then
					'　行先の設定
					intCnt = c_list_col.nen_start + (kmk_id * c_list_col.nen_interval)

					'　食種名称
					subDataItemSet(intCnt, 5, arrShokusu(shId).strGakunen_nm)

					'　実人数
					subDataItemSet(intCnt, 6, arrShokusu(shId).intJitu_nin)

					'　金額
					shokusu_kin = 0
					' A grade's amount is total / converted people of index 0 * its kan_ritu, for
					' example 30000 / 100 * 0.8 = 240.00. A grade with no actual people prints 0.
					If arrShokusu(shId).intJitu_nin > 0 AndAlso arrShokusu(0).dblKan_nin > 0 Then
						shokusu_kin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalKin / arrShokusu(0).dblKan_nin * arrShokusu(shId).decKan_ritu, 2)
					End If

					subDataItemSet(intCnt, 7, CDbl(shokusu_kin))

					kmk_id += 1
				End If

			Next

			'　食材計　食種 実人数/金額
			subDataItemSet(c_list_col.goukei, 6, arrShokusu(0).intJitu_nin)

			' Overall actual people and the total per actual person go under goukei; converted
			' people and the total per converted person go under kanzan, on rows 6 and 7.
			subDataItemSet(c_list_col.goukei, 7, CDbl(TaiKin))

			'　食材計　食種 換算人数/単価
			subDataItemSet(c_list_col.kanzan, 6, arrShokusu(0).dblKan_nin)

			subDataItemSet(c_list_col.kanzan, 7, CDbl(taiRitu))

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>栄養価率情報を取得する</summary>
	''' <remarks></remarks>
	Private Sub subGetHirituInfo()
		Dim intCnt As Integer
		Dim intMst_Hiritu As Integer
		Dim tmpEiyoInfo As clsShard.srtEiyoka

		Dim strWhere As String
		Dim strItemNoWhere As String
		Dim dt As DataTable

		Dim intIdxNo As Integer
		Try
			' The array size follows the number list, and an entry whose number has no master row
			' stays empty.
			ReDim pri_srtHirituInfo(pri_intHirituCnt - 1)
			pri_HirituList.Clear()


			strItemNoWhere = ""
			intCnt = 0
			' Builds the comma list 1,3,4,7 for the IN clause and copies the numbers into
			' pri_HirituList in the same order.
			For Each intMst_Hiritu In pri_intHirituNoList
				If intCnt <> 0 Then
					strItemNoWhere &= ","
				End If

				strItemNoWhere &= intMst_Hiritu
				pri_HirituList.Add(intMst_Hiritu)
				intCnt += 1
			Next

			strWhere = ""
			strWhere = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine
			strWhere = String.Format(strWhere, strItemNoWhere)

			dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, , strWhere)

			Try
				' When no master row matches, a message is shown and PrintException stops the
				' initialization.
				If dt.Rows.Count = 0 Then
					clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Hand, System.Windows.Forms.MessageBoxDefaultButton.Button1, "栄養価")
					Throw New PrintException
				End If

				For intCnt = 0 To dt.Rows.Count - 1

					tmpEiyoInfo = Nothing

					tmpEiyoInfo.no = CType(dt.Rows(intCnt).Item("栄養価番号"), Integer)
					' Spaces are removed from the name before it is stored.
					tmpEiyoInfo.name = dt.Rows(intCnt).Item("名称").ToString.Replace(" ", "")
					tmpEiyoInfo.tani = dt.Rows(intCnt).Item("表示単位").ToString
					tmpEiyoInfo.deci_keta = CType(dt.Rows(intCnt).Item("小数桁"), Integer)
					tmpEiyoInfo.netu_no = CType(dt.Rows(intCnt).Item("熱損耗番号"), Integer)
					tmpEiyoInfo.netu_ritu = CType(dt.Rows(intCnt).Item("熱損耗率"), Decimal)

					' IndexOf maps the row's number back to its list position, so the array order
					' does not depend on the order in which the query returns rows.
					intIdxNo = pri_HirituList.IndexOf(tmpEiyoInfo.no)
					pri_srtHirituInfo(intIdxNo) = tmpEiyoInfo
				Next

			Finally
				' The table is disposed whether or not its rows were read successfully.
				If dt IsNot Nothing Then
					dt.Dispose()
				End If
			End Try

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub
#End Region

End Class
