' A base form for screens that run one action from btnExecute and may hold a row in a lock table
' while they work. A click on btnExecute calls subOvrExecuteMain, which asks fncOvrErrChk for
' permission and then calls subOvrExecute. During that run it sets pro_blnExecFlg and the wait
' cursor, and clears both in Finally. Subclasses override the Overridable hooks. By default the
' check passes, and subOvrExecute and subSetStatuTYP do nothing. On SQL Server only,
' fncSetStatusTBL asks subSetStatuTYP to fill pro_status_kanri, then checks and takes the lock.
' fncOutStatusTBL releases the lock only when pro_sts_lock is owner_lock.
Imports System.Reflection
Imports ComCalLib.clsEnum

''' <summary>
''' This class only adds lock state and the execute flow; the form itself comes from frmBaseOrg.
''' </summary>
Public Class frmBaseOrgSub

    Inherits ComCalLib.frmBaseOrg

    ''' <summary>ロックテーブルのステータス管理情報</summary>
    Protected pro_status_kanri() As clsShard.strStatusKanri
    ''' <summary>ロックテーブルに書き込んだ場合にセット</summary>
    Protected pro_sts_lock As e_sts_lock = e_sts_lock.no_lock

    ''' <summary>
    ''' 実行ボタン押下時の処理
    ''' </summary>
    ''' <param name="sender">
    ''' sender as System.Object 
    ''' </param>
    ''' <param name="e">
    ''' sender as System.EventArgs 
    ''' </param>
    ''' <remarks></remarks>
    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        ' This handler is the top of the exception chain. A ThrowException is displayed with the
        ' class and method it came through, and any other exception is wrapped and displayed.
        ' Nothing is rethrown, so the form stays open after a failure.
        Try
            'メイン処理
            subOvrExecuteMain()

        Catch tExcept As clsShard.ThrowException
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(tExcept.strClassName, _
                                tExcept.strMethodName, _
                                Me.Text(), _
                                tExcept.Message, _
                                MessageBoxIcon.Error, _
                                "なし")
        Catch ex As Exception
            'パススルー
            Dim tExcept As New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name, _
                                Me.Text(), _
                                ex.Message, _
                                MessageBoxIcon.Error, _
                                "なし")
        End Try
    End Sub

    ''' <summary>
    ''' 実行メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrExecuteMain()
        Try
            ' A False result exits before the flag and cursor change, but Finally still runs and
            ' resets them.
            If fncOvrErrChk() = False Then Exit Sub
            'メイン処理
            Me.pro_blnExecFlg = True
            'wait カーソル表示
            Me.Cursor = Cursors.WaitCursor

            '実行予約
            subOvrExecute()

        Catch tExcept As clsShard.ThrowException
            ' The method is added to the route, and the exception is rethrown up to
            ' btnExecute_Click, which displays it.
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        Finally
            ' This runs on success, on failure and on the early exit, so the flag and the cursor
            ' never stay set.
            Me.pro_blnExecFlg = False
            'wait カーソル表示
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' 実行前エラーチェック処理
    ''' </summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrErrChk() As Boolean
        Try
            ' By default execution is always allowed. An override returns False to stop
            ' subOvrExecute from running.
            Return True
        Catch tExcept As clsShard.ThrowException
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
    End Function

    ''' <summary>
    ''' 実行処理（上書き用）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrExecute()
        ' The Try block is empty. Subclasses put the real work in their override.
        Try

        Catch tExcept As clsShard.ThrowException
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
    End Sub

    ''' <summary>
    ''' ステータス管理テーブル利用の場合に上書
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetStatuTYP()
        ' This is the hook where a subclass fills pro_status_kanri. If it leaves the field
        ' Nothing, fncSetStatusTBL returns no_lock.
        Try

        Catch tExcept As clsShard.ThrowException
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
    End Sub
    ''' <summary>ロックテーブル制御 オーナーロック/他者ロック・ロックなし</summary>
    ''' <returns></returns>
    ''' <remarks> sqlsvrの時のみロックテーブル使用 </remarks>
    Protected Function fncSetStatusTBL(ByRef prm_lock_user_name() As String) As e_sts_lock
        ' no_lock is the result when the database is not SQL Server or when no status management
        ' information was supplied.
        Dim rtn_sts_lock As e_sts_lock = e_sts_lock.no_lock
        Dim cmnDB As New clsCommon()

        Try
            If clsShard.pub_DbKind = e_db_kind.sqlsvr Then
                ' The hook is called before the Nothing check, so an override can fill
                ' pro_status_kanri just in time.
                Call subSetStatuTYP()

                '管理テーブル情報がある場合（利用する場合）
                If Not IsNothing(Me.pro_status_kanri) Then
                    '排他制御 チェック
                    If cmnDB.fncTableLockCheck(Me.pro_status_kanri, prm_lock_user_name) Then
                        ' When the check passes, the lock is attempted: success gives owner_lock
                        ' and failure gives other_lock. A failed check gives other_lock directly.
                        ' prm_lock_user_name is passed on by reference to the check.
                        If cmnDB.fncTableLock(Me.pro_status_kanri) Then
                            rtn_sts_lock = e_sts_lock.owner_lock
                        Else
                            rtn_sts_lock = e_sts_lock.other_lock
                        End If
                    Else
                        rtn_sts_lock = e_sts_lock.other_lock
                    End If
                End If
            End If

        Catch tExcept As clsShard.ThrowException
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
        ' The result is not stored in pro_sts_lock here. The caller must assign it, or
        ' fncOutStatusTBL will find no owner_lock and release nothing.
        Return rtn_sts_lock
    End Function
    ''' <summary>ステータスロックを解除</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncOutStatusTBL() As Boolean
        ' True is also returned when there was nothing to release.
        Dim rtn As Boolean = True
        Dim cmnDB As New clsCommon()
        Try
            If clsShard.pub_DbKind = e_db_kind.sqlsvr Then
                ' Only a lock this form owns is deleted. With other_lock or no_lock, nothing is
                ' touched and True is returned.
                If pro_sts_lock = e_sts_lock.owner_lock Then
                    If cmnDB.fncTableLockDelete(pro_status_kanri) Then
                        ' Resetting to no_lock keeps a second call from deleting again. On failure
                        ' the state stays owner_lock, so a later call tries the release again.
                        pro_sts_lock = e_sts_lock.no_lock '正常
                    Else
                        rtn = False
                    End If

                End If
            End If

        Catch tExcept As clsShard.ThrowException
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
        Return rtn
    End Function

End Class
