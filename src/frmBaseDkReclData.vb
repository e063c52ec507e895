' Implements the data-maintenance reuse screen, which fills the working database from a saved
' source database picked through a *.calhs file dialog. The user chooses either whole-database
' reuse or selected groups of tables: system, masters, ryo, the t_konbase group, and five numbered
' facilities. subOverExecBeforeChk rejects the selective mode when no group is checked.
' subOverExec then runs fncReclAll or fncReclKobetu, writes the serial number and optionally
' carries over the picture database. Every override wraps failures in ThrowException and rethrows
' them, while the two event handlers show the error to the user directly.
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel.Design
Imports System.Reflection

Public Class frmBaseDkReclData
	Inherits frmBaseDkReclOrg

	''' <summary>
	''' Screen title; the constructor copies it into pro_strGmnNm, which every message box and error
	''' display on this form uses as its caption.
	''' </summary>
	Private pri_strGmnNm As String = "データ保守_再利用"

	Public Sub New()
		'この呼び出しは、 Windows フォーム デザイナで必要です。
		InitializeComponent()

		'  InitializeComponent() 呼び出しの後で初期化を追加します。
		Me.pro_strGmnNm = pri_strGmnNm

		pro_JikkouKind = Integer.Parse(pro_JikkouKind.dkrecl_data)

	End Sub

	''' <summary>
	''' Switches the selective-reuse group on or off to follow the reuse-mode selector: index 0
	''' (whole database) disables grpRecl and any nonzero index enables it.
	''' </summary>
	Private Sub uscReclObj_evtCheckedChanged(ByVal prm_Index As Integer) Handles uscReclObj.evtCheckedChanged

		Try
			' Paired with the call in Finally, so the False call still runs when setting Enabled
			' throws.
			pro_clsCom.subRedraw(Me, True)

			' The Integer index converts implicitly to Boolean, so 0 becomes False and every other
			' value becomes True.
			Me.grpRecl.Enabled = prm_Index
		Catch ex1 As ThrowException
			' This is a UI event handler, so errors are shown here instead of being rethrown,
			' because no caller exists to catch them.
			ex1.subErrMsgDisp(ex1.strClassName, _
							  ex1.strMethodName, _
							  pro_strGmnNm, _
							  ex1.Message, _
							  MessageBoxIcon.Error, _
							  ex1.strBiko)
		Catch ex2 As Exception
			' A plain exception is first wrapped in a ThrowException so that it can be displayed
			' in the same format, using this class and method name and "なし" as the remark.
			With New ThrowException(ex2.Message, ex2, _
									System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									System.Reflection.MethodBase.GetCurrentMethod.Name, _
									"")
				.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							   System.Reflection.MethodBase.GetCurrentMethod.Name, _
							   pro_strGmnNm, _
							   ex2.Message, _
							   MessageBoxIcon.Error, _
							   "なし")
			End With
		Finally
			pro_clsCom.subRedraw(Me, False)
			Me.Cursor = Cursors.Default
		End Try
	End Sub

	''' <summary>
	''' One handler serves both buttons. Checking all and unchecking all differ only by which button
	''' raised the event.
	''' </summary>
	Private Sub btnChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkOff.Click, btnChkOn.Click
		Dim blnOn As Boolean

		Try
			' True only when the sender is btnChkOn; a click on btnChkOff yields False.
			blnOn = btnChkOn.Equals(sender)

			' Only enabled check boxes are changed, so a target that is disabled keeps its current
			' state when the user checks or unchecks all.
			If Me.uscObjSystem.Enabled = True Then
				Me.uscObjSystem.Prp_Checked = blnOn
			End If
			If Me.uscObjMst.Enabled = True Then
				Me.uscObjMst.Prp_Checked = blnOn
			End If
			If Me.uscObjGen.Enabled = True Then
				Me.uscObjGen.Prp_Checked = blnOn
			End If
			If Me.uscObjRyo.Enabled = True Then
				Me.uscObjRyo.Prp_Checked = blnOn
			End If
			If Me.uscObjKon1.Enabled = True Then
				Me.uscObjKon1.Prp_Checked = blnOn
			End If
			If Me.uscObjKon2.Enabled = True Then
				Me.uscObjKon2.Prp_Checked = blnOn
			End If
			If Me.uscObjKon3.Enabled = True Then
				Me.uscObjKon3.Prp_Checked = blnOn
			End If
			If Me.uscObjKon4.Enabled = True Then
				Me.uscObjKon4.Prp_Checked = blnOn
			End If
			If Me.uscObjKon5.Enabled = True Then
				Me.uscObjKon5.Prp_Checked = blnOn
			End If
		Catch ex1 As ThrowException
			ex1.subErrMsgDisp(ex1.strClassName, _
							  ex1.strMethodName, _
							  pro_strGmnNm, _
							  ex1.Message, _
							  MessageBoxIcon.Error, _
							  ex1.strBiko)
		Catch ex2 As Exception
			With New ThrowException(ex2.Message, ex2, _
									System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									System.Reflection.MethodBase.GetCurrentMethod.Name, _
									"")
				.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							   System.Reflection.MethodBase.GetCurrentMethod.Name, _
							   pro_strGmnNm, _
							   ex2.Message, _
							   MessageBoxIcon.Error, _
							   "なし")
			End With
		End Try
	End Sub
	''' <summary>
	''' The base dialog always gets the fixed *.calhs filter, whatever prm_filter holds. A file
	''' whose data kind does not match clears the path box and returns False.
	''' </summary>
	Protected Overrides Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean
		subOverOpenFileDialog = False
		Try
			If MyBase.subOverOpenFileDialog("データ保守 (*.calhs)|*.calhs") = True Then
				'データ種別と異なる場合 メッセージ出力し、処理キャンセル
				If fncOverDbKindCheckGetComment() = False Then
					' Clearing the path prevents a mismatched file from staying selected for a
					' later run.
					ucpRecl.Prp_Text = ""
					Return False
				End If
			End If
			subOverOpenFileDialog = True

		Catch ex1 As ThrowException
			' Adds this method to the exception's call route and rethrows it, so the outermost
			' handler can report the full path.
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		End Try
	End Function

	''' <summary>
	''' The pre-run check blocks only the selective mode (index 1) when no target box is checked.
	''' Whole-database mode always passes.
	''' </summary>
	Protected Overrides Function subOverExecBeforeChk() As Boolean

		subOverExecBeforeChk = False

		Try
			If Me.uscReclObj.Prp_BtnSelectedIdx = 1 Then
				If Me.uscObjSystem.Prp_Checked = False AndAlso Me.uscObjMst.Prp_Checked = False AndAlso _
				  Me.uscObjRyo.Prp_Checked = False AndAlso Me.uscObjGen.Prp_Checked = False AndAlso _
				  Me.uscObjKon1.Prp_Checked = False AndAlso Me.uscObjKon2.Prp_Checked = False AndAlso _
				  Me.uscObjKon3.Prp_Checked = False AndAlso Me.uscObjKon4.Prp_Checked = False AndAlso _
				  Me.uscObjKon5.Prp_Checked = False Then

					fncShowMessage(clsEnum.e_msg_no.any, _
								   pro_strGmnNm, _
								   "再利用先の対象を選択して下さい。", _
								   MessageBoxButtons.OK, _
								   MessageBoxIcon.Warning, _
								   MessageBoxDefaultButton.Button1, _
								   "", _
								   False)
					' Leaves the function with its result still False, so the caller does not go
					' on to subOverExec.
					Exit Function
				End If
			End If

			subOverExecBeforeChk = True

		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		End Try
	End Function
	''' <summary>
	''' Sequence: disable the controls, reuse the data (whole or selective), update the serial
	''' number, apply system info, optionally swap in the source picture DB, then shrink the
	''' databases. The Finally block either discards or restores the picture backup depending on
	''' blnFlg.
	''' </summary>
	Protected Overrides Sub subOverExec()
		Dim blnFlg As Boolean = False
		' Path used to set the current picture DB aside before it is overwritten. Finally deletes
		' it after success or restores it after failure.
		Dim strPicTmpPath As String = fncGetBackFileNmPic()
		'再利用先に写真データがない場合、更新前に写真データを元データからコピし、DB作成後にリネームで対応
		Dim blnCopyFlg As Boolean = False
		Dim strMotoPicFileNm As String
		Dim strPicFileNm As String

		Try
			Me.Cursor = Cursors.WaitCursor
			subCtrlAllDisabled()

			If Me.uscReclObj.Prp_BtnSelectedIdx = 0 Then
				blnFlg = fncReclAll()
			Else
				blnFlg = fncReclKobetu()
			End If

			If blnFlg = True Then
				' The serial number is written only when the reuse itself succeeded.
				blnFlg = subUpdSerialNo(pro_strDbConn)
			End If

			If blnFlg = True Then
				' Reset here so that an exception anywhere in the steps that follow leaves blnFlg
				' False, and the Finally block then restores the picture file.
				blnFlg = False

				'採用時更新項目
				pro_clsCom.subSetSystemInf(pro_srtPrmkey)

				'画像も再利用する場合
				If Me.uscReclPic.Prp_BtnSelectedIdx = 1 Then
					' With a base name of 5 characters, Len is 6, and Substring(6, 14) reads
					' characters 6 to 19 of the source DB name. A source name shorter than Len +
					' 14 makes Substring throw, and the catch below wraps that error.
					Dim Len As Integer = fncGetFileNm(clsEnum.e_save_kind.all).Length + 1 '画像ファイル判定用、fullpathのfile日付を比較するのでflg以降の文字数を取得
					Dim strMotoDate As String = pro_strRcyMotoDbNm.Substring(Len, 14)
					strMotoPicFileNm = fncGetFileNm(clsEnum.e_save_kind.pic) _
																	   & "_" _
																	   & strMotoDate _
																	   & fncGetFileExtention(clsEnum.e_save_kind.pic)

					' The source picture file is searched for in the same folder as the source DB.
					strPicFileNm = pro_strRcyMotoPath & strMotoPicFileNm

					'元データの画像ファイルが存在する場合、更新時コピーし、更新前にリネーム（通常はない）
					If IO.File.Exists(strPicFileNm) Then
						' The rename comes before the flag is set, so a failed rename leaves
						' blnCopyFlg False and Finally does not try to restore a backup that does
						' not exist.
						subFileReName(pro_PicDbFileNm, strPicTmpPath)
						' Set before the copy, so a copy that fails partway still triggers the
						' restore in Finally.
						blnCopyFlg = True
						subFileCopy(strPicFileNm, _
									pro_PicDbFileNm, _
									True)
					End If
				End If

				'再利用時は必ず縮小実行
				pro_clsDb.subDbShrink(pub_CnStr)

				If Me.uscReclPic.Prp_BtnSelectedIdx = 1 Then
					' The picture DB is shrunk only when pictures were reused; the main DB is
					' shrunk on every successful run.
					pro_clsDb.subDbShrink(pub_CnStrPic)
				End If

				blnFlg = True
			End If

		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		Finally
			'成功している場合、退避写真を削除
			If blnFlg = True Then
				' After success, the set-aside picture file is no longer needed.
				If Me.uscReclPic.Prp_BtnSelectedIdx = 1 Then
					subFileDel(strPicTmpPath)
				End If
			Else
				' After failure, the copied source picture DB is deleted and the original is
				' renamed back, but only if the original was actually moved aside.
				If Me.uscReclPic.Prp_BtnSelectedIdx = 1 AndAlso blnCopyFlg = True Then
					subFileDel(pro_PicDbFileNm)
					subFileReName(strPicTmpPath, pro_PicDbFileNm)
				End If
			End If

			' Always runs, so the controls are enabled again and the progress bar closes even
			' after an exception.
			subCtrlAllEnabled()
			subPrgrsBarEnd()
			Me.Cursor = Cursors.Default
		End Try
	End Sub
	''' <summary>
	''' Replaces the whole working DB file with a copy of the source. The old file is renamed to a
	''' backup first, so Finally can put it back if any later step throws.
	''' </summary>
	Private Function fncReclAll() As Boolean
		Dim blnFlg As Boolean = False
		Dim strBackFileNm As String = fncGetBackFileNm()
		Dim srtKey_NoUse As New clsShard.srtPrmKey

		Try
			' A single-step progress bar; it is advanced once, at the end.
			subPrgrsBarStart(pro_conProgBarMsg, 1, 0)

			'ファイル名称変更してコピー
			subFileReName(pro_DbFileNm, strBackFileNm)

			subFileCopy(pro_strRcyMotoDbFullNm, pro_DbFileNm, _
						True)

			'DB作成
			pro_strDbConn = pro_clsDb.fncGetConStr(pub_DbKind, _
												   pro_DbFileNm, _
												   pub_PkgInfo.pkg_db_password, _
												   clsEnum.e_con_kind.local_compact, _
												   srtKey_NoUse, _
												   True)

			' The new connection string is also published in pub_CnStr, which subOverExec later
			' uses to shrink the database.
			pub_CnStr = pro_strDbConn

			' The copied DB keeps the source's version comment, so the comment is blanked on the
			' new file.
			subUpdCommentClear(pro_strDbConn)

			subPrgrsbarCountUp()
			blnFlg = True

		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		Finally
			' After success the backup is discarded. After failure the half-made DB is deleted and
			' the backup is renamed back, provided the backup exists.
			If blnFlg = True Then
				subFileDel(strBackFileNm)
			Else
				'DBは存在するがDB作成が失敗している場合（ロック等）
				If fncDbFileExistsCheck(strBackFileNm, False, "") = True Then
					subFileDel(pro_DbFileNm)
					subFileReName(strBackFileNm, pro_DbFileNm)
				End If
			End If
		End Try

		Return blnFlg

	End Function

	''' <summary>
	''' Builds one list of delete-and-insert statements, reading from the source DB
	''' (pro_strRcyMotoDbConn) for each checked group. It then runs the whole list on the working DB
	''' (pro_strDbConn) in a single fncDbExec call.
	''' </summary>
	Private Function fncReclKobetu() As Boolean
		Dim blnFlg As Boolean = False

		Try
			Dim intDelIdx As Integer
			Dim intPrgrsBarCntMax As Integer
			Dim strSqlAry() As String = Nothing

			' Starts at -1 and is passed along, together with strSqlAry, to every
			' subGetDelAndInsSqlAllAnyTbl call.
			intDelIdx = -1

			'プログレスバー件数
			intPrgrsBarCntMax = 0
			' Keep each added amount in step with the tables read in its block below. For example,
			' masters read 14 tables and add 14, and each school adds 10. With every box checked
			' the maximum is 17 + 14 + 2 + 4 + 5 × 10 = 87.
			If Me.uscObjSystem.Prp_Checked = True Then intPrgrsBarCntMax += 17
			If Me.uscObjMst.Prp_Checked = True Then intPrgrsBarCntMax += 14
			If Me.uscObjRyo.Prp_Checked = True Then intPrgrsBarCntMax += 2
			If Me.uscObjGen.Prp_Checked = True Then intPrgrsBarCntMax += 4
			If Me.uscObjKon1.Prp_Checked = True Then intPrgrsBarCntMax += 10
			If Me.uscObjKon2.Prp_Checked = True Then intPrgrsBarCntMax += 10
			If Me.uscObjKon3.Prp_Checked = True Then intPrgrsBarCntMax += 10
			If Me.uscObjKon4.Prp_Checked = True Then intPrgrsBarCntMax += 10
			If Me.uscObjKon5.Prp_Checked = True Then intPrgrsBarCntMax += 10
			'プログレスバーに件数をセット
			'ここでプログレスバー更新するので、それまでにDBからデータを取得しておかないと自動更新後で落ちる。


			subPrgrsBarStart(pro_conProgBarMsgBef2, intPrgrsBarCntMax, 0)
			' The system group reads 17 tables, in the order their statements will run.
			If Me.uscObjSystem.Prp_Checked = True Then
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_system, _
					  strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()

				'value2テーブル
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_koneda, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_netu_smu, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_ryokbn, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()

				'objテーブル
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
											 clsEnum.e_tblId.m_zairyo, _
											 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_sisetu, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_gakunen_cls, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()

				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_kanzan_ritu, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_kongen_no, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_kijunti, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_holiday, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_outeiyoka_set, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_ouin, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_kensyu_kmk, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				'調整主食料理キーが追加
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_kensyoku_kmk, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_gmn_set, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
											 clsEnum.e_tblId.m_seibun_ver, _
											 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
			End If

			' The masters group reads 14 tables, which matches the 14 added to the progress
			' maximum.
			If Me.uscObjMst.Prp_Checked = True Then
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_cut, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_santi, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_siharai, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_skn_ksi, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_shn_sei, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_shn_fukugo, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_eiyoka_setumei, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_gyo, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_koduke_tani, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
		  subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_shuho, _
													 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
		  subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_shn, _
								strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				'調整用 食品群追加
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_shn_gun, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				'栄養素費用追加
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_ary_km, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_ary_shn, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
			End If

			' The ryo group reads 2 tables and the next group reads 4, matching the amounts added
			' above.
			If Me.uscObjRyo.Prp_Checked = True Then
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.m_ryo, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
										 clsEnum.e_tblId.m_ryo_mei, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
			End If

			If Me.uscObjGen.Prp_Checked = True Then
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.t_konbase_memo, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
			subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.t_konbase, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.t_konbase_shn, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
				subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
												 clsEnum.e_tblId.t_konbase_ryo, _
												 strSqlAry, intDelIdx, "")
				subPrgrsbarCountUp()
			End If

			'施設ごとへ
			Dim strSqlKon() As String = Nothing
			' Counts the facilities that are checked and gives the next free slot in strSqlKon.
			Dim intKonWhereCnt As Integer = 0
			Dim intCnt As Integer

			If Me.uscObjKon1.Prp_Checked = True Then
				' Each checked facility grows the array by one and stores its filter. With boxes 2
				' and 4 checked, the result is {"WHERE 施設番号=2", "WHERE 施設番号=4"}.
				ReDim Preserve strSqlKon(intKonWhereCnt)
				strSqlKon(intKonWhereCnt) = "WHERE 施設番号=1"
				intKonWhereCnt += 1
			End If
			If Me.uscObjKon2.Prp_Checked = True Then
				ReDim Preserve strSqlKon(intKonWhereCnt)
				strSqlKon(intKonWhereCnt) = "WHERE 施設番号=2"
				intKonWhereCnt += 1
			End If
			If Me.uscObjKon3.Prp_Checked = True Then
				ReDim Preserve strSqlKon(intKonWhereCnt)
				strSqlKon(intKonWhereCnt) = "WHERE 施設番号=3"
				intKonWhereCnt += 1
			End If
			If Me.uscObjKon4.Prp_Checked = True Then
				ReDim Preserve strSqlKon(intKonWhereCnt)
				strSqlKon(intKonWhereCnt) = "WHERE 施設番号=4"
				intKonWhereCnt += 1
			End If
			If Me.uscObjKon5.Prp_Checked = True Then
				ReDim Preserve strSqlKon(intKonWhereCnt)
				strSqlKon(intKonWhereCnt) = "WHERE 施設番号=5"
				intKonWhereCnt += 1
			End If

			' strSqlKon stays Nothing when no facility is checked, so the loop is skipped.
			' Otherwise each filter reads the same 10 tables, restricted to that facility.
			If IsNothing(strSqlKon) = False Then
				For intCnt = 0 To strSqlKon.Length - 1
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_kon_memo, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()

					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konyti, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konyti_ryo, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konyti_shn, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()

					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konjsk, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konjsk_ryo, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_konjsk_shn, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()

					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_ssu_base, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_ssu_yti, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
					subGetDelAndInsSqlAllAnyTbl(pro_strRcyMotoDbConn, _
													 clsEnum.e_tblId.t_ssu_jsk, _
													 strSqlAry, intDelIdx, strSqlKon(intCnt))
					subPrgrsbarCountUp()
				Next 'intCnt = 0 To strSqlKon.Length - 1
			End If

			' Ends the reading phase. A second bar, sized to the number of statements, tracks the
			' execution phase.
			subPrgrsBarEnd()

			' If no statements were collected, strSqlAry is still Nothing and nothing runs against
			' the working DB.
			If IsNothing(strSqlAry) = False Then
				subPrgrsBarStart(pro_conProgBarMsg, strSqlAry.Length, 0)

				pro_clsDb.fncDbExec(strSqlAry, pro_strDbConn, _
									uscProgress, 1, 1, clsEnum.e_db_kind.compact)
			End If

			blnFlg = True

		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		Finally
		End Try

		Return blnFlg

	End Function
	''' <summary>
	''' Blanks the comment of the M_バージョン row whose テーブル番号 equals the integer value of
	''' e_tblId.m_version, and records the user and the update time.
	''' </summary>
	Private Sub subUpdCommentClear(ByVal prm_strDbConn As String)
		Dim strSql() As String

		Try
			strSql = Nothing


			ReDim Preserve strSql(0)
			strSql(0) = "UPDATE M_バージョン " & Environment.NewLine
			strSql(0) &= "SET コメント = ''" & Environment.NewLine
			strSql(0) &= "   ,更新ユーザー名 = '{0}'" & Environment.NewLine
			strSql(0) &= "   ,更新日付 = '{1}'" & Environment.NewLine
			strSql(0) &= "WHERE テーブル番号 = {2}"

			' Doubles single quotes in the user name, so O'Neil becomes O''Neil inside the SQL
			' literal.
			strSql(0) = String.Format(strSql(0), Replace(pro_srtPrmkey.user_nm, "'", "''"), _
									  pro_clsDb.fncGetUpdTime, _
									  Integer.Parse(clsEnum.e_tblId.m_version))

			pro_clsDb.fncDbExec(strSql, _
								prm_strDbConn, Nothing, 1, 10, clsEnum.e_db_kind.compact)
		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		End Try
	End Sub

	''' <summary>
	''' Writes pro_strMySerialNo, the user name and the update time into M_システム. The statement has
	''' no WHERE clause, so it applies to every row of that table.
	''' </summary>
	Private Function subUpdSerialNo(ByVal prm_strDbConn As String) As Boolean
		subUpdSerialNo = False
		Dim strSql() As String

		Try
			strSql = Nothing


			ReDim Preserve strSql(0)
			strSql(0) = "UPDATE M_システム " & Environment.NewLine
			strSql(0) &= "SET シリアルNO = '{0}'" & Environment.NewLine
			strSql(0) &= "   ,更新ユーザー名 = '{1}'" & Environment.NewLine
			strSql(0) &= "   ,更新日付 = '{2}'" & Environment.NewLine

			' The serial number and the user name both have their quotes doubled. The update time
			' is inserted as returned by fncGetUpdTime.
			strSql(0) = String.Format(strSql(0), _
									  Replace(pro_strMySerialNo, "'", "''"), _
									  Replace(pro_srtPrmkey.user_nm, "'", "''"), _
									  pro_clsDb.fncGetUpdTime)

			pro_clsDb.fncDbExec(strSql, _
								prm_strDbConn, Nothing, 1, 10, clsEnum.e_db_kind.compact)
			' True is reached only when fncDbExec returns without throwing; any failure leaves
			' this method through the catch blocks instead.
			subUpdSerialNo = True

		Catch ex1 As ThrowException
			ex1.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
							System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
		Catch ex2 As Exception
			Throw New ThrowException(ex2.Message, ex2, _
									 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
									 System.Reflection.MethodBase.GetCurrentMethod.Name, _
									 "")
		End Try

	End Function

End Class
