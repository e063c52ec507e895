' A WinForms check box that draws a dotted black border around itself and can set its checked
' state from a database row when it is initialised. Callers set Prp_ChkKind and then call
' subSetInit. subCreateChk picks a column for that kind, and fncSetChkData reads the first fetched
' row and writes the value through Prp_Checked, which also repaints. The focus events keep
' pri_focus current so that OnPaint can decide whether to draw the border. Check changes are
' raised again as evtCheckedChanged with the new state.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports ComCalLib.clsShard

Public Class chkCheckBox
    Inherits System.Windows.Forms.CheckBox

#Region "定数"
    Private Const pri_conChecked As Boolean = False
    Private Const pri_conBorderLineVisible As Boolean = False
    ''' <summary>
    ''' The default kind any matches no Case in subCreateChk, so subSetInit leaves the check state
    ''' untouched unless the kind is changed first.
    ''' </summary>
    Private Const pri_conChkKind As clsEnum.e_chk_kind = clsEnum.e_chk_kind.any
#End Region

#Region "変数"
    ''' <summary>
    ''' Set by GotFocus and cleared by LostFocus, and read only by OnPaint.
    ''' </summary>
    Private pri_focus As Boolean     'フォーカス表示
#End Region

#Region "イベント"
    ''' <summary>
    ''' Raised from the base CheckedChanged handler, so it fires for user clicks and for each
    ''' Prp_Checked assignment that changes the state.
    ''' </summary>
    Public Event evtCheckedChanged(ByVal prm_blnChecked As Boolean)
#End Region

#Region "独自プロパティ"
    Private _Prp_Checked As Boolean
    Private _Prp_BorderLineVisible As Boolean
    Private _Prp_ChkKind As clsEnum.e_chk_kind
#End Region

#Region "生成・破棄"
    Public Sub New()
        MyBase.New()

        pri_focus = False
        ' Goes through the property setter, so the base Checked is set to False and the control is
        ' invalidated during construction.
        Me.Prp_Checked = pri_conChecked
        Me.Prp_ChkKind = pri_conChkKind
    End Sub
#End Region

#Region "イベント"
    Private Sub chkCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.CheckedChanged
        RaiseEvent evtCheckedChanged(Me.Checked)

    End Sub

    Private Sub chkCheckBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        pri_focus = True
    End Sub
    Private Sub chkCheckBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        pri_focus = False
    End Sub

#End Region

#Region "プロパティ"
    ''' <summary>
    ''' チェックボックスのチェック状態を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("チェックボックスのチェック状態を取得します。")> _
    <System.ComponentModel.DefaultValue(pri_conChecked)> _
    Public Property Prp_Checked() As Boolean
        Get
            Return MyBase.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the base Checked first raises CheckedChanged, and so evtCheckedChanged,
            ' before the field is stored and the repaint is requested.
            MyBase.Checked = Value
            _Prp_Checked = Value
            ' Makes OnPaint run again so the border is redrawn.
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' オプションのみ表示の場合に、フォーカスを設定するかの設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(pri_conBorderLineVisible)> _
    <System.ComponentModel.Description("オプションのみ表示の場合に、フォーカスを設定するかの設定")> _
    Public Property Prp_BoderLineVisible() As Boolean
        Get
            Return _Prp_BorderLineVisible
        End Get
        Set(ByVal Value As Boolean)
            _Prp_BorderLineVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' チェックボックスの種類を取得・設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("チェックボックスの種類を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conChkKind)> _
    Public Property Prp_ChkKind() As clsEnum.e_chk_kind
        Get
            Return _Prp_ChkKind
        End Get
        Set(ByVal Value As clsEnum.e_chk_kind)
            _Prp_ChkKind = Value
        End Set
    End Property
#End Region

#Region "オーバーライド"

#End Region

#Region "サブルーチン"
    ''' <summary>
    ''' コントロールの枠線を設定する
    ''' </summary>
    ''' <param name="pe"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        MyBase.OnPaint(pe)

        ' The border is drawn in every case except when Prp_BoderLineVisible is True and the
        ' control has focus. With the property at its default False, the dotted border always
        ' shows.
        If Me._Prp_BorderLineVisible = True And pri_focus = True Then
        Else
            Dim lPen As Pen = Nothing

            ' Width - 1 and Height - 1 keep the right and bottom edges inside the control, so a
            ' 100x20 control gets a rectangle from (0,0) to (99,19). The Finally block disposes
            ' the pen even if drawing throws.
            Try
                'ペンを作成（黒色）
                'ドット破線にする
                lPen = New Pen(Color.Black, 0.5)
                lPen.DashStyle = Drawing.Drawing2D.DashStyle.Dot
                '枠線を描く
                pe.Graphics.DrawRectangle(lPen, 0, 0, Me.Width - 1, Me.Height - 1)
            Finally
                'リソースを解放する
                If lPen IsNot Nothing Then
                    lPen.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' フォントの大きさを変更します
    ''' </summary>
    ''' <param name="prm_Value">フォントサイズ(clsEnumのe_font_size参照)</param>
    ''' <remarks></remarks>
    Public Sub subSetFontSize(ByVal prm_Value As clsEnum.e_font_size)
        ' Builds a new Font that keeps the family and style, using the enum's numeric value
        ' directly as the em size in points.
        Me.Font = New System.Drawing.Font(Me.Font.FontFamily, prm_Value, Me.Font.Style)
    End Sub

    ''' <summary>
    ''' コントロール位置移動
    ''' </summary>
    ''' <param name="prm_y"></param>
    ''' <remarks></remarks>
    Public Sub subMoveCtlVcl(ByVal prm_y As Integer)
        ' Only Y changes; X is kept from the current location. subMoveCtlHzn below does the
        ' reverse.
        Me.Location = New System.Drawing.Point(Me.Location.X, prm_y)
    End Sub
    Public Sub subMoveCtlHzn(ByVal prm_x As Integer)
        Me.Location = New System.Drawing.Point(prm_x, Me.Location.Y)
    End Sub

#End Region

#Region "関数"
    ''' <summary>
    ''' Must be called after Prp_ChkKind is set, because subCreateChk chooses what to load from that
    ''' kind.
    ''' </summary>
    Public Sub subSetInit(ByVal prm_Key As srtPrmKey)
        '初期化処理
        Call subCreateChk(prm_Key)

    End Sub
    ''' <summary>
    ''' チェックボックス初期化処理呼び出し
    ''' 	  									
    '''</summary>
    '''<returns></returns>
    '''<remarks>
    '''</remarks>
    Private Sub subCreateChk(ByVal prm_Key As srtPrmKey)

        '2014/02/24　初期値追加
        Select Case Me.Prp_ChkKind
            Case clsEnum.e_chk_kind.alrmark
                ' Reads the アレルギー表示 column from the m_system data with no filter and parses it as
                ' smallint, so 1 checks the box and any other integer clears it.
                Call fncSetChkData(clsEnum.e_data_kind.m_system, "アレルギー表示", , "smallint")

        End Select

    End Sub

    ''' <summary>
    ''' チェックボックスのデータ設定(データなしの場合はデフォルト値に設定)処理
    ''' 	  									
    '''</summary>
    '''<returns>プロパティに設定した値</returns>
    '''<remarks>
    '''</remarks>
    Private Function fncSetChkData(ByVal prm_gyoumu_kind As ComCalLib.clsEnum.e_data_kind, ByVal prm_strItemVal As String, _
                                   Optional ByVal prm_strWhere As String = "", Optional ByVal prm_strType As String = "boolean") As Boolean
        Dim blnRet As Boolean

        Try
            blnRet = False

            Dim objDBMain As New clsDbMain

            Dim dtSystemMasta As DataTable

            Dim intChk As Integer

            ' Clearing first means the box ends up unchecked when no rows come back or when
            ' parsing throws.
            Me.Prp_Checked = False       '初期設定

            'システムマスタから必要なデータを取得
            dtSystemMasta = objDBMain.fncGetTblData(prm_gyoumu_kind, "", prm_strWhere, "", "", "", clsEnum.e_db_kind.RSCV4)

            ' Using disposes the table once the first row has been read.
            Using dtSystemMasta
                If dtSystemMasta.Rows.Count > 0 Then
                    ' prm_strType chooses the parsing. An unmatched type still returns True but
                    ' leaves the box unchecked.
                    Select Case prm_strType
                        Case "smallint"
                            ' Only row 0 is read, and a non-numeric value makes Integer.Parse
                            ' throw; the exception is then wrapped below.
                            intChk = Integer.Parse(CStr(dtSystemMasta.Rows(0).Item(prm_strItemVal)))

                            ' For example, a stored 1 gives True, while 0 or 2 give False.
                            Me.Prp_Checked = IIf(intChk = 1, True, False)     'DBは1:True/0:False

                        Case "boolean"
                            ' Boolean.Parse accepts only True or False text, ignoring case, so a
                            ' stored 1 throws here.
                            Me.Prp_Checked = Boolean.Parse(CStr(dtSystemMasta.Rows(0).Item(prm_strItemVal)))
                    End Select

                    ' True means a row was found, whether or not prm_strType matched a Case.
                    blnRet = True
                End If

            End Using

            Return blnRet

        Catch ex As clsShard.ThrowException
            ' An error that is already a ThrowException is passed to subAddKeiro with this
            ' method's type and name, then rethrown unchanged.
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException with its message, the original as
            ' the inner exception, and this method's type and name.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "WndProcオーバーライド"

#End Region

End Class
