''' <summary>
''' Saves a copy of the current database to a chosen destination, with the comment entered on the
''' form written into it. subOverExec copies the database into the data directory as a working file,
''' updates its latest M_バージョン row through subUpdComment, copies that file to the destination,
''' copies the picture file to the resolved folder, and deletes the working file. The constructor
''' sets the screen name and the save kind that subUpdComment later writes into the row. Each method
''' either adds its own class and method name to a ThrowException passing through or wraps any other
''' exception in one, then rethrows.
''' </summary>
Public Class frmBaseDkSaveData
    Dim pri_strGmnNm As String = "データ保守_保存"
    Const pri_conProgBarMsg As String = "データベースを保存中です"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
        ' This value reaches the 保存種別 column in subUpdComment, converted there to a string and
        ' parsed back as an integer.
        pro_JikkouKind = clsEnum.e_save_kind.all
    End Sub

    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()

            ' The base initialisation runs first, so the label text it sets is in place before
            ' this suffix is appended.
            uscFolderName.Prp_Text += "のデータ"
        Catch thEx As clsShard.ThrowException
            ' The exception carries a call path, and each level adds itself before rethrowing.
            thEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外が発生した時の処理
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                                        , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Overrides Sub subOverExec()
        Dim srtPrmKey As clsShard.srtPrmKey
        Dim blnComp As Boolean = False
        Dim strDbCon As String
        Dim strDirNm As String
        Dim blnRtn As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            'プログレスバー開始
            subPrgrsBarStart(pri_conProgBarMsg, _
                                  1, 0)
            '全コントロール不活性
            subCtrlAllDisabled()

            strDirNm = ""
            ' strDirNm is passed in empty and is later used as the destination of the picture file
            ' copy.
            blnRtn = subGetFullPathTo(pro_strDbFileNmCopyTo, strDirNm)
            If blnRtn = False Then
                pro_strDbFileNmCopyTo = ""
                ' The Finally block still runs on this early exit, so the controls, progress bar
                ' and cursor are restored.
                Exit Sub
            End If

            ''保存先設定
            pro_strDbFileNmTo = pro_srtPrmkey.data_dir & System.IO.Path.GetFileName(pro_strDbFileNmCopyTo)

            'データベースファイル作成
            subFileCopy(pro_DbFileNm, pro_strDbFileNmTo, False)

            ' The connection points at the working copy in the data directory, so the comment
            ' update never touches the live database file.
            strDbCon = pro_clsDb.fncGetConStr(clsShard.pub_DbKind, pro_strDbFileNmTo, clsShard.pub_PkgInfo.pkg_db_password, _
                                                 clsEnum.e_con_kind.local_compact, srtPrmKey, True)

            'コメントテーブル更新
            subUpdComment(strDbCon, uscComment.Prp_Text)
            ''作成先へコピー
            subFileCopy(pro_strDbFileNmTo, pro_strDbFileNmCopyTo, False)
            ''画像ファイルコピー
            subFileCopy(pro_PicDbFileNm, strDirNm, False)

            ' The working copy is removed only after it has been copied to the destination.
            subFileDel(pro_strDbFileNmTo)

            subPrgrsbarCountUp()
            ' Setting this last lets the Finally block tell a finished save from one that stopped
            ' partway.
            blnComp = True

        Catch thEx As clsShard.ThrowException
            thEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外が発生した時の処理
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                                        , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' After a failure the half-built working copy is deleted, but only when its path was
            ' actually set.
            If blnComp = False AndAlso _
               pro_strDbFileNmTo.Trim() <> "" Then
                subFileDel(pro_strDbFileNmTo)
            End If

            '全コントロール活性
            subCtrlAllEnabled()
            'プログレスバー終了
            subPrgrsBarEnd()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub subUpdComment(ByVal prm_strDbCon As String, _
                              ByVal prm_strComment As String)
        Dim strSql() As String
        Try
            strSql = Nothing
            ' The statement goes into a one-element array for fncDbExec.
            ReDim Preserve strSql(0)
            strSql(0) = "UPDATE M_バージョン " & Environment.NewLine
            strSql(0) += "SET コメント = '{0}'" & Environment.NewLine
            strSql(0) += "   ,保存種別 =  {1}" & Environment.NewLine
            strSql(0) += "   ,更新ユーザー名 = '{2}'" & Environment.NewLine
            strSql(0) += "   ,更新日付 = '{3}'" & Environment.NewLine
            strSql(0) += "WHERE テーブル番号 = {4}" & Environment.NewLine
            ''最新のM_バージョンのみ
            strSql(0) += "AND    (SUBSTRING('00' + CAST(Version AS nvarchar(2)), LEN(Version) + 1, 2) " & Environment.NewLine
            strSql(0) += "       + SUBSTRING('00' + CAST(Minor AS nvarchar(2)), LEN(Minor) + 1, 2) " & Environment.NewLine
            strSql(0) += "       + SUBSTRING('00' + CAST(Revision AS nvarchar(2)), LEN(Revision) + 1, 2))" & Environment.NewLine
            strSql(0) += "  IN " & Environment.NewLine
            strSql(0) += "    (SELECT MAX((SUBSTRING('00' + CAST(Version AS nvarchar(2)), LEN(Version) + 1, 2) " & Environment.NewLine
            strSql(0) += "               + SUBSTRING('00' + CAST(Minor AS nvarchar(2)), LEN(Minor) + 1, 2)  " & Environment.NewLine
            strSql(0) += "               + SUBSTRING('00' + CAST(Revision AS nvarchar(2)), LEN(Revision) + 1, 2))) " & Environment.NewLine
            strSql(0) += "     FROM M_バージョン WHERE テーブル番号 = {4})" & Environment.NewLine

            ' The comment and user name go through fncStzSql because they are placed inside
            ' quotes. {4} is table number 0 and appears in both the outer and the inner WHERE.
            strSql(0) = String.Format(strSql(0) _
                                      , pro_clsDb.fncStzSql(prm_strComment) _
                                      , Integer.Parse(CType(pro_JikkouKind, String)) _
                                      , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) _
                                      , pro_clsDb.fncGetUpdTime() _
                                      , 0 _
                                     )

            ' The update runs against the connection passed in, which is the working copy built by
            ' subOverExec.
            pro_clsDb.fncDbExec(strSql, prm_strDbCon, Nothing, 1, 10, clsEnum.e_db_kind.none)

        Catch thEx As clsShard.ThrowException
            thEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            '例外が発生した時の処理
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                                        , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
