' Provides a labelled user control base: its title label sits in the first pane of slcPanel, and
' its overall font size switches between the 12 and 14 enum sizes. Setting Prp_FontSize applies
' the font through the overridable subSetFontSize. subSetBaseSize then recomputes the splitter
' position, the top padding and the control's own size. subSetSplitterDistance also runs on every
' Resize and whenever the label is shown or hidden, reading i_VisibleLabel and the current size.
' fncNextCtl moves focus forward, descends into nested composite controls and skips buttons.
Imports System.ComponentModel
Public Class uscBaseOrg
    Inherits System.Windows.Forms.UserControl

#Region "定数・変数定義"
    '初期値
    Private Const pri_conLblTitle As String = "共通ラベル"                 'ラベルタイトル
    Private Const pri_conVisibleLabel As Boolean = True                     '表示／非表示
    ''' <summary>
    ''' Passed to the title label as its own font size, separate from the enum size that drives the
    ''' rest of the control.
    ''' </summary>
    Private Const pri_conLblFontSize As Single = 12                         'ラベルフォントサイズ

    '高さ
    Protected pro_intRowHeight12 As Integer = 26                            '1行の高さ(フォントサイズ12)
    ''' <summary>
    ''' Row height plus Panel1's top padding gives the control height in subSetBaseSize, for example
    ''' 28 + 12 = 40 at size 14 when the pane has padding.
    ''' </summary>
    Protected pro_intRowHeight14 As Integer = 28                            '1行の高さ(フォントサイズ14)
    Protected pro_intPadding12 As Integer = 8                               'スペーサー他余白(フォントサイズ12)
    Protected pro_intPadding14 As Integer = 12                              'スペーサー他余白(フォントサイズ14)

    ''' <summary>
    ''' Assigned in the constructor, so every instance starts at size 12 until a caller or the
    ''' designer sets Prp_FontSize.
    ''' </summary>
    Protected Const pro_conFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12    'ベースのサイズを12で固定
    Protected pro_clsCom As New clsCommon                                                       'フォントサイズ設定用
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Prp_VisibleLabel is set before Prp_FontSize, so the splitter calculation inside the font
    ''' size setter already sees the label's visibility. When the visibility setter runs,
    ''' Prp_FontSize still holds the enum's default value.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '初期値の設定
        Prp_LblTitle = pri_conLblTitle
        Prp_VisibleLabel = pri_conVisibleLabel
        Prp_LblFontSize = pri_conLblFontSize
        ' Runs subSetFontSize and then subSetBaseSize, which resizes the whole control starting
        ' from its designer width.
        Prp_FontSize = pro_conFontSize
    End Sub
#End Region

