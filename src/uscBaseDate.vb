''' <summary>
''' A date-entry control in which year, month and day sit in three numeric boxes (nudYText,
''' nudMText, nudDText), each with a separate spinner (nudY, nudM, nudD), alongside a weekday label,
''' lblWareki and a list button. _Prp_Date is the single store. Its setter clamps to
''' Prp_MinDate/Prp_MaxDate and writes year, month and day back into the boxes while pri_blnLoadFlg
''' is True, so the ValueChanged handlers ignore those writes. Typing, losing focus and spinning all
''' route back through Prp_Date, and the typing and spinning paths then raise evtYmdChanged.
''' pri_blnLoadFlg starts True, so the handlers stay inert until subSetInit, subSetLoadFlg or any
''' Prp_Date assignment clears it; subSetInit also loads the holiday table that colours the weekday
''' label.
''' </summary>
Public Class uscBaseDate

#Region " メンバ変数定義 "
    '型宣言
    Private pri_type As System.Type
    'プライマリキー構造体
    Private pri_srtPrmkey As clsShard.srtPrmKey

    '汎用クラス
    Private pri_clsCom As New clsCommon
    'Date関連クラス
    Private pri_clsDate As New clsDate
    'ロード時にイベントをスキップするフラグ
    Private pri_blnLoadFlg As Boolean = True
    '休日一覧データテーブル
    Private pri_holiday As DataTable
    '各パーツの開始ポジション
    Private pri_start_xpos As Integer

#End Region

#Region " コンスト定義 "
    '========================================
    'コンスト定義
    '========================================
    Private Const pri_conVisibleTo As Boolean = True
    ''' <summary>
    ''' Defaults that the constructor pushes through the property setters, so their side effects
    ''' (layout, fonts, captions) run once at creation; the DefaultValue attributes on those
    ''' properties repeat the same values.
    ''' </summary>
    Private Const pri_conVisibleWeek As Boolean = True
    Private Const pri_conVisibleListBtn As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conFmtYmd As clsEnum.e_ymd_kind = clsEnum.e_ymd_kind.yyyymmdd
    Private Const pri_conVisibleWareki As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conGenan As Boolean = False
    Private Const pri_conFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12
    ' 日付範囲
    Private Const pri_conMaxDate As String = "2030/12/31"
    ''' <summary>
    ''' Range bounds, parsed with CDate in the constructor; they clamp every Prp_Date assignment and
    ''' set the year box limits (1995 to 2030 here).
    ''' </summary>
    Private Const pri_conMinDate As String = "1995/1/1"
#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' Order matters here: font first, then visibility and format, then bounds, then labels and
    ''' layout. Each setter calls subSetVisiblePos or Invalidate against whatever the other fields
    ''' hold at that moment.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' 各プロパティの初期設定（コンスト定義より設定）
        Prp_FontSize = pri_conFontSize
        ' Prp_VisibleWeek decides against _Prp_FmtYmd, which is only assigned two lines later. The
        ' week flag is therefore judged against the field's initial value, not the configured
        ' format.
        Prp_VisibleWeek = pri_conVisibleWeek
        Prp_VisibleListBtn = pri_conVisibleListBtn
        Prp_FmtYmd = pri_conFmtYmd
        Prp_VisibleWareki = pri_conVisibleWareki
        Prp_Genan = pri_conGenan
        ' Assigning these sets nudYText.Maximum/Minimum to the bound years. This must happen
        ' before any date is written, because NumericUpDown rejects a Value outside its range.
        Prp_MaxDate = CDate(pri_conMaxDate)
        Prp_MinDate = CDate(pri_conMinDate)
        '曜日、日付ラベル更新
        subLableUpd()
        '表示位置設定
        subSetVisiblePos()
        '年の値をタグ内に保存
        nudYText.Tag = Integer.Parse(CStr(nudYText.Value))
    End Sub
#End Region

#Region " プロパティ定義 "

    'ユーザーコントロールプロパティ定義
    Private _Prp_Date As Date = Date.Today     'Dateパラメータバッキングストア（パラメータはTodayで初期設定

    '====================================
    ' プロパティ名　：Dateプロパティ
    ' 備考　　　　　：セット値－－－－－－－－
    '                  値をセットし、Date部品を更新
    '                 取得値－－－－－－－－－－
    '                  Date部品の日付を取得
    '====================================
    <System.ComponentModel.Description("日を取得・設定します。（初期値・規定値なし）")> _
    Public Property Prp_Date() As Date
        Get
            'ストアの内容を戻します。
            Return _Prp_Date
        End Get
        Set(ByVal value As Date)
            'パラメータをDate型に変換しストアへ格納します。
            If value > Prp_MaxDate Then
                ' Out-of-range input is clamped rather than rejected; for example, setting
                ' 2031/1/5 stores 2030/12/31, and setting 1990/6/1 stores 1995/1/1.
                _Prp_Date = Prp_MaxDate
            ElseIf value < Prp_MinDate Then
                _Prp_Date = Prp_MinDate
            Else
                _Prp_Date = value
            End If
            'Date部品を更新
            Dim strYMD As String

            ' The date is split by position from a fixed 8-character string; for example,
            ' 2024/03/07 becomes "20240307", giving year 2024, month 3 and day 7.
            strYMD = _Prp_Date.ToString("yyyyMMdd")
            'テキストに値を代入（このときにイベントをキャンセルする為、フラグを制御する）
            pri_blnLoadFlg = True
            nudYText.Value = Integer.Parse(strYMD.Substring(0, 4))
            nudMText.Value = Integer.Parse(strYMD.Substring(4, 2))
            nudDText.Value = Integer.Parse(strYMD.Substring(6, 2))
            pri_blnLoadFlg = False
            '曜日、日付ラベル更新
            subLableUpd()
            '再描画
            Me.Invalidate()
        End Set
    End Property 'end of Prp_Date 

    'ユーザーコントロールプロパティ定義
    Private _Prp_VisibleWeek As Boolean     'VisibleWeekパラメータバッキングストア（初期設定をheaderコンスト定義より行う）

    '====================================
    ' プロパティ名　：VisibleWeekプロパティ
    '====================================
    <System.ComponentModel.Description("曜日表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleWeek() As Boolean
        Get
            '通常ストアの内容を戻します。
            Return _Prp_VisibleWeek
        End Get
        Set(ByVal value As Boolean)
            '通常、パラメータをbool型に変換しストアへ格納します。
            Select Case _Prp_FmtYmd
                ' The weekday label is allowed only in the full year-month-day format; any other
                ' format forces it off whatever value is passed.
                Case clsEnum.e_ymd_kind.yyyymmdd
                    'yyyymmddのときのみvisible導入可
                    _Prp_VisibleWeek = value
                Case Else
                    'それ以外はfalse
                    _Prp_VisibleWeek = False
            End Select
            '表示位置更新
            subSetVisiblePos()
            '曜日、日付ラベル更新
            subLableUpd()
            'ユーザーコントロール再描画
            Me.Invalidate()

        End Set

    End Property 'end of Prp_VisibleWeek

    'VisibleListBtnパラメータバッキングストア
    Private _Prp_VisibleListBtn As clsEnum.e_visible_pos

    '====================================
    ' プロパティ名　：VisibleListBtnプロパティ
    '====================================
    <System.ComponentModel.Description("一覧ボタン表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleListBtn() As clsEnum.e_visible_pos
        Get
            '通常ストアの内容を戻します。（パブリック外見用変数を戻す)
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            '通常、パラメータをclsEnum.e_visible_pos型に変換しストアへ格納します。(パブリック外見用変数へパラメータを代入）
            _Prp_VisibleListBtn = value
            'ボタンのポジション変更
            subSetVisiblePos()
            'ユーザーコントロール再描画
            Me.Invalidate()

        End Set

    End Property 'end of Prp_VisibleListBtn

    'FmtYmdパラメータバッキングストア
    Private _Prp_FmtYmd As clsEnum.e_ymd_kind

    '====================================
    ' プロパティ名　：FmtYmdプロパティ
    '====================================
    <System.ComponentModel.Description("日付フォーマットを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_ymd_kind.yyyymmdd)> _
    Public Property Prp_FmtYmd() As clsEnum.e_ymd_kind
        Get
            '通常ストアの内容を戻します。（パブリック外見用変数を戻す)
            Return _Prp_FmtYmd
        End Get
        Set(ByVal value As clsEnum.e_ymd_kind)
            '通常、パラメータをclsEnum.e_ymd_kind型に変換しストアへ格納します。(パブリック外見用変数へパラメータを代入）

            'オブジェクトの表示／非表示を切替
            Select Case value
                ' Year-only format hides every month and day part. Clearing Prp_VisibleWeek
                ' through the property also re-runs layout, but still with the old format, since
                ' _Prp_FmtYmd is assigned only after this Select.
                Case clsEnum.e_ymd_kind.y
                    Prp_VisibleWeek = False
                    nudM.Visible = False
                    nudD.Visible = False
                    nudMText.Visible = False
                    nudDText.Visible = False
                    lblM.Visible = False
                    lblD.Visible = False
                ' Year-month format keeps the month parts and hides the day parts and the weekday
                ' label.
                Case clsEnum.e_ymd_kind.ym
                    Prp_VisibleWeek = False
                    nudM.Visible = True
                    nudD.Visible = False
                    nudMText.Visible = True
                    nudDText.Visible = False
                    lblM.Visible = True
                    lblD.Visible = False
                ' Re-showing the month and day parts does not turn the weekday label back on; it
                ' stays hidden until Prp_VisibleWeek is set again. Other format values leave
                ' visibility untouched.
                Case clsEnum.e_ymd_kind.yyyymmdd
                    nudM.Visible = True
                    nudD.Visible = True
                    nudMText.Visible = True
                    nudDText.Visible = True
                    lblM.Visible = True
                    lblD.Visible = True

            End Select
            ' The new format is stored only after the Select, so the nested Prp_VisibleWeek calls
            ' above still see the previous format. Layout is then recomputed with the new one.
            _Prp_FmtYmd = value
            subSetVisiblePos()
            '再描画
            Me.Invalidate()

        End Set
    End Property 'end of Prp_FmtYmd

    'VisibleWarekiパラメータバッキングストア
    Private _Prp_VisibleWareki As clsEnum.e_visible_pos

    '====================================
    ' プロパティ名　：VisibleWarekiプロパティ
    '====================================
    <System.ComponentModel.Description("和暦表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleWareki() As clsEnum.e_visible_pos
        Get
            '通常ストアの内容を戻します。（パブリック外見用変数を戻す)
            Return _Prp_VisibleWareki
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            '通常、パラメータをclsEnum.e_visible_pos型に変換しストアへ格納します。(パブリック外見用変数へパラメータを代入）
            _Prp_VisibleWareki = value
            'ラベルのポジション変更
            subSetVisiblePos()

            '再描画
            Me.Invalidate()

        End Set
    End Property 'end of Prp_VisibleWareki

    'Genanパラメータバッキングストア
    Private _Prp_Genan As Boolean

    '====================================
    ' プロパティ名　：Genanプロパティ
    '====================================
    <System.ComponentModel.Description("原案モードを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property Prp_Genan() As Boolean
        Get
            '通常ストアの内容を戻します。（パブリック外見用変数を戻す)
            Return _Prp_Genan
        End Get
        Set(ByVal value As Boolean)
            '通常、パラメータをbool型に変換しストアへ格納します。(パブリック外見用変数へパラメータを代入）
            _Prp_Genan = value
            '原案モードによりボタンテキストを変更
            If value = True Then
                ' The list button caption depends only on this flag; the click is still raised the
                ' same way through evtBtnClick.
                btnList.Text = "原案一覧▼"
            Else
                btnList.Text = "献立一覧▼"
            End If

            '再描画
            Me.Invalidate()

        End Set
    End Property 'end of Prp_Genan

    'FontSizeパラメータバッキングストア
    Private _Prp_FontSize As clsEnum.e_font_size

    '====================================
    ' プロパティ名　：FontSizeプロパティ
    '====================================
    <System.ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Property Prp_FontSize() As clsEnum.e_font_size
        Get
            '通常ストアの内容を戻します。（パブリック外見用変数を戻す)
            Return _Prp_FontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            '通常、パラメータをclsEnum.e_font_size型に変換しストアへ格納します。(パブリック外見用変数へパラメータを代入）
            '各パーツのフォントサイズ設定
            lblWeek.Font = New System.Drawing.Font("ＭＳ ゴシック", CType(value, Integer))
            ' The enum's underlying integer is used directly as the point size, and only the
            ' weekday label and lblWareki follow it. The button stays at 12 and the spinners stay
            ' 17 pixels wide whatever value is passed.
            lblWareki.Font = New System.Drawing.Font("ＭＳ ゴシック", CType(value, Integer))
            btnList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12)
            nudY.Width = 17
            nudM.Width = 17
            nudD.Width = 17

            ' Stored after the fonts are applied; the getter returns this value, not anything read
            ' back from the controls.
            _Prp_FontSize = value
            '再描画
            Me.Invalidate()

        End Set
    End Property 'end of Prp_FontSize

    'MaxDateパラメータバッキングストア
    Private _Prp_MaxDate As DateTime

    '====================================
    ' プロパティ名　：MaxDateプロパティ
    '====================================
    <System.ComponentModel.Description("日付最大値を設定")> _
    <System.ComponentModel.DefaultValue(GetType(DateTime), pri_conMaxDate)> _
    Public Property Prp_MaxDate() As DateTime
        Get
            'ストアの内容を戻します。
            Return _Prp_MaxDate
        End Get
        Set(ByVal value As DateTime)
            'パラメータをDate型に変換しストアへ格納します。
            _Prp_MaxDate = value
            ' Only the year box is limited; month and day limits are enforced by the clamp in
            ' Prp_Date. For example, 2030/12/31 gives a Maximum of 2030. NumericUpDown pulls Value
            ' down to a lowered Maximum, which can raise ValueChanged.
            nudYText.Maximum = Integer.Parse(value.ToString("yyyy"))
            '再描画
            Me.Invalidate()
        End Set
    End Property 'end of Prp_MaxDate

    'MinDateパラメータバッキングストア
    Private _Prp_MinDate As DateTime

    '====================================
    ' プロパティ名　：MinDateプロパティ
    '====================================
    <System.ComponentModel.Description("日付最小値を設定")> _
    <System.ComponentModel.DefaultValue(GetType(DateTime), pri_conMinDate)> _
    Public Property Prp_MinDate() As DateTime
        Get
            'ストアの内容を戻します。
            Return _Prp_MinDate
        End Get
        Set(ByVal value As DateTime)
            'パラメータをDate型に変換しストアへ格納します。
            _Prp_MinDate = value
            ' Mirror of Prp_MaxDate: only the year of the bound (1995 for the default) limits the
            ' year box.
            nudYText.Minimum = Integer.Parse(value.ToString("yyyy"))
            '再描画
            Me.Invalidate()
        End Set
    End Property 'end of Prp_MinDate
#End Region

#Region " イベント定義 "
    ''' -----------------------------------------------------------------------------
    ''' クラス名        : 共通部品:uscBaseDate
    ''' 機能     : 各画面で日付を入力する場合に使用するコントロール
    ''' 機能詳細  : 共通部品(Wareki)をさらに拡張し、年月日をアップダウンで入力できるコントロール
    ''' 備考        : 各画面で使用する場合は、PrivateのイベントにPublicのイベントを呼び出し
    '''               Public側イベントに処理を記述してください。
    ''' -----------------------------------------------------------------------------
    ''' イベント名　：btnKonItiranClickイベント
    ''' 備考　　　　：献立一覧ボタンクリックイベントを返します。
    ''' --------------------------------------------------------------------------------
    Public Event evtBtnClick(ByVal sender As System.Object)
    ''' <summary>
    ''' The click is relayed unchanged, so subscribers receive btnList as sender, not this control.
    ''' </summary>
    Private Sub btnKonItiran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        'イベントコール
        RaiseEvent evtBtnClick(sender)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：evtYmdChangedイベント
    ''' 備考　　　　：年月日が変更されたときに発生するイベントです。
    ''' --------------------------------------------------------------------------------
    Public Event evtYmdChanged()

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Year_LostFocusイベント
    ''' 備考　　　　：テキストボックスのフォーカスが変わったとき、日付テキストを変換するイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudYText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudYText.LostFocus

        ' If the year box was emptied, its text is restored from the control's current Value
        ' before the date is rebuilt; this also refills boxes blanked by subSetDateEnable.
        If nudYText.Text.Length = 0 Then
            nudYText.Text = nudYText.Value
        End If

        '日付設定処理
        subLostFocusDateSet()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Month_LostFocusイベント
    ''' 備考　　　　：テキストボックスのフォーカスが変わったとき、日付テキストを変換するイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudMText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMText.LostFocus

        ' Same restoration for the month box, so subLostFocusDateSet always finds a number to
        ' build "year/month" from.
        If nudMText.Text.Length = 0 Then
            nudMText.Text = nudMText.Value
        End If

        '日付設定処理
        subLostFocusDateSet()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Day_LostFocusイベント
    ''' 備考　　　　：テキストボックスのフォーカスが変わったとき、日付テキストを変換するイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudDText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudDText.LostFocus

        ' The day is read from Value before the text is inspected. An empty box is refilled from
        ' Value, and a day of 0 is turned into 1 so the rebuilt date can exist.
        Dim intDayVal As Integer = Integer.Parse(nudDText.Value)

        If nudDText.Text.Length = 0 Then
            nudDText.Text = nudDText.Value
        ElseIf intDayVal = 0 Then
            nudDText.Text = "1"
        End If

        '日付設定処理
        subLostFocusDateSet()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Year_KeyDownイベント
    ''' 備考　　　　：数字が入力される、またBack、Deleteキーが押されたとき指定桁数に達していれば
    '''               キーイベントをキャンセルするイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudYText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudYText.KeyDown

        '年　4桁までに制限（全選択後の入力は全置換を許可）
        Call subDateText_KeyDown(e, nudYText, 4)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Month_KeyDownイベント
    ''' 備考　　　　：数字が入力される、またBack、Deleteキーが押されたとき指定桁数に達していれば
    '''               キーイベントをキャンセルするイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudMText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudMText.KeyDown

        '月　2桁までに制限（全選択後の入力は全置換を許可）
        Call subDateText_KeyDown(e, nudMText, 2)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：Day_KeyDownイベント
    ''' 備考　　　　：数字が入力される、またBack、Deleteキーが押されたとき指定桁数に達していれば
    '''               キーイベントをキャンセルするイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudDText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudDText.KeyDown

        '日　2桁までに制限（全選択後の入力は全置換を許可）
        Call subDateText_KeyDown(e, nudDText, 2)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：subDateText_KeyDownイベント
    ''' 備考　　　　：数字が入力される、またBack、Deleteキーが押されたとき指定桁数に達していれば
    '''               キーイベントをキャンセルするイベントです。
    ''' →上記KeyDownイベントから呼び出される
    ''' --------------------------------------------------------------------------------
    Private Sub subDateText_KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, _
                                    ByVal ctl As System.Windows.Forms.NumericUpDown, _
                                    ByVal prm_max_length As Integer)

        ' Filters keystrokes in the three numeric boxes. Digits are limited by length, editing and
        ' navigation keys pass, and every other key is swallowed unless Alt is held, which keeps
        ' Alt shortcuts working.
        Dim targetKey As System.Windows.Forms.Keys = e.KeyCode

        '数字入力検証
        If (Keys.D0 <= targetKey AndAlso targetKey <= Keys.D9) OrElse _
           (Keys.NumPad0 <= targetKey AndAlso targetKey <= Keys.NumPad9) Then

            Dim intLen As Integer = ctl.Text.Length
            ' Reads the selection length from the child control at index 1, cast to TextBox.
            ' Unselected length must stay below the limit; for example, "2024" with nothing
            ' selected gives 4 - 0 = 4, so the digit is suppressed, while "2024" fully selected
            ' gives 4 - 4 = 0, so typing replaces it.
            Dim intSelLen As Integer = CType(ctl.Controls(1), System.Windows.Forms.TextBox).SelectionLength
            '数字の時
            If (intLen - intSelLen) = prm_max_length Then
                'キーアクションをキャンセル
                e.SuppressKeyPress = True
            End If

        ElseIf targetKey = Keys.Back OrElse targetKey = Keys.Delete Then
            ' なにもしない
        ElseIf targetKey = Keys.Left OrElse targetKey = Keys.Right Then
            ' テンキーの左右キーは使うので、抜ける
            Return

        ElseIf targetKey = Keys.Enter Then
            ' Enterキーが抜ける（NumericUpDownの標準機能を利用）
            Return
        ElseIf e.Alt = False Then
            ' 上記以外の入力をキャンセル
            e.SuppressKeyPress = True
        End If


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：nudText_ValueChangedイベント
    ''' 備考　　　　：年、月、日の値が変わったら
    '''               日付に値を代入するイベントです。
    ''' --------------------------------------------------------------------------------
    Private Sub nudText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudYText.ValueChanged, nudMText.ValueChanged, nudDText.ValueChanged
        ' Rebuilds the date from the three box values whenever any of them changes, unless the
        ' change came from the Prp_Date setter, which holds pri_blnLoadFlg True.
        Dim datD As Date
        Dim strYMD As String
        '初期ロード時（テキストボックスに値をセット時）はイベントスキップ
        If Not (pri_blnLoadFlg) Then

            ' The date is assembled as "y/m/d" text so IsDate can reject impossible combinations
            ' instead of throwing.
            strYMD = nudYText.Value.ToString & "/" & nudMText.Value.ToString & "/" & nudDText.Value.ToString
            If IsDate(strYMD) = False Then
                ' An impossible day falls back to the 1st of the month; for example, 2023/2/30
                ' becomes 2023/2/01 rather than being rejected.
                strYMD = nudYText.Value.ToString & "/" & nudMText.Value.ToString & "/" & "01"
            End If
            ' If the fallback text still fails, for instance with month 13, this conversion
            ' throws.
            datD = CType(strYMD, Date)

            '規定値超過によるセット
            If datD > Me.Prp_MaxDate Then
                ' Clamped here and again inside the setter, so any path stores a date within the
                ' bounds. The setter also rewrites the boxes, so the fallback day appears on
                ' screen.
                Me.Prp_Date = Me.Prp_MaxDate
            ElseIf datD < Me.Prp_MinDate Then
                Me.Prp_Date = Me.Prp_MinDate
            Else
                Me.Prp_Date = datD
            End If

            'イベントを発生させる
            RaiseEvent evtYmdChanged()
        End If
    End Sub
#End Region

#Region " 年月日 値変更時の自動増減 "

    ''' -----------------------------------------------------------------------------
    ''' イベント名　：nudValueChangedイベント
    ''' 備考　　　　：次へボタンが押されたときの日付変換処理
    ''' --------------------------------------------------------------------------------
    Private Sub nudValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudY.ValueChanged, nudM.ValueChanged, nudD.ValueChanged
        ' 日付が書き換わった時に、年月の場合は末日の日付を補正する

        Dim datTmp As Date
        ' Handles the spinner controls. The spinner's own number only gives the direction: a drop
        ' below the value saved in Tag means -1, and anything else, including no change, means +1.
        ' The date then moves by exactly one year, month or day.
        Dim intYMD As Integer
        Dim datNew As Date

        If Not pri_blnLoadFlg Then
            '規定値未満にならないように設定
            intYMD = 1
            If Int32.Parse(sender.Value) < sender.Tag Then
                intYMD = -1
            End If

            datTmp = _Prp_Date
            ' AddYears and AddMonths clamp to the end of the month; for example, 2024/1/31 plus
            ' one month gives 2024/2/29, and 2024/2/29 plus one year gives 2025/2/28.
            If sender.Equals(nudY) Then
                datNew = datTmp.AddYears(intYMD)
            ElseIf sender.Equals(nudM) Then
                datNew = datTmp.AddMonths(intYMD)
            Else
                datNew = datTmp.AddDays(intYMD)
            End If

            ' The bound is checked only in the direction of travel. A date past the opposite bound
            ' is still clamped by the Prp_Date setter.
            If intYMD = 1 AndAlso datNew > Me.Prp_MaxDate Then
                Me.Prp_Date = Me.Prp_MaxDate
            ElseIf intYMD = -1 AndAlso datNew < Me.Prp_MinDate Then
                Me.Prp_Date = Me.Prp_MinDate
            Else
                Me.Prp_Date = datNew
            End If

            'セットした値をタグ内に保存
            pri_blnLoadFlg = False
            ' Saves the spinner's current number so the next change can be compared against it to
            ' pick the direction.
            sender.Tag = Int32.Parse(sender.Value)
            'イベントを発生させる
            RaiseEvent evtYmdChanged()
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subSetInit
    ''' 備考　　　　：休日データを取得し、曜日・和暦ラベルを更新します。
    ''' --------------------------------------------------------------------------------
    Public Sub subSetInit()

        ' Turns the change handlers on, then loads holidays for the whole Min to Max range, for
        ' example "19950101" to "20301231". Call it after the bounds are final, because the table
        ' is not reloaded when they change later.
        pri_blnLoadFlg = False
        Dim objDate As New clsDate
        ''休日データの取得、保持
        pri_holiday = objDate.fncGetHolidayDt(_Prp_MinDate.ToString("yyyyMMdd"), _Prp_MaxDate.ToString("yyyyMMdd"))
        ' Refreshes the labels so the weekday colour reflects the newly loaded holidays straight
        ' away.
        subLableUpd()
    End Sub

#End Region

#Region " 共通処理 "

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subLableUpd
    ''' 備考　　　　：和暦ラベル、曜日ラベルを更新します。
    '''               休日・土曜・日曜は曜日ラベルの色を変更します。
    ''' --------------------------------------------------------------------------------
    Public Sub subLableUpd()
        '和暦ラベル更新
        lblWareki.Text = "(" & pri_clsDate.fncGetWareki(CStr(_Prp_Date), clsEnum.e_ymd_kind.g, True) & ")"
        '曜日ラベル更新
        lblWeek.Text = pri_clsDate.fncGetYoubiName(_Prp_Date, clsEnum.e_week_fmt.str2)

        ' Colouring happens only once subSetInit has loaded holidays and the format includes a
        ' day; otherwise the label keeps whatever colour it had.
        If Not IsNothing(pri_holiday) AndAlso _
           (_Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd OrElse _Prp_FmtYmd = clsEnum.e_ymd_kind.yymmdd OrElse _Prp_FmtYmd = clsEnum.e_ymd_kind.gmd) Then

            Dim strWhere As String
            Dim strDate As String
            Dim dtHoliday As DataTable

            ' Matches rows whose holiday period covers the date. The date is inserted unquoted as
            ' an 8-digit number; for example, 20240101 yields "休日開始年月日 <= 20240101 AND 休日終了年月日 >=
            ' 20240101".
            strWhere = "休日開始年月日 <= {0} AND 休日終了年月日 >= {1}"
            strDate = _Prp_Date.ToString("yyyyMMdd")
            strWhere = String.Format(strWhere, strDate, strDate)
            '休日データの抽出
            dtHoliday = pri_holiday.Clone()
            For Each drHoliday As DataRow In pri_holiday.Select(strWhere)
                dtHoliday.ImportRow(drHoliday)
            Next

            ' A holiday match wins over the day of week, so a Saturday holiday shows red rather
            ' than blue.
            If dtHoliday.Rows.Count > 0 Then
                '休日
                lblWeek.ForeColor = Color.Red
            Else
                ' With no holiday match, Saturday is blue, Sunday is red and the rest are black.
                Select Case _Prp_Date.DayOfWeek
                    Case DayOfWeek.Saturday
                        lblWeek.ForeColor = Color.Blue
                    Case DayOfWeek.Sunday
                        lblWeek.ForeColor = Color.Red
                    Case Else
                        lblWeek.ForeColor = Color.Black
                End Select
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subSetVisiblePos
    ''' 備考　　　　：曜日ラベル、和暦ラベル、一覧ボタンの表示位置を設定します。
    ''' --------------------------------------------------------------------------------
    Private Sub subSetVisiblePos()
        '日付フォーマットにより開始位置を決定
        Select Case _Prp_FmtYmd
            ' Layout starts 5 pixels after the last visible date label; for example, lblD at X=100
            ' with width 20 gives 125. Formats not listed keep the previous start position.
            Case clsEnum.e_ymd_kind.y
                pri_start_xpos = lblY.Location.X + lblY.Width + 5
            Case clsEnum.e_ymd_kind.ym
                pri_start_xpos = lblM.Location.X + lblM.Width + 5
            Case clsEnum.e_ymd_kind.yyyymmdd
                pri_start_xpos = lblD.Location.X + lblD.Width + 5
        End Select

        '曜日ラベル
        lblWeek.Location = New Point(pri_start_xpos, lblWeek.Location.Y)
        lblWeek.Visible = _Prp_VisibleWeek
        ' The running x advances by the weekday label's width only when it is shown, with no extra
        ' gap.
        pri_start_xpos = pri_start_xpos + If(_Prp_VisibleWeek, lblWeek.Width, 0)

        '和暦ラベル
        Select Case _Prp_VisibleWareki
            Case clsEnum.e_visible_pos.visible_btm
                ' Placed under the year box with a 5-pixel gap, so it does not use or move the
                ' running x.
                lblWareki.Location = New Point(nudYText.Location.X, nudYText.Location.Y + nudYText.Height + 5)
                lblWareki.Visible = True
            Case clsEnum.e_visible_pos.visible_right
                ' Placed on the weekday label's row at the running x, which then advances by its
                ' width plus 5 so the button can follow.
                lblWareki.Location = New Point(pri_start_xpos, lblWeek.Location.Y)
                lblWareki.Visible = True
                pri_start_xpos = pri_start_xpos + (lblWareki.Width + 5)
            Case clsEnum.e_visible_pos.none
                lblWareki.Visible = False
        End Select

        '一覧ボタン
        Select Case _Prp_VisibleListBtn
            Case clsEnum.e_visible_pos.none
                btnList.Visible = False
            Case clsEnum.e_visible_pos.visible_right
                '曜日と和暦が右側に表示されている場合は和暦を非表示にする
                If _Prp_VisibleWeek AndAlso _Prp_VisibleWareki = clsEnum.e_visible_pos.visible_right Then
                    ' Setting the property re-enters this method. That inner pass hides lblWareki,
                    ' recomputes the shared pri_start_xpos without it and places the button, and
                    ' the outer pass then reuses that position.
                    Prp_VisibleWareki = clsEnum.e_visible_pos.none
                End If
                ' The button sits at the running x, level with the day spinner.
                btnList.Location = New Point(pri_start_xpos, nudD.Location.Y)
                btnList.Visible = True
            Case clsEnum.e_visible_pos.visible_btm
                ' Bottom placement ignores the running x: 20 pixels left of the day box, directly
                ' beneath it.
                btnList.Location = New Point(nudDText.Location.X - 20, nudDText.Location.Y + nudDText.Size.Height)
                btnList.Visible = True
        End Select
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subSetLoadFlg
    ''' 備考　　　　：イベントスキップフラグを設定します。
    ''' --------------------------------------------------------------------------------
    Public Sub subSetLoadFlg(ByVal prm_flg As Boolean)
        ' Lets a caller suppress the change handlers during bulk updates. Any Prp_Date assignment
        ' sets the flag back to False.
        pri_blnLoadFlg = prm_flg
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subLostFocusDateSet
    ''' 備考　　　　：フォーカス移動時に年月日テキストから日付を設定します。
    '''               日が月末日を超える場合は月末日に補正します。
    ''' --------------------------------------------------------------------------------
    Private Sub subLostFocusDateSet()
        Dim strLastDay As String
        Dim intLastDay As Integer
        Dim intDay As Integer

        '月末日を取得
        strLastDay = CStr(pri_clsDate.fncGetMonthLastDay(nudYText.Value.ToString & "/" & nudMText.Value.ToString, clsEnum.e_date_type.text, "yyyyMMdd"))
        intLastDay = Integer.Parse(strLastDay.Substring(6, 2))
        intDay = Integer.Parse(CStr(nudDText.Value))
        ' A day beyond the month's end is pulled back to the last day; for example, 31 in April
        ' becomes 30.
        If intDay > intLastDay Then
            nudDText.Text = intLastDay.ToString
        End If

        '日付設定
        Me.Prp_Date = CDate(nudYText.Value.ToString & "/" & nudMText.Value.ToString & "/" & nudDText.Value.ToString)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subSetDateEnable
    ''' 備考　　　　：年月日入力の使用可否を設定します。
    '''               blnClearDateがTrueの場合は入力内容をクリアします。
    ''' --------------------------------------------------------------------------------
    Public Sub subSetDateEnable(ByVal prm_enable As Boolean, Optional ByVal blnClearDate As Boolean = False)
        ' Enables or disables the boxes and spinners together; the list button is not affected.
        nudYText.Enabled = prm_enable
        nudY.Enabled = prm_enable
        nudMText.Enabled = prm_enable
        nudM.Enabled = prm_enable
        nudDText.Enabled = prm_enable
        nudD.Enabled = prm_enable

        If blnClearDate Then
            ' Only the displayed text is blanked; each Value, and so Prp_Date, is kept, and the
            ' LostFocus handlers refill an empty box from that Value.
            nudYText.Text = ""
            nudMText.Text = ""
            nudDText.Text = ""
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' メソッド名　：subSelectAll
    ''' 備考　　　　：アクティブな年月日入力の内容を全選択します。
    ''' --------------------------------------------------------------------------------
    Public Sub subSelectAll()
        Dim ctlActive As Control = Me.ActiveControl

        ' Matches on the runtime type's exact name, so a subclass of nudNumericUpDown is not
        ' selected.
        If ctlActive.GetType.Name = "nudNumericUpDown" Then
            CType(ctlActive, nudNumericUpDown).subSelectAll()
        End If
    End Sub

#End Region

End Class
