' Deletes planned menus for one facility, meal time, diet type and menu branch over a chosen date
' range, together with their matching result rows. Execution runs subOverExecMain, then
' subOverExecBeforeChk, then subOverExec. subOverExec first finds the days that have data. It then
' asks for confirmation, either once for the whole range or once per day through a separate
' confirmation form. For each accepted day it recalculates order quantities before running seven
' DELETE statements. The date-picker handlers pass facility, branch and date to and from the
' shared key pro_srtPrmkey. subOverExec uses that same key to carry each day's filter.
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic.FileIO
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class frmBaseDkDelKon
	Inherits ComCalLib.frmBaseDkOrg
#Region "変数定義"

	''' <summary>
	''' Copied into pro_strGmnNm by the constructor; every message box on this screen uses that
	''' value as its title.
	''' </summary>
	Private pri_strGmnNm As String = "献立削除" '画面名称

	'排他制御中メッセージ表示
	Protected Const pro_conProgBarMsg As String = "データを削除中です"

#End Region
#Region "部品ｲﾍﾞﾝﾄ定義(Frmベースで使用しない場合は消して良し)"
#End Region

#Region "プロパティー"
#End Region

#Region "コンストラクタ"
	'/*********************************************************************************/
	'/*　関数名：       frmBaseDkDelKon													                     */
	'/*　機能：         コンストラクタ														                     */
	'/*　戻り値：       						                                                    */
	'/*　備考：                                                                       */
	'/*********************************************************************************/
	Public Sub New()

		' The screen name is assigned only after InitializeComponent, so the base form's setup
		' runs first and the name is in place before any handler can show a message.
		MyBase.New()

		'---------------------------------------------------------------------
		'InitializeComponentの前に記述
		'---------------------------------------------------------------------

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加します。
		pro_strGmnNm = pri_strGmnNm

		'---------------------------------------------------------------------
		'InitializeComponentの後に記述する
		'---------------------------------------------------------------------

	End Sub

