' Provides a panel-style user control base whose font size goes both to its inner pnlPanel and to
' its own Font, starting at size 12 from the constructor. On Load it calls subOvrAddHandler, which
' is empty here and overridable. Any failure there is reported as clsShard.ThrowException carrying
' this type and method name. fncNextCtl moves focus forward through the tab order, descends into
' nested composite controls and skips buttons, as the labelled base does, except that uscShnCode
' is not treated as a composite.
Imports System.ComponentModel
Public Class uscBaseOrgPnl
    Inherits System.Windows.Forms.UserControl

#Region "定数定義"
    '定数
    Protected pro_clsCom As New clsCommon

    ''' <summary>
    ''' Assigned in the constructor, so the inner panel and this control's Font begin at size 12.
    ''' </summary>
    Protected Const pro_conFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12    'ベースのサイズを12で固定
#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '初期値の設定
        Prp_FontSize = pro_conFontSize
    End Sub
#End Region

#Region "プロパティ項目の設定"
    '================================================================================
    '   機能        ：フォントサイズを取得・設定します。
    '   備考        ：・
    '   機能説明    ：
    '================================================================================
    <Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。"), DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Overridable Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return i_intFontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            ' The font is applied before the value is stored, and no size or layout recalculation
            ' follows, unlike the labelled base.
            subSetFontSize(value)
            i_intFontSize = value
            '画面へ反映
            Me.Invalidate()
        End Set
    End Property
    Private i_intFontSize As clsEnum.e_font_size    'フォントサイズ

#End Region

#Region "イベント"
    '================================================================================
    '   機能        ：共通開始処理
    '
    '   機能説明    ：・
    '================================================================================
    Private Sub uscBaseOrgPnl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Handlers are attached on Load, after the constructor, so the controls created in
        ' InitializeComponent already exist.
        Try
            '各コントロールのハンドルを追加
            subOvrAddHandler()
        Catch ex As clsShard.ThrowException
            ' An exception already of this type gets the current type and method name added and is
            ' rethrown with Throw, which keeps its stack trace.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with the original as its inner exception, so callers
            ' of Load only see clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region
    
#Region "イベントハンドラーの追加"
    '================================================================================
    '   機能        ：各コントロールに対してイベントハンドラー追加
    '   
    '   機能説明    ：・
    '   備考        ：・
    '================================================================================
    Protected Overridable Sub subOvrAddHandler()

    End Sub

#End Region


#Region "フォントサイズの設定"
    '================================================================================
    '   機能        ：フォントサイズ設定
    '   
    '   機能説明    ：・フォント関係の設定
    '   備考        ：・
    '================================================================================
    Protected Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        ' The inner panel receives the enum size through its own property. This control's Font is
        ' built separately, using the enum's numeric value as the point size.
        Me.pnlPanel.Prp_FontSize = prm_value
        'UserControl自体のフォントサイズの保存。
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", CSng(prm_value))
    End Sub

#End Region

#Region "親コントロールへ表示する為のメソッド"
    '================================================================================
    '   機能        ：垂直位置移動
    '   
    '   機能説明    ：・
    '   備考        ：・
    '================================================================================
    Public Sub subMoveCtlVcl(ByVal prm_y As Integer)
        With Me
            ' Only the Y coordinate changes; X is taken from the current location.
            .Location = New System.Drawing.Point(.Location.X, prm_y)
        End With
    End Sub
    '================================================================================
    '   機能        ：水平位置移動
    '   
    '   機能説明    ：・
    '   備考        ：・
    '================================================================================
    Public Sub subMoveCtlHzn(ByVal prm_x As Integer)
        With Me
            ' Only the X coordinate changes; Y is taken from the current location.
            .Location = New System.Drawing.Point(prm_x, .Location.Y)
        End With
    End Sub
#End Region

#Region "親コントロールへ処理を返す為のメソッド"
    '================================================================================
    '   機能        ：TABページ移動
    '   
    '   機能説明    ：・
    '   備考        ：・
    '================================================================================
    Public Function fncNextCtl() As Boolean
        ' Returns True when focus comes back to a control with the same Name or to one already
        ' reached, and False once it
        ' stops on a control that is neither a Button nor a btnButton. There is no Try here, so a
        ' Nothing control makes the Name comparison throw to the caller.
        Dim lt_bln              As Boolean = True
        ' Holds the composite most recently entered as a late-bound Object, and stays Nothing
        ' until the walk enters one.
        Dim parent_ctl          As Object = Nothing
        '現在のコントロールを取得
        Dim lt_cur_ctl          As Control = Me.ActiveControl
        Dim old_ctl             As Control = Me.ActiveControl
        Dim lt_visited          As New System.Collections.Generic.List(Of Control)

        '現在のコントロールがuscBaseからの分散コントロールの場合、該当コントロール内に次のコントロールがあるか確認
        Do Until lt_bln = False
            ' The composites here are uscComUnit, uscComDate, uscBaseDate and slcSplitContainer;
            ' for one of these, the walk continues from its focused child.
            If TypeOf lt_cur_ctl Is uscComUnit _
                    OrElse TypeOf lt_cur_ctl Is uscComDate _
                    OrElse TypeOf lt_cur_ctl Is uscBaseDate _
                    OrElse TypeOf lt_cur_ctl Is slcSplitContainer Then
                parent_ctl = lt_cur_ctl
                lt_cur_ctl = parent_ctl.ActiveControl
                old_ctl = lt_cur_ctl
            Else
                '他へ移動ののち、分散コントロールだった場合上記へ
                Me.SelectNextControl(lt_cur_ctl, True, True, True, False)
                ' Before any composite has been entered, the new focus is read from this control
                ' instead of from parent_ctl.
                If IsNothing(parent_ctl) Then
                    lt_cur_ctl = Me.ActiveControl
                Else
                    lt_cur_ctl = parent_ctl.ActiveControl
                    If IsNothing(lt_cur_ctl) Then lt_cur_ctl = Me.ActiveControl
                End If
                ' A composite reached by the move is entered one level, so the repeat and button
                ' tests look at its focused child.
                If TypeOf lt_cur_ctl Is uscComUnit _
                        OrElse TypeOf lt_cur_ctl Is uscComDate _
                        OrElse TypeOf lt_cur_ctl Is uscBaseDate _
                        OrElse TypeOf lt_cur_ctl Is slcSplitContainer Then
                    parent_ctl = lt_cur_ctl
                    lt_cur_ctl = parent_ctl.ActiveControl
                End If
                '1巡した場合
                If old_ctl.Name = lt_cur_ctl.Name OrElse lt_visited.Contains(lt_cur_ctl) Then
                    ' Matching only by Name, so reaching a different control that has the same
                    ' name also counts as a full cycle.
                    Return True
                ElseIf Not (TypeOf lt_cur_ctl Is System.Windows.Forms.Button _
                        OrElse TypeOf lt_cur_ctl Is btnButton) _
                        Then
                    '無効・ボタン以外なら終了
                    lt_bln = False
                End If
                ' The next pass compares against the control just reached and every control
                ' reached before, so a run of buttons ends only on a non-button or a repeat.
                lt_visited.Add(lt_cur_ctl)
                old_ctl = lt_cur_ctl
            End If
        Loop
        ' Reached only after the loop ends on a control that is neither a Button nor a btnButton.
        Return False
    End Function
#End Region

End Class