#Region "プロパティ項目の設定"
    '================================================================================
    '   機能        ：ラベルタイトルを取得・設定します。
    '   備考　　　　：・
    '   機能説明    ：
    '================================================================================
    <Description("ラベルタイトルを取得・設定します。"), DefaultValue("共通ラベル")> _
    Public Property Prp_LblTitle() As String
        Get
            Return i_lblTitle
        End Get
        Set(ByVal value As String)
            Me.lblTitle.Text = value
            i_lblTitle = value
            '画面へ反映
            Me.Invalidate()
        End Set
    End Property
    Private i_lblTitle As String         'ラベルタイトル

    '================================================================================
    '   機能        ：タイトルラベルの表示／非表示を取得・設定します。
    '   備考        ：・
    '   機能説明    ：
    '================================================================================
    <Description("タイトルラベルの表示／非表示を取得・設定します。"), DefaultValue(True)> _
    Public Property Prp_VisibleLabel() As Boolean
        Get
            Return i_VisibleLabel
        End Get
        Set(ByVal value As Boolean)
            ' Stored before subSetSplitterDistance runs, because that method reads i_VisibleLabel
            ' directly to choose a split of 0 or 125/140.
            i_VisibleLabel = value
            '変更した初期値をVisibleに代入
            Me.lblTitle.Visible = value
            '分割エリアの設定
            subSetSplitterDistance()
            '画面へ反映
            Me.Invalidate()
        End Set
    End Property
    Private i_VisibleLabel As Boolean   '表示／非表示

    '================================================================================
    '   機能        ：ラベルフォントサイズを取得・設定します。
    '   備考        ：・
    '   機能説明    ：
    '================================================================================
    <Description("ラベルフォントサイズを取得・設定します。"), DefaultValue(pri_conLblFontSize)> _
    Public Property Prp_LblFontSize() As Single
        Get
            Return i_LblFontSize
        End Get
        Set(ByVal value As Single)
            ' Only the title label's font changes here; the split and the control size are not
            ' recalculated.
            Me.lblTitle.Prp_FontSize = value
            i_LblFontSize = value
            '画面へ反映
            Me.Invalidate()
        End Set
    End Property
    Private i_LblFontSize As Single                 'ラベルフォントサイズ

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
            ' subSetFontSize runs before the new value is stored, so inside it and any override
            ' Prp_FontSize still returns the previous size. subSetBaseSize runs afterwards and
            ' sees the new size.
            subSetFontSize(value)
            i_intFontSize = value
            'サイズの再設定
            subSetBaseSize()
            '画面へ反映
            Me.Invalidate()
        End Set
    End Property
    Private i_intFontSize As clsEnum.e_font_size    'フォントサイズ
    ''' <summary>
    ''' Starts at the enum's zero value, so unless that equals the size being set, the first
    ''' subSetBaseSize call scales the width; later calls with an unchanged size keep it.
    ''' </summary>
    Private i_ScaledFontSize As clsEnum.e_font_size 'Size the current width was last scaled for

#End Region

