' Loads, shows and saves the settings for one screen/report number, held as four slots that each
' pair a text box with a check box. On startup, subOvrInitBefore builds the slot arrays, then
' looks up the report name, which aborts if the number is not registered, then fills the slots
' from M_押印. subOvrUpdate replaces every M_押印 row for the number with four fresh rows taken from
' the slots. The arrays are indexed 1 to 4 and their slot numbers equal 出力項目番号. The protected
' subSet* helpers let derived forms hide, check or disable single slots.
Imports System.Windows.Forms
Imports System.Drawing
Public Class frmBaseEditOuin
    Inherits frmBaseEditOrg

#Region "プライベート定数エリア"
    Private pri_strGmnNm As String = "押印欄設定"
    ''' <summary>
    ''' Number of slots. The arrays get this upper bound, leaving index 0 unused, and every loop
    ''' runs from 1 to this value.
    ''' </summary>
    Private Const pri_conCtrlCnt As Integer = 4

    ''' <summary>
    ''' WHERE template shared by read and update, so the delete and the reload target the same rows.
    ''' For example, with gmn_prt_no 12 it becomes "画面帳票番号 = 12 ".
    ''' </summary>
    Private Const pri_strWhere As String = "画面帳票番号 = {0} "

#End Region

#Region "プライベート変数エリア"
    ''' <summary>
    ''' Filled in subSetControlArray. Index i is the slot whose row has 出力項目番号 i.
    ''' </summary>
    Private pri_txtOuin() As txtLengthTxt
    Private pri_chkOuin() As chkCheckBox

    '表示・非表示を保持
    Private pri_blnVisible() As Boolean

#End Region


#Region "コンストラクタ"
    Sub New()
        '通常コール
        MyBase.New()
        InitializeComponent()
        ' Passes the screen name to the base form, which subSetLblPrintNm then uses as the caption
        ' of its error message box.
        pro_strGmnNm = pri_strGmnNm

    End Sub
#End Region


#Region "初期処理"

    '***********************************************************************
    '関数名:  subOvrInitBefore
    '機能:　　初期処理(オーバーロード)
    '          個別処理用
    '戻り値:  
    '引数:    
    '備考:
    '***********************************************************************
    Protected Overrides Sub subOvrInitBefore()

        ' subSetControlArray must run first, because both subOvrRead and the handler wiring index
        ' the arrays. If subSetLblPrintNm throws, subOvrRead is skipped.
        Try

            'ユーザーメニューから遷移した時の対応
            subSetControlArray()
            subSetLblPrintNm()

            subOvrRead()

        Catch exp As clsShard.ThrowException
            ' A ThrowException gets this method added to its call path and is rethrown. Any other
            ' exception is wrapped in a new ThrowException.
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "継承メソッドオーバーライド"
    '***********************************************************************
    '関数名:  subOrvAddHandler()
    '機能:　　オーバーロードされた関数内でアドハンドラする
    '戻り値:  
    '引数:    
    '***********************************************************************
    Protected Overrides Sub subOvrAddHandler()
        Try
            ' The check box and text box of every slot both report to the same subEditChanged
            ' handler.
            For i As Integer = 1 To pri_conCtrlCnt


                AddHandler pri_chkOuin(i).CheckedChanged, AddressOf subEditChanged
                AddHandler pri_txtOuin(i).TextChanged, AddressOf subEditChanged


            Next
        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    '***********************************************************************
    '関数名:  subOvrRead()
    '機能:　　オーバーロードされた関数内でデータを読み込む
    '戻り値:  
    '引数:    
    '***********************************************************************
    Protected Overrides Sub subOvrRead()
        Try

            'SQL文作成
            Dim strWhere As String
            ' CInt converts the key to a whole number, so it is inserted into the WHERE text
            ' unquoted.
            strWhere = String.Format(pri_strWhere, CInt(pro_srtPrmkey.gmn_prt_no))

            'コントロールのクリア
            For i As Integer = 1 To pri_conCtrlCnt
                ' Every slot is cleared first, so a slot without a matching row shows empty and
                ' unchecked. This also covers the case where no rows come back at all.
                pri_txtOuin(i).Text = ""
                pri_chkOuin(i).Checked = False
            Next i

            'ＤａｔａＴａｂｌｅクラスインスタンス生成

            Using dtb As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ouin, _
                                                             "", _
                                                             strWhere, _
                                                             "", _
                                                             "", _
                                                             "", _
                                                             clsEnum.e_db_kind.none)

                If dtb.Rows.Count > 0 Then
                    'コントロールへ設定
                    For i As Integer = 0 To dtb.Rows.Count - 1
                        ' 出力項目番号 is used directly as the array index. A value of 0 reaches the
                        ' unset slot 0 and one above 4 is out of range, and either error is
                        ' wrapped in a ThrowException. If two rows share a number, the later row
                        ' overwrites the earlier one.
                        pri_txtOuin(dtb.Rows(i)("出力項目番号")).Text = dtb.Rows(i)("表示名").ToString
                        ' 出力フラグ is converted implicitly to Boolean for Checked.
                        pri_chkOuin(dtb.Rows(i)("出力項目番号")).Checked = dtb.Rows(i)("出力フラグ")

                    Next i
                Else
                    'データがない
                End If

            End Using

        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Protected Overrides Sub subOvrUpdate()

        Try


            '削除→一括登録
            Dim reIndex As Integer = -1
            ' One timestamp is fetched once, so all four inserted rows carry the same 更新日付.
            Dim strUpdTime As String = pro_clsDb.fncGetUpdTime()

            Dim strErrMsg As String = ""
            Dim blnChkFlg As Boolean
            Dim strSql() As String

            blnChkFlg = True

            Dim strWhere As String

            strWhere = String.Format(pri_strWhere, CInt(pro_srtPrmkey.gmn_prt_no))

            'SQL配列作成

            strSql = Nothing

            'DELETE
            reIndex += 1
            ReDim Preserve strSql(reIndex)
            ' Index 0 is the DELETE and indexes 1 to 4 are the INSERTs, giving five statements.
            ' Deleting first means rows from a previous save are never duplicated.
            strSql(reIndex) = "DELETE FROM M_押印 WHERE " & strWhere

            'INSERT部
            For i As Integer = 1 To pri_conCtrlCnt

                ' ReDim Preserve grows the array by one element while keeping the statements
                ' already built.
                reIndex += 1
                ReDim Preserve strSql(reIndex)
                strSql(reIndex) = "INSERT INTO M_押印 ("
                strSql(reIndex) &= "  画面帳票番号"
                strSql(reIndex) &= ", 出力項目番号"
                strSql(reIndex) &= ", 表示名"
                strSql(reIndex) &= ", 出力フラグ"
                strSql(reIndex) &= ", 更新ユーザー名"
                strSql(reIndex) &= ", 更新日付) " & Environment.NewLine
                ' {2} and {4} are quoted strings passed through fncStzSql. {5} is inserted as is,
                ' without quotes. For example, slot 2 checked with text " 担当 " under number 12
                ' gives VALUES (12, 2, '担当', 1, ...).
                strSql(reIndex) &= "VALUES ({0}, {1}, '{2}', {3}, '{4}', {5})" & Environment.NewLine

                'SQL設定
                strSql(reIndex) = String.Format(strSql(reIndex), _
                                                CInt(pro_srtPrmkey.gmn_prt_no), _
                                                i, _
                                                pro_clsDb.fncStzSql(pri_txtOuin(i).Text.Trim), _
                                                IIf(pri_chkOuin(i).Checked, 1, 0), _
                                                pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), _
                                                strUpdTime)

            Next i

            ' The whole statement array is handed over in a single call.
            pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
        End Try

    End Sub

#End Region

#Region "サブルーチン"

    '***********************************************************************
    '関数名:  subSetLblPrintNm
    '機能:　　画面帳票番号から帳票名を取得
    '戻り値:  
    '引数:    
    '***********************************************************************
    Private Sub subSetLblPrintNm()

        Try

            ' The label is cleared first, so it stays empty if the lookup fails.
            LblPrintNm.Text = ""
            Dim strErrmsg As String
            Dim strWhere As String

            ' This overwrites the shared pro_srtPrmkey.data_kind, and the new value stays in place
            ' after the method returns.
            pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_gamen_print
            strWhere = "画面帳票番号={0}"
            strWhere = String.Format(strWhere, CInt(pro_srtPrmkey.gmn_prt_no))
            Using dtb As DataTable = pro_clsDb.fncGetTblData(pro_srtPrmkey.data_kind, "", strWhere, "", "", "", clsEnum.e_db_kind.none)

                ' The error box is shown before the throw. The UserException then passes through
                ' the catch blocks here and in subOvrInitBefore, so initialisation stops before
                ' the read.
                If dtb.Rows.Count < 1 Then

                    strErrmsg = "画面帳票番号が画面帳票マスタに登録されていません。" & vbCrLf & "処理を終了します。"

                    MessageBox.Show(strErrmsg, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Throw New UserException(strErrmsg, MessageBoxIcon.Exclamation, -1)

                End If

                ' The report name is taken from the first matching row.
                LblPrintNm.Text = dtb.Rows(0)("画面帳票名")

            End Using

        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    '***********************************************************************
    '関数名:  subSetControlArray
    '機能:　　複数テキストＣＨＫボックスをコントロール配列として使用
    '戻り値:  
    '引数:    
    '備考:      CtrlArrayとしてこの関数内でコントロールを使用します。
    '***********************************************************************
    Private Sub subSetControlArray()

        Try

            ' ReDim with an upper bound of 4 creates elements 0 to 4. Slot 0 is left as Nothing so
            ' that the slot numbers match 出力項目番号.
            ReDim Me.pri_txtOuin(pri_conCtrlCnt)
            ReDim Me.pri_chkOuin(pri_conCtrlCnt)

            Me.pri_txtOuin(1) = Me.TxtOuin1
            Me.pri_txtOuin(2) = Me.TxtOuin2
            Me.pri_txtOuin(3) = Me.TxtOuin3
            Me.pri_txtOuin(4) = Me.TxtOuin4

            Me.pri_chkOuin(1) = Me.ChkOuin1
            Me.pri_chkOuin(2) = Me.ChkOuin2
            Me.pri_chkOuin(3) = Me.ChkOuin3
            Me.pri_chkOuin(4) = Me.ChkOuin4

            ' Every slot starts out visible.
            ReDim Me.pri_blnVisible(pri_conCtrlCnt)
            For i As Integer = 1 To pri_conCtrlCnt
                Me.pri_blnVisible(i) = True
            Next i


        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    '***********************************************************************
    '機能:　　プロパティr/w
    '戻り値:  
    '引数:    
    '***********************************************************************
    '表示・非表示
    Protected Sub subSetVisible(ByVal prm_intIdx As Integer, ByVal prm_blnVisible As Boolean)

        ' An index outside 1 to 4 is ignored without raising an error.
        Try

            'インデックスチェック
            If Not fncChkIdx(prm_intIdx) Then Exit Sub

            '元々非表示の場合内容クリア
            If Not prm_blnVisible Then
                ' Hiding a slot also empties it, so subOvrUpdate still inserts that slot's row,
                ' with '' and 0.
                Me.pri_chkOuin(prm_intIdx).Checked = False
                Me.pri_txtOuin(prm_intIdx).Text = ""
            End If

            Me.pri_chkOuin(prm_intIdx).Visible = prm_blnVisible
            Me.pri_txtOuin(prm_intIdx).Visible = prm_blnVisible

            ' The flag is recorded so that subSetChecked can skip hidden slots.
            Me.pri_blnVisible(prm_intIdx) = prm_blnVisible


        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Protected Sub subSetChecked(ByVal prm_intIdx As Integer, _
                                ByVal prm_blnChecked As Boolean)

        Try

            If Not fncChkIdx(prm_intIdx) Then Exit Sub

            ' Hidden slots ignore this call, so they stay unchecked as subSetVisible left them.
            If Not Me.pri_blnVisible(prm_intIdx) Then Exit Sub

            Me.pri_chkOuin(prm_intIdx).Checked = prm_blnChecked


        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The check box and text box are enabled separately. Visibility is not checked here.
    ''' </summary>
    Protected Sub subSetEnabled(ByVal prm_intIdx As Integer, _
                           ByVal prm_blnEnabled_Chk As Boolean, _
                           ByVal prm_blnEnabled_Txt As Boolean)


        Try

            If Not fncChkIdx(prm_intIdx) Then Exit Sub

            Me.pri_chkOuin(prm_intIdx).Enabled = prm_blnEnabled_Chk
            Me.pri_txtOuin(prm_intIdx).Enabled = prm_blnEnabled_Txt


        Catch exp As clsShard.ThrowException
            exp.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "ファンクション"

    '***********************************************************************
    '関数名:  fncChkIdx
    '機能:　　インデックスのチェック
    '戻り値:  
    '引数:    
    '***********************************************************************
    Private Function fncChkIdx(ByVal prm_intIdx As Integer) As Boolean

        ' Returns True only for 1 to 4, for example False for 0 or 5.
        fncChkIdx = True

        If prm_intIdx < 1 Or prm_intIdx > pri_conCtrlCnt Then fncChkIdx = False

    End Function

#End Region

End Class
