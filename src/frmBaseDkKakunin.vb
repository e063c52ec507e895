''' <summary>
''' Confirmation dialog that reads its input from the inherited pro_srtPrmkey and writes the user's
''' choice back into that same object before closing. During subOvrInitBefore it reads the save kind
''' and delete flag from the key array and relabels btnExecute when deletion is flagged. The skip
''' button, execute and close paths each store a different clsEnum.e_dk_kakunin result and then call
''' subOvrFormClose. Errors are rethrown as clsShard.ThrowException with this method appended to the
''' path.
''' </summary>
Public Class frmBaseDkKakunin
    ''' <summary>
    ''' Screen name copied into the inherited pro_strGmnNm by the constructor.
    ''' </summary>
    Private pri_strGmnNm As String = "再利用確認"

    '再利用区分
    Private priSaveKind As clsEnum.e_save_kind

    '削除フラグ
    Private priDelFlg As Boolean

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.pro_strGmnNm = Me.pri_strGmnNm
    End Sub
    ''' <summary>
    ''' スキップボタン選択
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnKakuninSkip_Click(sender As System.Object, e As System.EventArgs) Handles btnKakuninSkip.Click
        ' The result must be stored before subOvrFormClose so the caller can read which button
        ' ended the dialog.
        pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_skip)
        Call subOvrFormClose()
    End Sub
    ''' <summary>
    ''' 初期化前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try


            'データキーをローカル変数に入れる
            Dim intBtn As Integer = 0
            Dim intBMNNum As Integer = 0
            Dim intDepartmentCode As Integer = 0
            Dim intSystemCode As Integer = 0
            Dim intKanrenNo As Integer = 0
            Dim strCautionMsg As String = ""

            ' Elements 0 and 1 are read for every save kind, with implicit conversion to the enum
            ' and to Boolean. A missing or unconvertible element throws and is wrapped by the
            ' handlers below.
            priSaveKind = pro_srtPrmkey.prm_ary_key(0)
            priDelFlg = pro_srtPrmkey.prm_ary_key(1)

            '削除フラグがONの場合実行ボタンを削除表示にする
            If priDelFlg = True Then
                ' Only the caption changes; subOvrExecute still reports dk_exec whether or not the
                ' delete flag is set.
                btnExecute.Text = "削　除"
            End If


            Select Case priSaveKind
                Case 20
                    ' Only kind 20 reads elements 2 to 7. Kinds 40, 30, 32 and any other kind read
                    ' nothing beyond elements 0 and 1.
                    intBtn = pro_srtPrmkey.prm_ary_key(2)
                    intBMNNum = pro_srtPrmkey.prm_ary_key(3)
                    intDepartmentCode = pro_srtPrmkey.prm_ary_key(4)
                    intSystemCode = pro_srtPrmkey.prm_ary_key(5)
                    intKanrenNo = pro_srtPrmkey.prm_ary_key(6)
                    strCautionMsg = pro_srtPrmkey.prm_ary_key(7)

                Case 40
                Case 30
                Case 32

            End Select

        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's path and rethrows the same object.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Other exceptions are wrapped with the original exception as the inner one.
            Throw (New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, ""))
        End Try

    End Sub

    ''' <summary>
    ''' 上書用 btnExecute ON
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrExecute()
        Try
            pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_exec)
            Call subOvrFormClose()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw (New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, ""))
        End Try
    End Sub
    ''' <summary>
    ''' フォームを閉じる時に止める処理をする。
    ''' (閉じるボタンのタイミング)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrFormCloseMain()

        Try
            ' Closing the form reports dk_stop, which the caller can tell apart from dk_skip and
            ' dk_exec.
            pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_stop)
            Call subOvrFormClose()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw (New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, ""))
        End Try
    End Sub
End Class
