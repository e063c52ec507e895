' Shows the text passed in through the parameter key in a textbox for editing, then writes the
' edited text back and closes the form. The base class calls these overridden hooks.
' subOvrInitBefore fills the textbox and sets the offsets that subOvrInitLocation adds when
' placing the form. Each hook adds its own type and method name to an existing
' clsShard.ThrowException, or wraps any other exception in a new one.
Imports System.Reflection

Public Class frmBaseThoriSijiSet
    ''' <summary>画面タイトル</summary>
    Private pri_strGmnNm As String = "調理指示設定"
    ''' <summary>戻り値の論理座標x位置。</summary>
    ''' <remarks>この変数は「subOvrInitLocation」処理で使用されている。</remarks>
    Protected pro_intLocX As Integer
    ''' <summary>戻り値の論理座標y位置。</summary>
    ''' <remarks>この変数は「subOvrInitLocation」処理で使用されている。</remarks>
    Protected pro_intLocY As Integer


#Region "初期処理2(画面初期設定)"
    ''' <summary>初期処理2(画面初期設定)</summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ' タイトル設定
        pro_strGmnNm = pri_strGmnNm
        ' 画面名
        subGmnNmSet(pro_strGmnNm, False)

    End Sub
#End Region

    ''' <summary>事前処理</summary>
    ''' <remarks>実行処理前に行う処理</remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try

            '共通クラス
            Dim clsCmn As New clsCommon
            '実行ボタンイメージセット
            clsCmn.subSetIconBtn(Me.btnExecute, My.Resources.set1, 3)
            '引き渡された調理指示文の表示
            Me.txtThourisiji.Text = pro_srtPrmkey.prm_ary_key(0)

            'テキストボックスへフォーカスセット 
            Me.txtThourisiji.Focus()
            ' The X offset is added to the computed X, so -82 moves the form 82 pixels left. It is
            ' zero until this line runs.
            pro_intLocX = -82
            ' The Y offset is added to the vertically centred Y, moving the form 35 pixels down.
            pro_intLocY = 35
        Catch ex As clsShard.ThrowException
            ' Records this method on the exception's route, then rethrows it unchanged so the
            ' stack trace is kept.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Wraps the exception, keeping its message and the original as the inner exception.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#Region "パラメータセット後処理(モーダレスで値を返す場合)"
    ''' <summary>実行処理</summary>
    ''' <remarks>実行処理</remarks>
    Protected Overrides Sub subOvrExecuteMain()
        Try
            'パラメタセット
            Me.pro_srtPrmkey.selected = True
            ' Stores the textbox text exactly as entered, including an empty string.
            Me.pro_srtPrmkey.subSetPrmKey(Me.txtThourisiji.Text)

            'このフォームを閉じる
            Me.subOvrFormClose()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "画面座標初期処理"
    ''' <summary> 画面座標初期処理</summary>
    Protected Overrides Sub subOvrInitLocation()
        Try
            '画面の座標二分割ために取得する（スクリーンの解像度は二分割）、taskbar領域含む（work area指定だとtaskbar領域含まない）
            Dim sizeSystem As Size = New Size(System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width, System.Windows.Forms.SystemInformation.WorkingArea.Height)
            ' プライマリスクリーンのサイズ
            Dim screen_width As Integer = (sizeSystem.Width - pro_srtPrmkey.org_gmn_size.Width) / 2
            ' The width comes from the full monitor and the height from the working area. For
            ' example, take a monitor 1920 wide, an original screen 1000 wide and this form 400
            ' wide. screen_width is (1920-1000)/2 = 460, and X is 460+600-82 = 978. The form's
            ' right edge then sits 82 pixels left of the original screen's right edge.
            Dim screen_height As Integer = (sizeSystem.Height - pro_srtPrmkey.org_gmn_size.Height) / 2

            ' 表示座標
            Me.Location = New Point(screen_width + (pro_srtPrmkey.org_gmn_size.Width - Me.Width) + pro_intLocX, CInt((sizeSystem.Height - Me.Height) / 2) + pro_intLocY)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in the same way as in the other hooks.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region


End Class
