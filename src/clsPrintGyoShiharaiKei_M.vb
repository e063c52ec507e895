' Builds a sheet with one row per 業者 code in a chosen range, holding the summed 金額合計 and tax of
' the matching food rows for one school, one eda number and a date range, followed by a totals
' row. subSetCondition fills pro_srtCdtn, which the WHERE builder, the header and the amount code
' all read, so it must run before the base-class hooks fetch data. fncOvrGetDataTable picks the
' jisseki query or the other one and applies the filters. subOvrDataSet walks the rows and folds
' consecutive rows with the same code into one srtPrintInfo kept in pro_ListPrintInfo.
' subPageFormat then adds sheet rows if needed, and subOutputData writes the entries and the
' totals. Every method adds its class and method name to a clsShard.ThrowException and rethrows
' it, and wraps any other exception in a new one.
Option Strict On
Option Explicit On

Imports System.Reflection.MethodBase


Public Class clsPrintGyoShiharaiKei_M
	Inherits clsBasePrint

	''' <summary>
	''' Number of srtPrintInfo entries collected in subOvrDataSet; subPageFormat compares it with
	''' pro_intRowMax to decide how many rows to insert.
	''' </summary>
	Protected pro_intOutputCnt As Integer
	''' <summary>
	''' Body rows the template holds before extra rows must be inserted; the constructor sets it to
	''' c_list.row_max (39).
	''' </summary>
	Protected pro_intRowMax As Integer

	''' <summary>
	''' Passed as the grouping argument to fncGetTblData; it stays empty unless a subclass assigns
	''' it.
	''' </summary>
	Protected pro_strEdaGrouping As String = ""
	Protected pro_srtCdtn As srtCdtn
	''' <summary>
	''' Holds boxed srtPrintInfo values in the order the codes were met, which is the order
	''' subOutputData prints them.
	''' </summary>
	Protected pro_ListPrintInfo As ArrayList = New ArrayList
	''' <summary>
	''' Maps each 業者 code to its index in pro_ListPrintInfo. Hashtable.Add throws on a repeated key,
	''' so a code that reappears after a different code fails the whole run. The query rows must
	''' therefore arrive grouped by code.
	''' </summary>
	Private pri_ListGyoCd As Hashtable = New Hashtable

	''' <summary>
	''' Selection read by the query and the header: srtDate holds the start and end strings, and
	''' strDate holds the first six characters of the start used in the heading.
	''' </summary>
	Protected Structure srtCdtn
		Dim srtSchool As CdtnSub_No
		Dim intEdaNo() As Integer
		Dim srtEda As CdtnSub_No
		Dim strDate As String
		Dim srtDate_YM As CdtnSub_RangeDt
		Dim srtDate As CdtnSub_RangeDt
		Dim intGyoCdS As Integer
		Dim intGyoCdE As Integer
		Dim intKonKind As clsEnum.e_kon_kind
		''' <summary>
		''' When False, subCalcKingaku takes amount and tax straight from the row; subSetCondition
		''' always sets it to False.
		''' </summary>
		Dim blnMarume As Boolean
	End Structure

	''' <summary>
	''' Totals for one 業者 code; decKingaku and decTax are raw sums that are rounded only when
	''' printed.
	''' </summary>
	Protected Structure srtPrintInfo
		Dim intGyoCd As Integer
		Dim strGyoNm As String
		Dim strTel As String
		Dim strFax As String
		Dim decKingaku As Decimal
		Dim decTax As Decimal

		Dim decKingaku_M() As Decimal
		Dim decTax_M() As Decimal
	End Structure

	Private Enum c_list
		'Row項目
		row_start_header = 1
		''' <summary>
		''' First body row; fncOvrInitBefore passes it to subSetRowStart, and subPageFormat inserts
		''' rows relative to it.
		''' </summary>
		row_start_item = 6
		row_max = 39
	End Enum

	Private Enum c_list_col
		'Column項目
		gyo_cd = 1
		gyo_nm = 2
		kingaku = 4
		tax = 6
		kingaku_sum = 7
        tel = 8
        fax = 10
    End Enum

	'コンストラクタ
	Public Sub New(ByVal prm_form As frmBasePrintOrg)
		MyBase.New(prm_form)
		pro_intRowMax = c_list.row_max
	End Sub

	''' <summary>
	''' prm_strDateS needs at least six characters, because its first six become the heading; a
	''' shorter string makes Substring throw ArgumentOutOfRangeException.
	''' </summary>
	Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
	 ByVal prm_strSchoolNm As String, _
	 ByVal prm_intEdaNo As Integer, _
	 ByVal prm_strEdaNm As String, _
	 ByVal prm_strDateS As String, _
	 ByVal prm_strDateE As String, _
	 ByVal prm_intGyoCdS As Integer, _
	 ByVal prm_intGyoCdE As Integer, _
	 ByVal prm_intKonKind As clsEnum.e_kon_kind)
		pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
		pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm
		' Wrapped in a one-element array, the form passed to pro_clsPrintFunc.fncGetSqlWhere.
		pro_srtCdtn.intEdaNo = New Integer() {prm_intEdaNo}
		pro_srtCdtn.srtEda.intNo = prm_intEdaNo
		pro_srtCdtn.srtEda.strNm = prm_strEdaNm
		pro_srtCdtn.srtDate.strS = prm_strDateS
		pro_srtCdtn.srtDate.strE = prm_strDateE
		pro_srtCdtn.intGyoCdS = prm_intGyoCdS
		pro_srtCdtn.intGyoCdE = prm_intGyoCdE
		pro_srtCdtn.intKonKind = prm_intKonKind
		pro_srtCdtn.blnMarume = False
		'見出しの年月は開始日の年月
		pro_srtCdtn.strDate = prm_strDateS.Substring(0, 6)
	End Sub

	''' <summary>
	''' Month overload: appending "01" to prm_strDate gives the first day, and fncGetMonthLastDay
	''' gives the last day as yyyyMMdd, so the range covers the whole month.
	''' </summary>
	Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
	ByVal prm_strSchoolNm As String, _
	ByVal prm_intEdaNo As Integer, _
	ByVal prm_strEdaNm As String, _
	ByVal prm_strDate As String, _
	ByVal prm_intGyoCdS As Integer, _
	ByVal prm_intGyoCdE As Integer, _
	ByVal prm_intKonKind As clsEnum.e_kon_kind)
		Dim c_strS As String = prm_strDate & "01"
		Dim strE As String
		strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

		subSetCondition(prm_intSchoolNo, _
			prm_strSchoolNm, _
			prm_intEdaNo, _
			prm_strEdaNm, _
			c_strS, _
			strE, _
			prm_intGyoCdS, _
			prm_intGyoCdE, _
			prm_intKonKind)
	End Sub

	Protected Overrides Function fncOvrInitBefore() As Boolean
		Try
			Call subSetRowStart(c_list.row_start_item)
			'Bodyの開始位置

			Return True
		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Function

	Protected Overrides Function fncOvrGetDataTable() As DataTable
		Try
			Dim e_kind As clsEnum.e_data_kind
			Dim strWhere As String

			strWhere = fncGetSqlWhere()

			' jisseki selects data kind p_Print21_jsk and filters on 納品業者コード; any other kind uses
			' p_Print21_yti and 発注業者コード, the same choice fncGetGyoCd makes.
			If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
				e_kind = clsEnum.e_data_kind.p_Print21_jsk

				' BETWEEN is inclusive at both ends, so the bounds 100 and 199 keep codes 100
				' through 199.
				strWhere = strWhere & "AND T_献立実績食品.納品業者コード BETWEEN " & pro_srtCdtn.intGyoCdS & " AND " & pro_srtCdtn.intGyoCdE & Environment.NewLine

			Else
				e_kind = clsEnum.e_data_kind.p_Print21_yti

				strWhere = strWhere & "AND T_献立予定食品.発注業者コード BETWEEN " & pro_srtCdtn.intGyoCdS & " AND " & pro_srtCdtn.intGyoCdE & Environment.NewLine
			End If

			Return pro_clsDb.fncGetTblData(e_kind, pro_sys_inf.tax, strWhere, "", pro_strEdaGrouping, "")

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Function

	Protected Function fncGetSqlWhere() As String
		Try
			Dim strWhere As String = ""

			If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
				strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品", _
												pro_srtCdtn.srtSchool.intNo, _
												pro_srtCdtn.intEdaNo, _
												pro_srtCdtn.srtDate.strS, _
												pro_srtCdtn.srtDate.strE)

				' Keeps rows with 個付フラグ 0, and rows with flag 1 only when 個付番号 is non-zero. Each
				' appended clause ends with a line break so the next AND stays separated from it.
				strWhere = strWhere & "AND (T_献立実績食品.個付フラグ = 0 OR (T_献立実績食品.個付フラグ = 1 AND T_献立実績食品.個付番号 <> 0))" & Environment.NewLine

				' Drops rows whose 納品量 is zero or less; the other branch does the same with 発注量.
				strWhere = strWhere & "AND T_献立実績食品.納品量 > 0 " & Environment.NewLine
			Else
				strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
												pro_srtCdtn.srtSchool.intNo, _
												pro_srtCdtn.intEdaNo, _
												pro_srtCdtn.srtDate.strS, _
												pro_srtCdtn.srtDate.strE)
				strWhere = strWhere & "AND (T_献立予定食品.個付フラグ = 0 OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & Environment.NewLine

				strWhere = strWhere & "AND T_献立予定食品.発注量 > 0 " & Environment.NewLine
			End If

			Return strWhere

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Function

	Protected Overrides Sub subOvrHeadItemSet()
		Try
			Dim intIdx As Integer = 1

			' The title goes in column 5 of row 1; the rest of the heading goes on row 3.
			Call subHeadItemSetTitle(5, intIdx, "")

			intIdx = 3

			Dim strYMD As String

			' The heading shows only the month of the start date, even when the range given to the
			' first overload spans more than one month.
			strYMD = pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True)
			subHeadItemSetItem(1, intIdx, strYMD, False)
			subHeadItemSetItem(3, intIdx, pro_srtCdtn.srtEda.strNm, False)
			subHeadItemSetItem(10, intIdx, pro_srtCdtn.srtSchool.strNm, False)
			subHeadItemSetPrintDate(12, intIdx)
			subHeadItemSetPage(13, intIdx)

			Call subHeadItemSetOuin(10, 1, 14, 0)

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
		Try
			Dim intCnt As Integer
			' -1 means no group is open yet, so the first row starts a group without appending
			' anything.
			Dim intLstGyoCd As Integer = -1
			Dim intIdx As Integer = 0
			Dim curKingaku, curTax, curKazeiKin As Decimal
			Dim srtPrintInfo As srtPrintInfo = Nothing
			Dim dr As DataRow
			Dim intGyoCd As Integer

			For intCnt = 0 To prm_dt.Rows.Count - 1
				dr = prm_dt.Rows(intCnt)
				intGyoCd = fncGetGyoCd(dr)

				' A change of code closes the previous group, appending it with index intIdx. A
				' new srtPrintInfo is then started from the current row's name, tel and fax.
				If Integer.Equals(intLstGyoCd, intGyoCd) = False Then
					If Integer.Equals(intLstGyoCd, -1) = False Then
						'「前の行数」と「業者コード」が異なり「前の行数」が-1でないとき

						Call subAddPrintInfo(intIdx, srtPrintInfo)
						intIdx += 1
					End If

					srtPrintInfo = fncCreatePrintInfo(dr)

				End If

				' Each row's amount and tax are added into the open group; for example, rows of
				' 1000/80 and 500/40 with the same code leave 1500 and 120.
				Call subCalcKingaku(dr, curKingaku, curTax, curKazeiKin)
				Call subSummary(dr, srtPrintInfo, curKingaku, curTax)

				intLstGyoCd = intGyoCd
				' When fncPrgrsBarCountUp returns False, the method leaves at once and skips
				' paging and output.
				If fncPrgrsBarCountUp() = False Then Exit Sub
			Next

			' The loop only appends a group when the code changes, so the last group is appended
			' here.
			Call subAddPrintInfo(intIdx, srtPrintInfo)
			intIdx += 1

			pro_intOutputCnt = intIdx

			Call subPageFormat()

			Call subOutputData()

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	''' <summary>
	''' Reads 業者名, 電話番号 and FAX番号 as strings; the amounts start at zero and are filled by
	''' subSummary.
	''' </summary>
	Protected Overridable Function fncCreatePrintInfo(ByVal prm_dtRow As DataRow) As srtPrintInfo
		Try
			Dim srtPrintInfo As New srtPrintInfo

			srtPrintInfo.intGyoCd = fncGetGyoCd(prm_dtRow)
			srtPrintInfo.strGyoNm = prm_dtRow("業者名").ToString
            srtPrintInfo.strTel = prm_dtRow("電話番号").ToString
            srtPrintInfo.strFax = prm_dtRow("FAX番号").ToString

            Return srtPrintInfo

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Function

	'業者コード（実績は納品業者、予定は発注業者）
	Protected Function fncGetGyoCd(ByVal prm_dtRow As DataRow) As Integer
		' Reads the same column that fncOvrGetDataTable filtered on.
		Return Integer.Parse(CStr(prm_dtRow(If(pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, "納品業者コード", "発注業者コード"))))
	End Function

	Private Sub subAddPrintInfo(ByVal prm_intIdx As Integer, _
	   ByRef prm_srtPrintInfo As srtPrintInfo)
		Try
			' ArrayList.Add boxes a copy of the structure, so later changes to the caller's
			' variable do not reach the stored entry.
			pro_ListPrintInfo.Add(prm_srtPrintInfo)
			pri_ListGyoCd.Add(prm_srtPrintInfo.intGyoCd, prm_intIdx)
		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	''' <summary>
	''' ByRef is needed because srtPrintInfo is a structure; with ByVal the additions would land on
	''' a copy, and the group totals would stay zero.
	''' </summary>
	Protected Overridable Sub subSummary(ByVal prm_dtRow As DataRow, _
	   ByRef prm_srtPrintInfo As srtPrintInfo, _
	   ByVal prm_decKingaku As Decimal, _
	   ByVal prm_decTax As Decimal)
		Try
			prm_srtPrintInfo.decKingaku = prm_srtPrintInfo.decKingaku + prm_decKingaku
			prm_srtPrintInfo.decTax = prm_srtPrintInfo.decTax + prm_decTax

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	Protected Sub subCalcKingaku(ByVal prm_dtRow As DataRow, _
	  ByRef prm_decKingaku As Decimal, _
	  ByRef prm_decTax As Decimal, _
	  ByRef prm_decKazeiKin As Decimal)
		Try
			' The amount is read from 金額合計 only when blnMarume is False; otherwise the ByRef value
			' passed in is kept.
			If pro_srtCdtn.blnMarume = False Then prm_decKingaku = Decimal.Parse(CStr(prm_dtRow("金額合計")))
			' Tax is reset on each call, so rows whose 課税区分 is not 0 add no tax.
			prm_decTax = 0

			If Integer.Parse(CStr(prm_dtRow("課税区分"))) = 0 Then
				If pro_srtCdtn.blnMarume = False Then
					prm_decTax = Decimal.Parse(CStr(prm_dtRow("消費税合計")))
					prm_decKazeiKin = Decimal.Parse(CStr(prm_dtRow("金額合計")))
				Else
					' Multiplies the amount by the pro_sys_inf.tax_rate entry picked by 消費税率区分,
					' divides by 100, and passes the result to fncHasuShori in kirisute mode with
					' 2; an amount of 1250 with a rate of 8 gives 100 before that call.
					prm_decTax = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, prm_decKingaku * pro_sys_inf.tax_rate(Integer.Parse(CStr(prm_dtRow("消費税率区分")))) / 100, 2)
					prm_decKazeiKin = prm_decKingaku
				End If
			End If

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	Protected Sub subPageFormat()
		Try
			' For example, 42 entries with a maximum of 39 run the loop for 40 to 42, making 3
			' calls to subRowInsertCopied with fncGetRowStart + 1 and + 2.
			If pro_intOutputCnt > pro_intRowMax Then
				Dim intIdx As Integer

				For intIdx = pro_intRowMax + 1 To pro_intOutputCnt
					Call subRowInsertCopied(1 + fncGetRowStart, 2 + fncGetRowStart)

				Next
			End If

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

	''' <summary>
	''' Writes from pro_intRowCnt, which the base class owns, moving down one row per entry; the
	''' totals row lands just below the last entry.
	''' </summary>
	Protected Overridable Sub subOutputData()
		Try
			Dim decKingaku_sum As Decimal = 0
			Dim decTax_sum As Decimal = 0
			Dim decKingaku_round As Decimal
			Dim decTax_round As Decimal
			Dim intColIdx As Integer
			Dim r_srtPrintInfo As srtPrintInfo

			For Each r_srtPrintInfo In pro_ListPrintInfo

				Call subDataItemSet(c_list_col.gyo_cd, pro_intRowCnt, r_srtPrintInfo.intGyoCd)
				Call subDataItemSet(c_list_col.gyo_nm, pro_intRowCnt, r_srtPrintInfo.strGyoNm, False)

				' The amount and the tax are rounded per entry in different fncHasuShori modes,
				' and the kingaku_sum column shows the sum of the two rounded values.
				decKingaku_round = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, r_srtPrintInfo.decKingaku, 0)
				Call subDataItemSet(c_list_col.kingaku, pro_intRowCnt, CDbl(decKingaku_round))
				' The totals add the rounded per-entry values, so the totals row matches the sum
				' of the printed figures rather than a rounding of the raw sums.
				decKingaku_sum = decKingaku_sum + decKingaku_round

				decTax_round = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, r_srtPrintInfo.decTax, 0)
				Call subDataItemSet(c_list_col.tax, pro_intRowCnt, CDbl(decTax_round))
				decTax_sum = decTax_sum + decTax_round

				Call subDataItemSet(c_list_col.kingaku_sum, pro_intRowCnt, CDbl(decKingaku_round + decTax_round))
                Call subDataItemSet(c_list_col.tel, pro_intRowCnt, r_srtPrintInfo.strTel, False)
                Call subDataItemSet(c_list_col.fax, pro_intRowCnt, r_srtPrintInfo.strFax, False)

                pro_intRowCnt += 1
			Next

			intColIdx = c_list_col.gyo_nm
			' The label is centred in the gyo_nm column of the totals row; tel and fax stay blank
			' on that row.
			Call subCellAlignHzn(intColIdx, pro_intRowCnt, intColIdx, pro_intRowCnt, clsEnum.e_alm_hzn.center)
			Call subDataItemSet(intColIdx, pro_intRowCnt, "合　　　計", False)
			Call subDataItemSet(c_list_col.kingaku, pro_intRowCnt, CDbl(decKingaku_sum))
			Call subDataItemSet(c_list_col.tax, pro_intRowCnt, CDbl(decTax_sum))
			Call subDataItemSet(c_list_col.kingaku_sum, pro_intRowCnt, CDbl(decKingaku_sum + decTax_sum))

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")
		End Try
	End Sub

End Class
