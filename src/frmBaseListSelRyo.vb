''' <summary>
''' List-selection form whose choice is made by the uscRyoriSel control instead of the inherited
''' grid: on load it hides spdList and starts the control from the current pro_srtPrmkey, and when
''' the control raises evtRyoriSelect the key it supplies becomes pro_srtPrmkey and the form closes.
''' </summary>
Public Class frmBaseListSelRyo
    Inherits frmBaseListSelOrg

    'フォーム名
    Private pri_strGmnNm As String = "料理選択一覧"

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' The screen name is handed to the inherited pro_strGmnNm after the designer setup.
        pro_strGmnNm = pri_strGmnNm

    End Sub

#Region "プロパティ"
#End Region

#Region "イベント"

    ''****************************************************************************************************************************************
    ''機能     :イベント処理 料理選択
    ''****************************************************************************************************************************************
    Protected Overridable Sub uscRyoriSel_evtRyoriSelect(ByVal prm_Key As clsShard.srtPrmKey) Handles uscRyoriSel.evtRyoriSelect
        Try
            ' The key raised by uscRyoriSel becomes pro_srtPrmkey, so its selection fields, not
            ' ones built from a grid row, are what the form holds when it closes.
            pro_srtPrmkey = prm_Key
            ' Errors are shown here rather than rethrown since this is an event handler, and the
            ' cursor is reset afterwards.
            subOvrFormClose()
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            exThrow.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

#End Region

#Region "初期処理"

    ''****************************************************************************************************************************************
    ''機能     :初期表示処理  一番初めに発生するイベント ロード時処理 FORMLOAD
    ''****************************************************************************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        ' Replaces the base load step without calling it, so the form is not disabled and
        ' subOvrInitSet and subOvrRead do not run; instead the grid is hidden and uscRyoriSel is
        ' started with pro_srtPrmkey and two zero arguments.
        Try

            spdList.Visible = False
            uscRyoriSel.subSetInit(pro_srtPrmkey, 0, 0)

        Catch ex As clsShard.ThrowException     '継承元で発生したエラーをキャッチしスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                   'その他のエラーをキャッチしスロー
            Dim exThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw exThrow
        End Try
    End Sub


#End Region

End Class
