' Helper routines for a partial class. One builds per-row UPDATE statements that store each
' actual-menu food row's net per-person amount. Others read food, facility, time-slot, version and
' user data through clsDbMain against the sqlcpt database kind, supply code and label lists for
' selections, and handle small file, age and DataTable tasks. The ratio routines chain:
' fncGetHiritu turns counts into tab-separated four-decimal ratios, and fncGetHirituSuryoString
' splits such a string and hands it to fncGetHirituSuryo, which shares a total out by those
' ratios. Both ratio routines push the rounding remainder onto one item so the parts add back to
' the whole. Database routines wrap other errors in clsShard.ThrowException, or add their own
' class and method to one already thrown through subAddKeiro.
Imports FarPoint.Win.Spread.CellType

Partial Public Class clsCommon
	
	''' <summary>
	''' 実績用 純使用量の計算を行い、SQLを返す
	''' </summary>
	''' <param name="prm_db_kind">DB種類</param>
	''' <param name="prm_strSql">SQL文</param>
	''' <param name="prm_intSqlIdx">SQL文のインデックス</param>
	''' <param name="prm_sisetu_no">施設番号</param>
	''' <param name="prm_time_kbn">時間区分</param>
	''' <param name="prm_ssyu_kbn">献立種別区分</param>
	''' <param name="prm_eda_no">枝番</param>
	''' <param name="prm_date">献立日</param>
	''' <remarks></remarks>
	Public Sub subGetJskHbngUpdSql(ByVal prm_db_kind As clsEnum.e_db_kind, ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer _
			 , ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer _
			 , ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no As Integer, ByVal prm_date As String)

		' The method builds a SELECT that yields 連番 with 純一人分量 and 純一人分量g for each non-individual
		' row, runs it, and appends one UPDATE per returned row to prm_strSql. prm_intSqlIdx must
		' point at the last filled slot, because it is increased before each write; the caller
		' runs the collected statements later.
		Try
			Dim shs() As clsShard.srtShs = Nothing
			Dim kodks() As clsShard.srtShsKoduke = Nothing

			Dim clsclsCommon As New clsCommon
			' Only shs(0) is read afterwards: jitu_nin decides which SELECT is built, and kan_nin
			' and jitu_nin become the divisors in the amount formulas.
			Call clsclsCommon.subGetShsKbn(prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date, shs, kodks, clsEnum.e_kon_kind.jisseki)
			Dim cDB As New clsDbMain
			Dim sbSql As New System.Text.StringBuilder

			Dim strSelWhere As String = ""
			Dim strUpdFld As String = ""
			Dim strSelFrom As String = ""
			Dim strSelFromTail As String = ""
			Dim strUpdWhere As String = ""

			'--------------------------------------------------
			'SELECT   FROM    WHERE の取得
			'--------------------------------------------------

			'SELECT   
			strSelWhere = "WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' "

			'UPDATE   FIELD
			strUpdFld = "UPDATE T_献立実績食品 SET 一人分量1={0}, 一人分量g1={1} "

			' The same formatted WHERE is used by both the SELECT and every UPDATE, so both touch
			' the same rows. Single quotes in the date are doubled to keep it inside its literal.
			strSelWhere = String.Format(strSelWhere, prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, Replace(prm_date, "'", "''"))

			'--------------------------------------------------
			'SQL作成
			'--------------------------------------------------
			If shs(0).jitu_nin > 0 Then
				'大人数設定がある場合
				strSelFrom &= "SELECT * "
				' The ungrammed net amount is 0 when the food has no master row (the LEFT JOIN
				' found nothing) or when the per-person unit is 0; otherwise it is the 一人分量 worked
				' out in the inner query.
				strSelFrom &= ", CASE WHEN 食品マスタ存在フラグ=0 THEN 0 ELSE (CASE WHEN 一人分量単位=0 THEN 0 ELSE 一人分量 END) END [純一人分量] " & Environment.NewLine	'一人分量単位換算があればそこから
				strSelFrom &= ", CASE WHEN 食品マスタ存在フラグ=0 THEN 0 " & Environment.NewLine
				' In gram units the net amount divides by kan_nin, not jitu_nin, and takes out
				' waste: 3000 / 50 × (100 − 10) / 100 = 54. A kan_nin of 0 gives 0.
				strSelFrom &= "      ELSE (CASE WHEN 一人分量単位=0 AND {1}=0 THEN 0 WHEN 一人分量単位=0 THEN ROUND(使用量g/ {1} * ((100-廃棄率) / 100),2) " & Environment.NewLine	'使用量単位の場合（廃棄率を使用）
				' For other per-person units the gram amount is the per-person amount times its
				' conversion, rounded to 2 places, e.g. 1.5 × 40 = 60.
				strSelFrom &= "  	   ELSE ROUND(一人分量 * 一人分量単位換算,2) END) END [純一人分量g] " & Environment.NewLine						'一人分量単位の場合はそのまま
				strSelFrom &= "FROM ( " & Environment.NewLine
				strSelFrom &= "	SELECT 連番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 廃棄率, 旧使用量1, 一人分量単位換算, 使用量単位換算 " & Environment.NewLine
				strSelFrom &= "	, 旧使用量1 * 使用量単位換算 [使用量g] " & Environment.NewLine
				' Usage is turned into grams, divided by the per-person conversion and rounded,
				' then divided by jitu_nin and rounded again. For example, 10 × 300 = 3000 g, / 60
				' = 50, / 40 people = 1.25.
				strSelFrom &= "	, ROUND(ROUND(旧使用量1 * 使用量単位換算 / 一人分量単位換算,2) / {2}, 2)  [一人分量] " & Environment.NewLine
				strSelFrom &= "  , 食品マスタ存在フラグ" & Environment.NewLine
				strSelFrom &= "	FROM ( " & Environment.NewLine
				strSelFrom &= "		SELECT KS.連番, KS.個付番号 , KS.個付フラグ, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
				' A waste rate of 100 is read as 0, so the (100 − 廃棄率) factor in the gram formula
				' cannot zero the amount.
				strSelFrom &= "		, CASE WHEN SH.廃棄率 =100 THEN 0 ELSE SH.廃棄率 END [廃棄率] " & Environment.NewLine
				strSelFrom &= "		, KS.一人分量単位, KS.使用量単位, KS.一人分量1, KS.一人分量g1, KS.一人分量2, KS.一人分量g2 " & Environment.NewLine
				strSelFrom &= "		, 使用量1 [旧使用量1], 使用量2 [旧使用量2] " & Environment.NewLine
				' Per-person units outside 1–4 use a conversion of 1, while usage units outside
				' 1–4 use 0. In that second case 使用量g and the derived 一人分量 both come out as 0.
				strSelFrom &= "		, CASE 一人分量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 ELSE 1 END [一人分量単位換算] " & Environment.NewLine
				strSelFrom &= "		, CASE 使用量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 ELSE 0 END [使用量単位換算] " & Environment.NewLine
				strSelFrom &= "      , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE 1 END [食品マスタ存在フラグ]" & Environment.NewLine
				strSelFrom &= "		FROM T_献立実績食品 KS " & Environment.NewLine
				strSelFrom &= "		LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番 " & Environment.NewLine
				' The WHERE is inserted with unqualified column names, and rows with 個付フラグ other
				' than 0 are left out, so they receive no UPDATE.
				strSelFrom &= "      {0} AND 個付フラグ=0 " & Environment.NewLine	'個付配下は計算対象とならない
				strSelFrom &= "  ) A " & Environment.NewLine
				strSelFrom &= ") B " & Environment.NewLine
				' The placeholders take {0} = the WHERE, {1} = kan_nin and {2} = jitu_nin. The {2}
				' divisor is nonzero here because this branch runs only when jitu_nin > 0.
				strSelFrom = String.Format(strSelFrom, strSelWhere, shs(0).kan_nin, shs(0).jitu_nin)
			Else
				' With no positive jitu_nin the rows are still selected, so every non-individual
				' row gets an UPDATE that sets both amounts to 0.
				strSelFrom &= "SELECT 連番, 0 [純一人分量], 0 [純一人分量g] "	'大人数設定に関する項目は０を返す
				strSelFrom &= "FROM T_献立実績食品 KS " & Environment.NewLine
				strSelFrom &= "{0} AND 個付フラグ=0 "		'個付配下は計算対象とならない
				strSelFrom = String.Format(strSelFrom, strSelWhere)
			End If

			' {0} stays open here and is filled with each row's 連番 when its statement is written.
			strUpdWhere = strSelWhere & " AND 連番={0} "

			' Statements are produced only for the sqlcpt kind; for any other kind, prm_strSql and
			' prm_intSqlIdx come back as they went in.
			If prm_db_kind = clsEnum.e_db_kind.sqlcpt Then
				'SQLCE用
				Using dt As DataTable = cDB.fncGetQueryData(strSelFrom, "", clsEnum.e_db_kind.sqlcpt)

					'純使用量更新SQLの作成
					Dim dr As DataRow
					For i As Integer = 0 To dt.Rows.Count - 1
						dr = dt.Rows(i)
						sbSql.Length = 0
						sbSql.Clear()

						'更新SQL作成
						prm_intSqlIdx += 1
						' The array grows by one slot per row. Starting from an index of −1, three
						' rows fill slots 0, 1 and 2 and leave the index at 2.
						ReDim Preserve prm_strSql(prm_intSqlIdx)

						sbSql.Append(String.Format(strUpdFld, dr("純一人分量"), dr("純一人分量g")))
						sbSql.Append(String.Format(strUpdWhere, dr("連番")))
						prm_strSql(prm_intSqlIdx) = sbSql.ToString()

						dr = Nothing
					Next i
				End Using
			Else
				'SQLSERVER用
			End If
		Catch ex As clsShard.ThrowException
			' An exception already in the project's own type gets this class and method added to
			' its path, then is rethrown unchanged with Throw.
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
										   System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw

		Catch ex As Exception
			' Any other exception is wrapped with its message, the original as inner exception,
			' and this class and method name.
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
									   System.Reflection.MethodBase.GetCurrentMethod().Name, "")

		End Try
	End Sub

	''' <summary>食品情報取得</summary>
	''' <param name="prm_gun"></param>
	''' <param name="prm_code"></param>
	''' <param name="prm_eda"></param>
	''' <remarks></remarks>
	Public Function fncGetShnInfo(ByVal prm_gun As Integer, ByVal prm_code As Integer, ByVal prm_eda As String, Optional ByVal prm_eiyoka_select As String = "") As DataTable
		Dim dt As DataTable = Nothing
		Dim clsDB As New clsDbMain
		Dim strSql As String = ""

		' {3} is inserted as raw SQL after the flag column, so any caller text must begin with a
		' comma. The default empty string leaves only the flag and SH.*.
		strSql = "SELECT SS.成分表フラグ "
		strSql &= "    {3} "
		strSql &= "    ,SH.* "
		strSql &= "FROM M_食品 SH LEFT JOIN M_食品成分 SS "
		strSql &= "ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番=SH.食品成分枝番 " & Environment.NewLine
		' The food branch number is compared as a quoted string, with its single quotes doubled in
		' the call below, while group and code are inserted as numbers.
		strSql &= "WHERE SH.食品群={0} AND 食品コード={1} AND 食品枝番='{2}'"
		Try
			Using dsTmp As DataTable = clsDB.fncGetQueryData(String.Format(strSql, prm_gun, prm_code, Replace(prm_eda, "'", "''"), prm_eiyoka_select), "", clsEnum.e_db_kind.sqlcpt)
				dt = dsTmp
			End Using

		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
										   System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw

		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
									   System.Reflection.MethodBase.GetCurrentMethod().Name, "")

		End Try

		Return dt
	End Function

	''' <summary>発注グループに属する最初の施設番号を返す</summary>
	''' <param name="prm_hattyu_grp">発注グループ</param>
	''' <remarks></remarks>
	Public Function fncGetFirstSisetuNo(ByVal prm_hattyu_grp As Integer) As Integer
		Dim intSisetuNo As Integer = 0
		Dim cDB As New clsDbMain
		' The whole facility set of the group is reduced to its lowest facility number.
		Dim strSQL As String = "SELECT MIN(施設番号) [施設番号] FROM M_施設 WHERE 発注グループ番号=" & prm_hattyu_grp.ToString

		Using dt As DataTable = cDB.fncGetQueryData(strSQL, "", clsEnum.e_db_kind.sqlcpt)
			' MIN with no GROUP BY always returns one row, but it is NULL when the group has no
			' facility. 0 is then returned.
			If Not IsDBNull(dt.Rows(0)("施設番号")) Then intSisetuNo = CInt(dt.Rows(0)("施設番号"))
		End Using

		Return intSisetuNo

	End Function

	''' <summary>
	''' 施設に設定されている時間区分名称を返す
	''' </summary>
	''' <param name="prm_sisetu">施設番号</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function fncGetSisetuTimeDisp(ByVal prm_sisetu As Integer) As String()
		Dim cDB As New clsDbMain
		Dim strTimeKbn() As String = Nothing
		Dim intKnsKbn As Integer = -1
		Dim intTimeKbn As Integer = -1

		' Only the facility's rows with 表示=1 are read. When none match, the loop never runs and
		' Nothing is returned rather than an empty array.
		Using dt As DataTable = cDB.fncGetTblData(clsEnum.e_data_kind.m_sisetu_time, "", String.Format("施設番号={0} AND 表示=1", prm_sisetu), "", "", "", clsEnum.e_db_kind.sqlcpt)
			For intWk As Integer = 0 To dt.Rows.Count - 1
				' The array grows by one slot per row, so its length always equals the number of
				' rows read.
				ReDim Preserve strTimeKbn(intWk)
				Dim dr As DataRow = dt.Rows(intWk)
				strTimeKbn(intWk) = CStr(dr("時間区分"))
				dr = Nothing
			Next
		End Using

		Return strTimeKbn
	End Function

	''' <summary>書き込み属性を可にする</summary>
	''' <param name="prm_file_path"></param>
	''' <remarks></remarks>
	Public Sub subSetFileAttribute(ByVal prm_file_path As String)
		If System.IO.File.GetAttributes(prm_file_path) And System.IO.FileAttributes.ReadOnly <> 0 Then
			Dim fa As System.IO.FileAttributes = System.IO.File.GetAttributes(prm_file_path)
			'読み取り専用属性を外す
			fa = fa And Not System.IO.FileAttributes.ReadOnly
			System.IO.File.SetAttributes(prm_file_path, fa)
		End If

	End Sub

	''' <summary>コードと文字列の取得</summary>
	''' <param name="prm_item_data_kbn">取得するデータ区分</param>
	''' <param name="prm_item_data">コード</param>
	''' <param name="prm_item_string">データ格納文字列</param>
	''' <remarks></remarks>
	Public Sub subGetItemData(ByVal prm_item_data_kbn As clsEnum.e_item_data_kbn, ByRef prm_item_data() As String, ByRef prm_item_string() As String)
		Dim strItemData() As String = Nothing
		Dim strItemString() As String = Nothing

		' Both output arrays are parallel: the code and the label at the same index belong
		' together. A kind not listed below leaves both as Nothing.
		Select Case prm_item_data_kbn
			Case clsEnum.e_item_data_kbn.ageing_kbn
				'エージング
				strItemData = {CInt(clsEnum.e_ageing_kbn.sonota).ToString, CInt(clsEnum.e_ageing_kbn.akarui).ToString _
								, CInt(clsEnum.e_ageing_kbn.akai_niku).ToString, CInt(clsEnum.e_ageing_kbn.akai_nyuu).ToString _
								, CInt(clsEnum.e_ageing_kbn.kiiro_aburasyokuryou).ToString, CInt(clsEnum.e_ageing_kbn.midoriiro_tyoyousai).ToString _
								, CInt(clsEnum.e_ageing_kbn.midoriiro_hidoki).ToString}
				strItemString = {"その他", "(赤)魚・肉・卵・大豆", "(赤)乳製品・小魚" _
								, "(黄)穀類・いも・砂糖", "(黄)油脂・種実類" _
								, "(緑)緑黄色野菜", "(緑)淡色野菜・果実"}

			' Both kinds share one code list and one label list.
			Case clsEnum.e_item_data_kbn.hejun_ptn, clsEnum.e_item_data_kbn.tounyou
				'献立行数・糖尿区分
				strItemData = {CInt(clsEnum.e_hejun_ptn.nasi).ToString, CInt(clsEnum.e_hejun_ptn.hyou1).ToString, CInt(clsEnum.e_hejun_ptn.hyou2).ToString _
								, CInt(clsEnum.e_hejun_ptn.hyou3).ToString, CInt(clsEnum.e_hejun_ptn.hyou4).ToString, CInt(clsEnum.e_hejun_ptn.hyou5).ToString _
								, CInt(clsEnum.e_hejun_ptn.hyou6).ToString, CInt(clsEnum.e_hejun_ptn.fuhyou1).ToString, CInt(clsEnum.e_hejun_ptn.fuhyou2).ToString _
								, CInt(clsEnum.e_hejun_ptn.fuhyou3).ToString}
				strItemString = {"無し", "表1", "表2", "表3" _
								, "表4", "表5", "表6" _
								, "付表1", "付表2", "付表3"}

			Case clsEnum.e_item_data_kbn.betubetu_hyou, clsEnum.e_item_data_kbn.jinzou
				'別表・腎臓区分
				strItemData = {CInt(clsEnum.e_hejun_ptn.nasi).ToString, CInt(clsEnum.e_hejun_ptn.hyou1).ToString, CInt(clsEnum.e_hejun_ptn.hyou2).ToString _
								, CInt(clsEnum.e_hejun_ptn.hyou3).ToString, CInt(clsEnum.e_hejun_ptn.hyou4).ToString, CInt(clsEnum.e_hejun_ptn.hyou5).ToString _
								, CInt(clsEnum.e_hejun_ptn.hyou6).ToString, CInt(clsEnum.e_hejun_ptn.besshu_hyou1).ToString, CInt(clsEnum.e_hejun_ptn.besshu_hyou2).ToString _
								, CInt(clsEnum.e_hejun_ptn.besshu_hyou3).ToString, CInt(clsEnum.e_hejun_ptn.besshu_hyou4).ToString, CInt(clsEnum.e_hejun_ptn.besshu_hyou5).ToString _
								, CInt(clsEnum.e_hejun_ptn.tokusyu).ToString}
				strItemString = {"無し", "表1", "表2", "表3" _
								, "表4", "表5", "表6" _
								, "別表1", "別表2" _
								, "別表3", "別表4", "別表5", "特殊"}
			Case clsEnum.e_item_data_kbn.bussi_kbn
				'物資区分
				strItemData = {0, 1, 2}
				strItemString = {"一般物資", "一括物資", "発注なし"}
			Case clsEnum.e_item_data_kbn.sire_zeikbn
				'仕入税区分
				strItemData = {0, 1, 2}
				strItemString = {"外税", "内税", "非課税"}
			Case clsEnum.e_item_data_kbn.syousuu_coe_kbn
				'小数係数区分
				strItemData = {0, 1, 2}
				strItemString = {"小数第１位", "小数第２位", "小数第３位"}
			Case clsEnum.e_item_data_kbn.hasu_syori
				'端数処理区分
				strItemData = {0, 1, 2, 3}
				' Codes pair with labels by position, so 1 means 処理無し and 3 means 四捨五入.
				strItemString = {"切り上げ", "処理無し", "切り捨て", "四捨五入"}
			Case clsEnum.e_item_data_kbn.sire_day
				'仕入日区分
				strItemData = {0, 1, 2, 3, 4, 5, 6, 7, -1}
				strItemString = {"当日", "１日前", "２日前", "３日前", "４日前", "５日前", "６日前", "７日前", "その他"}
			Case clsEnum.e_item_data_kbn.emergency_day
				'緊急時発注()
				strItemData = {0, -1}
				strItemString = {"設定なし", "設定あり"}
			Case clsEnum.e_item_data_kbn.kakou_reuse_h
				'加工品移行処理区分
				strItemData = {0, 1, 2}
				strItemString = {"再利用しない", "再利用する", "調理形態毎の食数を設定"}
			Case clsEnum.e_item_data_kbn.ryo_shokusuu_copy
				'料理食数複写（並びは e_ryo_shokusyu_copy_sel_kind）
				strItemData = {0, 1, 2}
				strItemString = {"すべて", "料理単位", "食種単位"}

		End Select

		prm_item_data = strItemData
		prm_item_string = strItemString

	End Sub
	''' <summary>
	''' 個付を除く比率を求める
	''' </summary>
	''' <param name="prm_nothing_set_idx">比率未設定項目のインデックス</param>
	''' <param name="prm_dec">入力項目データ（個付を除く）</param>
	''' <returns>０以外の３項目</returns>
	Public Function fncGetHiritu(ByVal prm_nothing_set_idx As Integer, ByVal ParamArray prm_dec As Decimal()) As String
		'prm_dec(0) =幼児,    prm_dec(1) = 中高生, prm_dec(2) = 年配の３項目
		'prm_dec(3) = 2000Kcal,prm_dec(4) = 前期,  prm_dec(5) = 小学生の３項目
		'中高生がない場合
		'・中高生の比率は０が設定される

		Dim strRtn As String = ""

		Dim decTotal As Decimal = 0
		Dim decNothingVal As Decimal = 0
		Dim decNewTtl As Decimal = 0

		'３項目の比率を算出する
		Dim decRtn(prm_dec.Length - 1) As Decimal

		'入力項目から合計を求める
		For i As Integer = 0 To prm_dec.Length - 1
			decTotal += prm_dec(i)
			decRtn(i) = 0
		Next

		If decTotal > 0 Then
			'表示データがある場合

			'0を除く比率を求める
			For i As Integer = 0 To prm_dec.Length - 1
				' Only positive inputs get a ratio, each rounded to 4 decimals by fncHasuShori;
				' zero or negative inputs stay 0.
				If prm_dec(i) > 0 Then
					decRtn(i) = prm_dec(i) / decTotal
					decRtn(i) = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decRtn(i), 4)
					decNewTtl += decRtn(i)
				End If
			Next i
		Else
			'表示データがない場合
			decRtn(prm_nothing_set_idx) = 1
			' With nothing to share, the item at prm_nothing_set_idx takes the whole ratio of 1.
			decNewTtl = 1
		End If

		' The rounding gap goes to the first positive item. For inputs 1, 1 and 1, each ratio is
		' 0.3333 and the sum is 0.9999, so the first becomes 0.3334 and the total is 1.
		decNothingVal = 1 - decNewTtl

		'前段で０以外の項目に設定したため
		If decNothingVal <> 0 Then
			For i As Integer = 0 To prm_dec.Length - 1
				If decRtn(i) > 0 Then
					decRtn(i) += decNothingVal
					Exit For
				Else
					'最終項目まで設定データがない場合
					If i = prm_dec.Length - 1 Then
						decRtn(prm_nothing_set_idx) += decNothingVal

					End If
				End If

			Next

		End If

		'横に出力する時に数値の集合体がコンマ区切りにならないよう、タブ区切りで出力する
		For i As Integer = 0 To prm_dec.Length - 1
			' Values are joined by tabs, which is the form fncGetHirituSuryoString splits apart
			' again.
			strRtn &= If(i = 0, "", vbTab) & decRtn(i).ToString
		Next
		Return strRtn
	End Function

	''' <summary>
	''' 数量から比率を算出する
	''' </summary>
	''' <param name="prm_ttl">売数</param>
	''' <param name="prm_ritu">算出用比率</param>
	''' <param name="prm_money">TRUE=金額</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function fncGetHirituSuryo(ByVal prm_ttl As Decimal, ByVal prm_ritu() As String, Optional ByVal prm_money As Boolean = False) As Decimal()

		'prm_ritu(0) =乳児,    prm_ritu(1) = 幼児, prm_ritu(2) = 小学生の３項目
		'prm_ritu(3) = 中学生,prm_ritu(4) = 高校生,     prm_ritu(5) = 一般の３項目

		Dim strRtn As String = ""

		Dim decTotal As Decimal = 0
		Dim decNothingVal As Decimal = 0

		'３項目の比率を算出する
		Dim decSuryo() As Decimal = Array.ConvertAll(prm_ritu, AddressOf Decimal.Parse)
		Dim decRtn(decSuryo.Length - 1) As Decimal

		'入力項目から比率を求める
		For i As Integer = 0 To decSuryo.Length - 1
			If decSuryo(i) > 0 Then
				If prm_money Then
					'四捨五入だと丸め込みにより差額が発生する為切り捨て
					decRtn(i) = fncHasuShori(clsEnum.e_hasu_mode.kirisute, decSuryo(i) * prm_ttl, 0)
				Else
					' Quantities are rounded half-up to 2 decimals, while amounts of money are
					' truncated to whole units above.
					decRtn(i) = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decSuryo(i) * prm_ttl, 2)
				End If
				' Once the running total exceeds prm_ttl, the loop stops and later items stay 0;
				' the overshoot then comes back as a negative remainder.
				If (decTotal + decRtn(i)) > prm_ttl Then
					decTotal += decRtn(i)
					Exit For
				End If
				decTotal += decRtn(i)
			End If
		Next i

		'中高生がない場合
		'・中高生の比率は０が設定される

		decNothingVal = prm_ttl - decTotal
		If decNothingVal <> 0 Then
			'前段で０以外の項目に設定したため
			For i As Integer = 0 To decSuryo.Length - 1
				If prm_ritu(i) > 0 Then
					'増量した項目に反映
					decRtn(i) += decNothingVal
					Exit For
				Else
					'最終項目まで設定データがない場合
					If i = decSuryo.Length - 1 Then
						decRtn(0) += decNothingVal
					End If
				End If

			Next

		End If

		Return decRtn
	End Function

	''' <summary>
	''' 数量から比率を算出する Stringバージョン
	''' </summary>
	''' <param name="prm_ttl">売数</param>
	''' <param name="prm_ritu">算出用比率</param>
	''' <param name="prm_money">TRUE=金額</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function fncGetHirituSuryoString(ByVal prm_ttl As Decimal, ByVal prm_ritu As String, Optional ByVal prm_money As Boolean = False) As String()

		'prm_ritu(0) =乳児,    prm_ritu(1) = 幼児, prm_ritu(2) = 小学生の３項目
		'prm_ritu(3) = 中学生,prm_ritu(4) = 高校生,     prm_ritu(5) = 一般の３項目

		Dim strRtn As String = prm_ritu
		' The input is the tab-joined ratio text produced by fncGetHiritu.
		Dim strSplit() As String = strRtn.Split(vbTab)

		' fncGetHirituSuryo does all the arithmetic; this method only converts the result back to
		' text.
		Dim decRtn() As Decimal = fncGetHirituSuryo(prm_ttl, strSplit, prm_money)

		Dim strSuryo() As String = Nothing
		ReDim strSuryo(decRtn.Length - 1)

		For i As Integer = 0 To decRtn.Length - 1
			strSuryo(i) = decRtn(i).ToString
		Next

		Return strSuryo
	End Function

	''' <summary>
	''' 誕生日からその日現在の年齢を取得
	''' </summary>
	''' <param name="birthDate">誕生日</param>
	''' <param name="today"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function fncGetAge(ByVal birthDate As Date, ByVal today As Date) As Integer
		' The year difference is lowered by one when the birthday's month and day have not yet
		' been reached. For example, with birth month 5 day 10 and today's month 5 day 9, 20 years
		' apart, the age is 19.
		Dim Age As Integer = today.Year - birthDate.Year
		'今年まだ誕生日を迎えていないときは、１ひく
		If (today.Month < birthDate.Month OrElse _
			(today.Month = birthDate.Month AndAlso today.Day < birthDate.Day)) Then
			Age -= 1
		End If
		Return Age
	End Function

	''' <summary>
	''' コンボセレクト用データテーブルに設定する
	''' </summary>
	''' <param name="prm_dt"></param>
	''' <param name="prm_value"></param>
	''' <param name="prm_text"></param>
	''' <remarks></remarks>
	Public Sub subSetCmbDt(ByRef prm_dt As DataTable, ByVal prm_value As Integer, ByVal prm_text As String)
		'コンボセレクト用データテーブルに設定する
		If IsNothing(prm_dt) Then
			' The table is created only on the first call, so passing the same variable again
			' keeps adding ID/名称 rows for a combo box.
			prm_dt = New DataTable
			prm_dt.Columns.Add("ID", GetType(Integer))
			prm_dt.Columns.Add("名称", GetType(String))
		End If
		prm_dt.Rows.Add(New Object() {prm_value, prm_text})

	End Sub

	''' <summary>
	''' データテーブルの複製を取得する
	''' </summary>
	''' <param name="prm_dt">対象データ</param>
	''' <returns>複製データ</returns>
	''' <remarks></remarks>
	Public Function fncGetDtClone(ByVal prm_dt As DataTable) As DataTable

		' Clone copies only the schema. Select with no arguments returns the current rows, so
		' deleted rows are not copied, and ImportRow carries each row's values and state.
		Dim dt As DataTable = prm_dt.Clone

		For Each r As DataRow In prm_dt.Select
			dt.ImportRow(r)
		Next

		Return dt
	End Function

	''' <summary>
	''' データベースに存在するバージョンを取得する
	''' </summary>
	''' <param name="prm_intTblId">対象のテーブルID</param>
	''' <param name="prm_con_str">接続文字列（省略可）</param>
	''' <remarks></remarks>
	Public Function fncGetNowVersion(ByVal prm_intTblId As Integer, ByVal prm_con_str As String) As String
		Dim strRtn As String = ""
		Try

			Dim strSql As String = ""

			strSql = "SELECT VM.* FROM " & Environment.NewLine
			strSql &= "    (SELECT * FROM M_バージョン WHERE テーブル番号 = {0}) VM " & Environment.NewLine
			strSql &= "WHERE " & Environment.NewLine
			' Each part is cast to text and padded to two digits by prefixing "00" and taking two
			' characters. Version 3, minor 12, revision 5 becomes "031205", so the equal-width
			' strings compare in version order under MAX.
			strSql &= "        (SUBSTRING('00' + CAST(VM.Version AS nvarchar(2)), LEN(VM.Version) + 1, 2) " & Environment.NewLine
			strSql &= "       + SUBSTRING('00' + CAST(VM.Minor AS nvarchar(2)), LEN(VM.Minor) + 1, 2) " & Environment.NewLine
			strSql &= "       + SUBSTRING('00' + CAST(VM.Revision AS nvarchar(2)), LEN(VM.Revision) + 1, 2))" & Environment.NewLine
			strSql &= "  IN " & Environment.NewLine
			strSql &= "    (SELECT MAX((SUBSTRING('00' + CAST(Version AS nvarchar(2)), LEN(Version) + 1, 2) " & Environment.NewLine
			strSql &= "               + SUBSTRING('00' + CAST(Minor AS nvarchar(2)), LEN(Minor) + 1, 2)  " & Environment.NewLine
			strSql &= "               + SUBSTRING('00' + CAST(Revision AS nvarchar(2)), LEN(Revision) + 1, 2))) " & Environment.NewLine
			strSql &= "     FROM M_バージョン WHERE テーブル番号 = {0})" & Environment.NewLine
			strSql = String.Format(strSql, prm_intTblId)

			Dim cDB As New clsDbMain

			Using dt As DataTable = cDB.fncGetQueryData(strSql, prm_con_str, clsEnum.e_db_kind.sqlcpt)

				' With no version rows for the table the result is an empty string. Otherwise the
				' first matching row is formatted without padding, e.g. "3.12.5".
				If dt.Rows.Count > 0 Then
					Dim dr As DataRow = dt.Rows(0)

					strRtn = String.Format("{0}.{1}.{2}", dr("Version"), dr("Minor"), dr("Revision"))

					dr = Nothing
				End If
			End Using
		Catch ex As clsShard.ThrowException
			ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
										   System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw

		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
									   System.Reflection.MethodBase.GetCurrentMethod().Name, "")

		End Try

		Return strRtn

	End Function

	''' <summary>
	''' 複数ユーザー存在チェック
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function fncUserChk() As Boolean
		Dim blnRtn As Boolean = False
		Dim cDB As New clsDbMain

		' The result is True when any user other than the local user name exists. Quotes in that
		' name are doubled so it stays inside the literal.
		Dim strSQL As String = String.Format("SELECT * FROM M_ユーザー WHERE ユーザー名<>'{0}'", Replace(clsShard.pub_LocalUserName, "'", "''"))

		Using dt As DataTable = cDB.fncGetQueryData(strSQL, "", clsEnum.e_db_kind.sqlcpt)
			If dt.Rows.Count > 0 Then blnRtn = True
		End Using

		Return blnRtn
	End Function


End Class