#Region "イベント処理"
    ''' <summary>
    ''' Every resize resets the split, including the resize caused when subSetBaseSize assigns Size.
    ''' </summary>
    Private Sub uscComOrg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        subSetSplitterDistance()
    End Sub

#End Region

#Region "フォントサイズの設定"
    '================================================================================
    '   機能        ：フォントサイズ変更
    '   引数        ：prm_value     フォントサイズ列挙体
    '   戻値        ：
    '   機能説明    ：フォントサイズの変更を行います。
    '               ：│サイズの再設定は、呼び元で行われます。
    '
    '   備考        ：・
    '================================================================================
    Protected Sub subSetFontSizeEx(ByVal prm_value As clsEnum.e_font_size)
        '全体サイズ
        With slcPanel
            ' Unlike subSetFontSize, only the split container's font changes here; the control's
            ' own Font and the label height are left as they are.
            .Font = New System.Drawing.Font("ＭＳ ゴシック", CSng(prm_value))
        End With
    End Sub
    '================================================================================
    '   機能        ：フォントサイズ設定
    '   引数        ：なし
    '   戻値        ：なし
    '   機能説明    ：フォント関係の設定
    '   備考        ：・
    '================================================================================
    Protected Overridable Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        '全体サイズ
        With slcPanel
            ' The enum's numeric value is used directly as the point size, and a value of 0 or
            ' less would make the Font constructor throw. After the font is set, the label height
            ' is fixed at 26 for both sizes.
            .Font = New System.Drawing.Font("ＭＳ ゴシック", CSng(prm_value))
        End With
        'UserControl自体のフォントサイズの保存。
        Me.Font = slcPanel.Font
        'タイトルサイズ
        Me.lblTitle.Size = New System.Drawing.Size(Me.lblTitle.Width, 26)
    End Sub

    '================================================================================
    '   機能        ：スプリッター/スペーサー/Padding設定
    '   引数        ：prm_intPanelSize  (省略可)パネル幅が決まる前に処理する場合
    '               ：│指定のない場合:Thisから計算
    '   戻値        ：
    '   機能説明    ：フォントサイズに応じて、スプリッターや他の余白を変更します。
    '               ：│サイズの再設定は、呼び元で行われます。
    '
    '   備考        ：・
    '================================================================================
    Protected Sub subSetBaseSize(Optional ByVal prm_intPanelSize As Integer = 0)
        'スプリッター設定
        subSetSplitterDistance()
        'スペーサーの設定
        If slcPanel.Panel1.Padding.Top > 0 Then
            ' Padding is replaced only when Panel1 already has some top padding, so a pane
            ' designed with none keeps none, and the height below is then the bare row height of
            ' 26 or 28.
            slcPanel.Panel1.Padding = New Padding(0, If(Me.Prp_FontSize = clsEnum.e_font_size.fontsize_14, pro_intPadding14, pro_intPadding12), 0, 0)
        End If
        'ベースサイズの再設定 (現在のサイズを元に計算)
        Dim dblSize As Single = If(Prp_FontSize = clsEnum.e_font_size.fontsize_12, 0.87, 1.17)
        ' The current width already fits a size it was last scaled for, so it is kept as it is.
        If prm_intPanelSize <= 0 AndAlso Prp_FontSize = i_ScaledFontSize Then dblSize = 1
        ' Recorded before the size is applied, so a later call with the same size and no panel
        ' width leaves the width alone.
        i_ScaledFontSize = Prp_FontSize
        ' At size 12 with padding this is 26 + 8 = 34.
        Dim intHeight As Integer = If(Prp_FontSize = clsEnum.e_font_size.fontsize_12, pro_intRowHeight12, pro_intRowHeight14) + slcPanel.Panel1.Padding.Top
        ' Measured after subSetSplitterDistance has moved the split. Switching from 12 to 14 on an
        ' 851-wide control gives (851 - 140) × 1.17 = 831.87, and the new width 140 + 831.87
        ' rounds to 972. A given prm_intPanelSize is always scaled: 500 at size 12 gives 125 + 435
        ' = 560.
        Dim sngWidth As Single = If(prm_intPanelSize > 0, prm_intPanelSize, Me.Width - Me.slcPanel.SplitterDistance) * dblSize
        With Me
            ' CInt rounds to the nearest integer, so 125 + 726.45 gives 851. The width is taken
            ' from the current size, so the factor is applied only when the size changes.
            .Size = New System.Drawing.Size(CInt(.slcPanel.SplitterDistance + sngWidth), intHeight)
        End With

    End Sub
    '================================================================================
    '   機能        ：スプリッターの設定
    '   引数        ：
    '   戻値        ：
    '   機能説明    ：スプリッター及びラベルサイズの設定
    '
    '   備考        ：・
    '================================================================================
    Protected Sub subSetSplitterDistance()
        ' Stays 0 when the label is hidden, so the first pane gets no width.
        Dim intWidth As Integer = 0
        'VisibleLabelの値で表示領域を変更
        If Me.i_VisibleLabel Then
            ' 140 at size 14 and 125 for any other size.
            intWidth = If(Me.Prp_FontSize = clsEnum.e_font_size.fontsize_14, 140, 125)
        End If
        With slcPanel
            ' The minimum and the distance get the same value, so the first pane is held at
            ' exactly the label area width.
            .Panel1MinSize = intWidth
            .SplitterDistance = intWidth
            ' The label is 5 narrower than its pane: 120 at size 12 and 135 at size 14.
            lblTitle.Width = intWidth - 5
        End With
    End Sub
    '================================================================================
    '   機能        ：ラベル幅を取得
    '   引数        ：なし
    '   戻値        ：整数型    Panel1の左マージンを含む、ラベルの幅を返します。
    '                          ラベルが非表示の場合、0が返ります。
    '   機能説明    ：
    '
    '   備考        ：・
    '================================================================================
    Protected Function fncGetLblWidth() As Integer
        ' Reports the label width rather than the split, so a visible label at size 12 gives 120.
        ' A hidden label gives 0 whatever lblTitle.Width holds.
        Return If(Me.Prp_VisibleLabel, Me.lblTitle.Width, 0)
    End Function

#End Region

#Region "親コントロールへ表示する為のメソッド"
    '================================================================================
    '   機能        ：垂直位置移動
    '   引数        ：   prm_y      int型   設定するY座標を指定する。
    '   戻値        ：なし
    '   機能説明    ：
    '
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
    '   引数        ：   prm_x      int型   設定するX座標を指定する。
    '   戻値        ：なし
    '   機能説明    ：
    '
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
    '   引数        ：なし
    '   戻値        ：bln型     してＯＫだが移動なしの場合Falseを返す
    '   機能説明    ：
    '
    '   備考        ：・
    '================================================================================
    Public Function fncNextCtl() As Boolean
        ' Cleared only when focus settles on a control that is not a button, which ends the loop
        ' and leads to Return False.
        Dim lt_bln              As Boolean = True
        ' Declared as Object, so ActiveControl on it is resolved at run time through late binding.
        ' It holds the composite control most recently entered.
        Dim parent_ctl          As Object = Nothing
        '現在のコントロールを取得
        Dim lt_cur_ctl          As Control = Me.ActiveControl
        Dim old_ctl             As Control = Me.ActiveControl
        ' Collects every control reached after a move; together with old_ctl it detects that the
        ' tab order has come back round.
        Dim lt_visited          As New System.Collections.Generic.List(Of Control)

        '現在のコントロールがuscHzからの分散コントロールの場合、該当コントロール内に次のコントロールがあるか確認
        Do Until lt_bln = False
            ' For one of these composite controls the walk continues from its active child, which
            ' also becomes the reference point for detecting a full cycle.
            If TypeOf lt_cur_ctl Is uscComUnit _
                    OrElse TypeOf lt_cur_ctl Is uscComDate _
                    OrElse TypeOf lt_cur_ctl Is uscShnCode _
                    OrElse TypeOf lt_cur_ctl Is uscBaseDate _
                    OrElse TypeOf lt_cur_ctl Is slcSplitContainer Then
                parent_ctl = lt_cur_ctl
                lt_cur_ctl = parent_ctl.ActiveControl
                old_ctl = lt_cur_ctl
            Else
                '他へ移動ののち、分散コントロールだった場合上記へ
                Me.SelectNextControl(lt_cur_ctl, True, True, True, False)
                ' Reads the focused child of the last composite entered, falling back to this
                ' control's active control when there is none.
                lt_cur_ctl = parent_ctl.ActiveControl
                If IsNothing(lt_cur_ctl) Then lt_cur_ctl = Me.ActiveControl
                ' A newly reached composite is entered one level, so the checks below look at its
                ' focused child.
                If TypeOf lt_cur_ctl Is uscComUnit _
                        OrElse TypeOf lt_cur_ctl Is uscComDate _
                        OrElse TypeOf lt_cur_ctl Is uscShnCode _
                        OrElse TypeOf lt_cur_ctl Is uscBaseDate _
                        OrElse TypeOf lt_cur_ctl Is slcSplitContainer Then
                    parent_ctl = lt_cur_ctl
                    lt_cur_ctl = parent_ctl.ActiveControl
                End If
                ' Any exception in these comparisons, for example when no control is focused, ends
                ' the search with False.
                Try
                    '1巡した場合
                    If old_ctl.Name = lt_cur_ctl.Name OrElse lt_visited.Contains(lt_cur_ctl) Then
                        ' Coming back to the starting name or to a control already visited means
                        ' the walk has gone round, which is reported as True.
                        Return True
                    ElseIf Not (TypeOf lt_cur_ctl Is System.Windows.Forms.Button _
                            OrElse TypeOf lt_cur_ctl Is btnButton) _
                            Then
                        '無効・ボタン以外なら終了
                        lt_bln = False
                    End If
                Catch ex As Exception
                    Return False
                End Try
                ' Buttons are skipped: they are recorded, and the next pass moves on from them.
                lt_visited.Add(lt_cur_ctl)
                old_ctl = lt_cur_ctl
            End If
        Loop
        ' Reached only after the loop ends on a control that is not a button.
        Return False
    End Function
#End Region

End Class
