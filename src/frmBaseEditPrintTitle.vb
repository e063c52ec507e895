' This form edits the display title of one report row in the screen-report master, keyed by
' pro_srtPrmkey.gmn_prt_no. Before the screen opens, it puts the report name in the label and
' stops with an error if the number has no master row. It then loads the changed title into the
' text box and keeps the original title for the reset button. The update writes the trimmed text,
' the user name and the update time back with a single UPDATE statement. Each override adds its
' name to a ThrowException path or wraps other exceptions in one.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports System.Timers
Imports ComCalLib.clsShard


Partial Public Class frmBaseEditPrintTitle
    Inherits frmBaseEditOrg

    ''' <summary>
    ''' The screen name is handed to pro_strGmnNm in the constructor, and subSetLblPrintNm uses that
    ''' property as the caption of its error dialog.
    ''' </summary>
    Private pri_strGmnNm As String = "帳票タイトル設定"
    ''' <summary>
    ''' Shared filter template for reading and updating; {0} takes the report number after CInt, so
    ''' number 5 gives "画面帳票番号 = 5 ".
    ''' </summary>
    Private Const pri_strWhere As String = "画面帳票番号 = {0} "
    ''' <summary>
    ''' Holds the original title from the last successful read; it stays empty until subOvrRead
    ''' finds a row.
    ''' </summary>
    Private pri_init_name As String = ""

    Public Sub New()
        InitializeComponent()
        pro_strGmnNm = pri_strGmnNm
    End Sub

    '*********************************************
    '機能：編集画面イベントハンドラを登録する
    '引数：無し
    '戻値：無し
    '*********************************************
    Protected Overrides Sub subOvrAddHandler()

        Try

            'ハンドラを登録する。
            AddHandler txtTitle.TextChanged, AddressOf subEditChanged

        Catch ex As ThrowException
            ' An exception that is already a ThrowException gets this class and method appended to
            ' its path and is rethrown as is, so callers see the full chain; any other exception
            ' is wrapped once below.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' 初期値に戻すボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        ' Copies back the original title captured in subOvrRead; only the text box changes, and
        ' nothing is stored until subOvrUpdate runs.
        txtTitle.Prp_Text = pri_init_name
    End Sub


    ''' <summary>
    ''' 前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        Try

            'ラベル名の設定（帳票名）
            subSetLblPrintNm()
            ' Runs after the label lookup, because that lookup throws when the number is not
            ' registered, so reading happens only for a known report number.
            subOvrRead()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' データ読込み
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()

        Try

            Dim strWhere As String = String.Format(pri_strWhere, CInt(pro_srtPrmkey.gmn_prt_no))

            ' Cleared first so no earlier text remains when the query returns no row.
            txtTitle.Text = ""

            'データを読込む
            Using tbl As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gamen_print, , strWhere)

                ' With no row, the text box stays empty and pri_init_name keeps whatever value it
                ' held before.
                If tbl.Rows.Count > 0 Then

                    '変更帳票タイトルを設定する
                    txtTitle.Prp_Text = tbl.Rows(0)("変更帳票タイトル")
                    ' The master's unchanged title is kept so btnInit can restore it.
                    pri_init_name = tbl.Rows(0)("帳票タイトル")
                End If

            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Protected Overrides Sub subOvrUpdate()

        Try

            '作業用変数宣言
            Dim ii As Integer = -1                  '配列添字
            Dim strToday As String = pro_clsDb.fncGetUpdTime                 '登録・更新日付
            Dim strNm As String = ""
            Dim blnUpdate As Boolean = True
            Dim strWhere As String = String.Format(pri_strWhere, CInt(pro_srtPrmkey.gmn_prt_no))
            Dim strSql() As String = Nothing

            '更新
            ii = ii + 1
            ' ii goes from -1 to 0 before the ReDim, giving a one-element statement array for
            ' fncDbExec.
            ReDim Preserve strSql(ii)
            strSql(ii) = "UPDATE M_画面帳票 "
            strSql(ii) &= "  SET 変更帳票タイトル='{0}'"
            strSql(ii) &= ", 更新ユーザー名='{1}'"
            strSql(ii) &= ", 更新日付='{2}' " & Environment.NewLine
            strSql(ii) &= "WHERE 画面帳票番号={3} " & Environment.NewLine
            ' The title is trimmed and, like the user name, passed through fncStzSql before
            ' substitution; for example "  売上表 " is written as "売上表".
            strSql(ii) = String.Format(strSql(ii), pro_clsDb.fncStzSql(txtTitle.Prp_Text.Trim), pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strToday, CInt(pro_srtPrmkey.gmn_prt_no))

            'SQL文を実行する
            pro_clsDb.fncDbExec(strSql)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

        End Try
    End Sub

    '*********************************************
    '機能：ラベル名の設定（帳票名）
    '引数：無し
    '戻値：無し
    '*********************************************
    Private Sub subSetLblPrintNm()

        Try

            Dim strMsg As String
            LblPrintNm.Text = ""

            ' Sets the kind on the shared key object, where it stays after this method returns.
            pro_srtPrmkey.data_kind = clsEnum.e_data_kind.m_gamen_print
            Dim strWhere As String = "画面帳票番号={0}"
            strWhere = String.Format(strWhere, CInt(pro_srtPrmkey.gmn_prt_no))

            Using tbl As DataTable = pro_clsDb.fncGetTblData(pro_srtPrmkey.data_kind, , strWhere)

                ' With no master row, the error dialog appears and then UserException leaves
                ' through the handlers below, which stops subOvrInitBefore before subOvrRead.
                If tbl.Rows.Count < 1 Then
                    strMsg = "画面帳票番号が画面帳票マスタに登録されていません。" & vbCrLf _
                                & "処理を終了します。"
                    MessageBox.Show(strMsg, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Throw New ComCalLib.UserException(strMsg, MessageBoxIcon.Exclamation, -1)
                End If

                'Gmn_prtマスタの値を取得する
                LblPrintNm.Text = tbl.Rows(0)("画面帳票名")

            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

End Class