#End Region

	''' <summary>
	''' Fills the key that the date control uses for its button, from the current facility and
	''' branch selections and the from or to date (as yyyyMMdd), with the menu kind fixed to
	''' planned. Arguments passed as Nothing are left for subSetKey to handle.
	''' </summary>
	Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick
		Try

			Dim strDate As String

			' fromTo decides which end of the range is sent, so the from button and the to button
			' each pass their own date.
			If fromTo = clsEnum.e_from_to.date_from Then
				strDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
			Else
				strDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
			End If

			With prmkey
				.subSetKey(Nothing, _
										CType(uscSisetuCmb.Prp_SelectedValue, String), _
										strDate, _
										Nothing, _
										Nothing, _
										CType(uscEdaCmb.Prp_SelectedValue, String), _
										Nothing, _
										clsEnum.e_kon_kind.yotei, _
										Nothing, _
										Nothing, _
										Nothing, _
										False, _
										Nothing, _
										Nothing)
			End With

		Catch Exp As clsShard.ThrowException
			' A ThrowException already holds the class and method where it started, so those are
			' shown. Any other exception is wrapped and reported as coming from this handler, with
			' "なし" as the note.
			Exp.subErrMsgDisp(Exp.strClassName, Exp.strMethodName, pro_strGmnNm, Exp.Message, MessageBoxIcon.Error, Exp.strBiko)
		Catch ex As Exception
			Dim Exp As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
			Exp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
		Finally
			' Runs even after an error, so the cursor is never left in a busy state.
			Me.Cursor = Cursors.Default
		End Try
	End Sub

	''' <summary>
	''' Applies a selection returned by the date control to this screen. The returned values are
	''' read by position: 0 for facility, 3 for branch and 4 for the date.
	''' </summary>
	Private Sub uscDateFromTo_EvtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected
		Try
			uscSisetuCmb.Prp_SelectedValue = CType(prmkey.select_inf(0), Integer)
			uscEdaCmb.Prp_SelectedValue = CType(prmkey.select_inf(3), Integer)

			' The date is passed through fncSetYmdSlash so that CType can parse it as a Date.
			Dim strYmd As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)

			' Only the end of the range that raised the event changes; the other date keeps its
			' value.
			If fromTo = clsEnum.e_from_to.date_from Then
				uscDate.Prp_FromDate = CType(strYmd, Date)
			Else
				uscDate.Prp_ToDate = CType(strYmd, Date)
			End If

		Catch Exp As clsShard.ThrowException
			Exp.subErrMsgDisp(Exp.strClassName, Exp.strMethodName, pro_strGmnNm, Exp.Message, MessageBoxIcon.Error, Exp.strBiko)
		Catch ex As Exception
			Dim Exp As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
			Exp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
		Finally
			Me.Cursor = Cursors.Default
		End Try
	End Sub

#Region "オーバーライドイベント"

	''/*******************************************************************************/
	''/*　Sub名：       subOvrInitBefore												                            */
	''/*　機能：       初期化処理の前に行う処理 									              				    */
	''/*　戻り値：     											                                              */
	''/*　備考：												                                                      */
	''/*******************************************************************************/
	Protected Overrides Sub subOvrInitBefore()
		Try
			' The base initialisation runs first; the delete icon and the control setup below
			' depend on it.
			MyBase.subOvrInitBefore()

			'---------------------------------------------------------------------
			' 実行ボタン画像設定
			'---------------------------------------------------------------------
			pro_clsCom.subSetIconBtn(CType(btnExec, Button), My.Resources.del, 3)

			' All three controls are set up with the same pro_srtPrmkey, which the handlers above
			' and subOverExec also read and write.
			Me.uscSisetuCmb.subSetInit(Me.pro_srtPrmkey, "", "", "", "")
			Me.uscEdaCmb.subSetInit(Me.pro_srtPrmkey, "", "", "", "")
			Me.uscDate.subSetInit(Me.pro_srtPrmkey, "")

		Catch Exp As clsShard.ThrowException
			Exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		End Try
	End Sub

	''/*******************************************************************************/
	''/*　Sub名：      subOverExecMain											                            */
	''/*　機能：      実行処理   									              				    */
	''/*　戻り値：     											                                              */
	''/*　備考：												                                                      */
	''/*******************************************************************************/
	Protected Overrides Sub subOverExecMain()
		Try

			' When the check returns False, subOverExec is not run, and the Finally block still
			' clears the key.
			If subOverExecBeforeChk() = False Then
				Exit Sub
			End If
			subOverExec()

		Catch Exp As clsShard.ThrowException
			Exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		Finally
			' Clears the per-day filter that subOverExec stored in the shared key, so it cannot
			' affect the next action on this screen.
			Me.pro_srtPrmkey.subSetPrmKey(Nothing)
		End Try
	End Sub

	''/*******************************************************************************/
	''/*　Sub名：      subOverExecBeforeChk										                            */
	''/*　機能：      実行前チェック              							              				    */
	''/*　戻り値：     											                                              */
	''/*　備考：												                                                      */
	''/*******************************************************************************/
	Protected Overridable Function subOverExecBeforeChk() As Boolean
		' Hook for derived forms. At this level it always returns True, so execution always goes
		' ahead.
		Try

			Return True

		Catch Exp As clsShard.ThrowException
			Exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
			Throw
		Catch ex As Exception
			Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
		End Try
	End Function

	''/*******************************************************************************/
	''/*　Sub名：       subOverExec											                            */
	''/*　機能：       実行処理              										              				  */
	''/*　戻り値：     											                                              */
	''/*　備考：												                                                      */
	''/*******************************************************************************/
	Protected Overridable Sub subOverExec()
		' Set only when the whole loop finishes, and the Finally block shows the completion
		' message only then. An early exit leaves it False: no data, a No answer to the summary
		' prompt, or Cancel on a per-day prompt.
		Dim IsSeikei As Boolean = False

		Try
               Dim strjsk_dttm As String = pro_clsDb.fncGetUpdTime()

               '---------------------------------------------------------------------
               ' 発注量の更新SQL取得する(に使用する関連する発注グループを取得)
               '---------------------------------------------------------------------
               Dim strSqlHatRyoUpdKonGrp() As String = Nothing
               ' A count of -1 means the list is empty. Each add increments the count first and
               ' then ReDims to it, so the first statement lands at index 0.
               Dim intSqlHatRyoUpdKonGrpCount As Integer = -1

               Dim strWhere As String = ""
               ' Base filter on facility, meal time, diet type and branch. Later steps add either
               ' the date range or a single day to it.
               Dim strWherebase As String = "施設番号 = {0} "
               strWherebase &= "AND 時間区分 = {1} "
               strWherebase &= "AND 食種区分 = {2} "
               strWherebase &= "AND 献立枝番 = {3} "
               strWherebase = String.Format(strWherebase, uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue)

               ' Dates are compared as yyyyMMdd strings, so BETWEEN includes both end days.
               strWhere = strWherebase & String.Format("AND 献立日 BETWEEN '{0}' AND '{1}' ", uscDate.Prp_FromDate.ToString("yyyyMMdd"), uscDate.Prp_ToDate.ToString("yyyyMMdd"))

               ' Joins two sources: days that have planned-menu rows, and days that have
               ' planned-food rows with status 4. The first four columns are fixed by the filter,
               ' so DISTINCT leaves one row per day. A day found in both tables counts once.
               Dim strSql As String = "SELECT DISTINCT A.* FROM ("

               strSql = strSql & "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 FROM " & _
                       "T_献立予定 " & _
                       "WHERE " & _
                       strWhere

               strSql = strSql & "UNION ALL "
               strSql = strSql & "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 FROM " & _
                       "T_献立予定食品 " & _
                       "WHERE " & _
                       strWhere & _
                     " AND ステータス=" & 4 & _
                     ") A"

               Using dtKonDel As DataTable = pro_clsDb.fncGetQueryData(strSql, "", Nothing)

                   ' Nothing matched. The message result is ignored, and Exit Try goes to Finally
                   ' with IsSeikei still False, so no completion message appears.
                   If dtKonDel.Rows.Count = 0 Then
                       Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                       Exit Try
                   End If

                   ' Radio index 1 asks once for the whole batch and shows the number of days.
                   ' Index 0 asks for each day inside the loop. Any other index deletes without
                   ' asking.
                   If uscRdoDel.Prp_rdoSelectedIdx = 1 Then
                       If clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, String.Format("削除対象件数は{0}件です。よろしいですか？", dtKonDel.Rows.Count), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                           Exit Try
                       End If
                   End If

                   Me.Cursor = Cursors.WaitCursor
                   ' The progress bar maximum is the number of days found. It advances once per
                   ' day, including days skipped with No.
                   Call subPrgrsBarStart(pro_conProgBarMsg, dtKonDel.Rows.Count, 0)
                   Call subCtrlAllDisabled()

                   Dim IsCont As Boolean = True
                   Dim strHasei(0) As String

                   '各日付毎に処理を行う
                   Dim intKonEda(0) As Integer
                   ' fncGetKonGrpDt takes arrays, so the single branch and, further down, the
                   ' single day are wrapped in one-element arrays.
                   intKonEda(0) = uscEdaCmb.Prp_SelectedValue

                   For i As Integer = 0 To dtKonDel.Rows.Count - 1

                       ' Replaces the range filter with this day's filter. All seven DELETE
                       ' statements for the day use it.
                       strWhere = strWherebase & String.Format("AND 献立日 = '{0}' ", dtKonDel.Rows(i).Item("献立日"))

                       ' The filter is stored in the shared key, which is how the confirmation
                       ' form receives it.
                       pro_srtPrmkey.subSetPrmKey(strWhere)
                       IsCont = True

                       If uscRdoDel.Prp_rdoSelectedIdx = 0 Then
                           '個々確認の場合
                           pro_clsCom.subShowNextForm(Me, "frmDkKakunin", pro_srtPrmkey, False, True, True, True)

                           ' The confirmation form returns its answer in prm_ary_key(0). Next
                           ' deletes this day. No skips this day and continues with the next.
                           ' Cancel stops the whole run.
                           Select Case CType(pro_srtPrmkey.prm_ary_key(0), clsEnum.e_dk_kakunin)
                               Case clsEnum.e_dk_kakunin.sel_next
                                   Me.Cursor = Cursors.WaitCursor
                               Case clsEnum.e_dk_kakunin.sel_no
                                   IsCont = False
                               Case clsEnum.e_dk_kakunin.sel_cancel
                                   ' Exit Sub still runs the Finally block, which restores the
                                   ' controls and the cursor. The completion message is not shown
                                   ' because IsSeikei is False.
                                   Exit Sub
                           End Select
                       End If

                       If IsCont = True Then
                           strHasei(0) = CType(dtKonDel.Rows(i).Item("献立日"), String)
                           '当日分の食数の取得
                           Using dtKonset As DataTable = pro_clsCom.fncGetKonGrpDt(uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, intKonEda, strHasei, True)
                               ' Reset for each day, so statements from the previous day are never
                               ' run again.
                               strSqlHatRyoUpdKonGrp = Nothing
                               intSqlHatRyoUpdKonGrpCount = -1


                               '発注量更新SQLの取得(関連する発注グループ分)
                               For intCnt As Integer = 0 To dtKonset.Rows.Count - 1
                                   With dtKonset.Rows(intCnt)
                                       Call pro_clsCom.subGetHatyuRyoUpdSql(clsEnum.e_db_kind.sqlcpt, _
                                                                            strSqlHatRyoUpdKonGrp, intSqlHatRyoUpdKonGrpCount, _
                                                                            CType(.Item("施設番号"), Integer), _
                                                                            pro_srtPrmkey.time_div, _
                                                                            pro_srtPrmkey.shokusyu_kbn, _
                                                                            CType(.Item("献立枝番"), Integer), _
                                                                            CType(.Item("献立日"), String), _
                                                                            pro_srtPrmkey, True, _
                                                                            CType(.Item("発注グループ年"), String), _
                                                                            CType(.Item("発注グループ番号"), Integer), _
                                                                            Nothing, Nothing)
                                   End With
                               Next intCnt
                               ' The quantity updates are run in their own call, before the menu
                               ' rows are deleted. The array and count are then reset for the
                               ' delete batch.
                               If Not IsNothing(strSqlHatRyoUpdKonGrp) Then
                                   Call pro_clsDb.fncDbExec(strSqlHatRyoUpdKonGrp, "", Nothing, 1, 10, Nothing)
                                   strSqlHatRyoUpdKonGrp = Nothing
                                   intSqlHatRyoUpdKonGrpCount = -1
                               End If

                           End Using

                           ' The seven deletes are collected in the same array, which is emptied
                           ' once this day's order-update statements have run, so the batch
                           ' below holds only the deletes.
                           intSqlHatRyoUpdKonGrpCount += 1
                           ' After the seven adds the count is 6, so the array holds exactly the
                           ' seven DELETE statements, at indexes 0 to 6.
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立予定 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立予定料理 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立予定食品 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立実績 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立実績料理 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_献立実績食品 WHERE " & strWhere

                           intSqlHatRyoUpdKonGrpCount += 1
                           ReDim Preserve strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount)
                           ' This table uses its own filter. It is built from the combo values and
                           ' key fields, and it uses the column 食種番号 where the other tables use
                           ' 食種区分.
                           strSqlHatRyoUpdKonGrp(intSqlHatRyoUpdKonGrpCount) = "DELETE FROM T_食数実績 " &
                                   String.Format("WHERE 施設番号={0} AND 時間区分={1} AND 食種番号={2} AND 献立枝番={3} ", uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue) &
                                   String.Format("AND 献立日 = '{0}' ", dtKonDel.Rows(i).Item("献立日"))

                           ' All seven deletes for the day are sent in one call.
                           Call pro_clsDb.fncDbExec(strSqlHatRyoUpdKonGrp, "", Nothing, 1, 10, Nothing)

                       End If

                       Call subPrgrsbarCountUp()
                   Next i
               End Using

               ' Reached only after every day has been handled, with no Cancel and no exception.
               IsSeikei = True

           Catch Exp As clsShard.ThrowException
               Exp.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
               Throw
           Catch ex As Exception
               Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
           Finally
               ' Always runs, on success, early exit or error: it closes the progress bar,
               ' re-enables the controls and resets the cursor.
               Call Me.subPrgrsBarEnd()
               Call Me.subCtrlAllEnabled()
               Me.Cursor = Cursors.Default

               If IsSeikei = True Then
                   Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_finish, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
               End If
           End Try
	End Sub

#End Region
End Class
