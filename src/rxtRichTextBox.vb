' Limits what a RichTextBox accepts by Shift_JIS byte count and, when Prp_MaxCrlfCnt is above
' zero, by number of line breaks. Typed characters arrive in WndProc as WM_CHAR and go to OnChar,
' which cancels any character that would push the byte count past Prp_MaxByteLength. Pasted text
' arrives as WM_PASTE and goes to OnPaste, which inserts only as many bytes as still fit, cut with
' fncGetMidB. KeyDown sets pri_paste_flg on Ctrl+V when a line limit is set, and WndProc then
' checks the pasted result against that limit and offers to cut the extra lines.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Public Class rxtRichTextBox
    Inherits RichTextBox

#Region "宣言部"

    ''' <summary>
    ''' Set when focus arrives while a mouse button is down, so the following MouseDown selects all
    ''' text once and clears it.
    ''' </summary>
    Private pri_Flag As Boolean = False
    ''' <summary>
    ''' Set by KeyDown on Ctrl+V only while a line limit is active; WndProc reads it on the next
    ''' WM_PASTE to run the line-count check, then clears it.
    ''' </summary>
    Private pri_paste_flg As Boolean = False

    'デフォルトサイズ用(バイト＆単位は、dgvTextBoxColumn)
    Private Const pri_conMaxByteLength As Integer = 100
    ''' <summary>
    ''' Zero means no line-break limit: KeyDown and the Ctrl+V flag only act when the limit is above
    ''' zero.
    ''' </summary>
    Private Const pri_conMaxCrlfCnt As Integer = 0

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The default width of 100 reuses the byte-limit constant as a pixel count; the height of 19
    ''' fits a single line.
    ''' </summary>
    Public Sub New()

        'デフォルトはpri_conMaxByteLengthサイズで作る。
        Me.Size = New Size(pri_conMaxByteLength, 19)
        Me.Multiline = False

        Me.Prp_MaxByteLength = pri_conMaxByteLength
        Me.Prp_MaxCrlfCnt = pri_conMaxCrlfCnt
        Me.ContextMenuStrip = New ContextMenuStrip()
    End Sub
#End Region

#Region "クラス内部処理"

    ''' <summary>
    ''' Enableプロパティの変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subEnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.EnabledChanged

        ' Runs from MyBase.OnEnabledChanged, so these colours are in place before the Invalidate
        ' in OnEnabledChanged repaints.
        If Me.Enabled = False Then
            '背景:#F8F8F8 文字:#808080
            Me.ForeColor = Color.Gray
            Me.BackColor = Color.WhiteSmoke
        Else
            '背景:#FFFFFF 文字:#000000
            Me.ForeColor = Color.Black
            Me.BackColor = Color.White

        End If
    End Sub

    ''' <summary>
    ''' Focus by Tab keeps this selection; when a mouse button is down, the flag makes MouseDown
    ''' repeat the selection after the click.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Enter
        SelectAll() 'Tabキーでフォーカス取得時に全選択
        If Control.MouseButtons = MouseButtons.None Then Return
        Me.pri_Flag = True
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
        '--↓プライベートフラグによる全選択処理--
        If pri_Flag Then
            Me.SelectAll()
            Me.pri_Flag = False
        End If
        '--↑プライベートフラグによる全選択処理--
    End Sub

    ''' <summary>
    ''' Does nothing when Prp_MaxCrlfCnt is zero or less, so Enter and Ctrl+V then follow the normal
    ''' path.
    ''' </summary>
    Private Sub txtCom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If _Prp_MaxCrlfCnt > 0 Then
            If e.KeyCode = Keys.Enter Then
                ' Splits on vbLf alone because the RichTextBox text separates lines with LF.
                Dim sCrlf() As String = Split(Me.Text, vbLf)
                ' The newline count is the number of parts minus one, so "a", "b", "c" joined
                ' by vbLf gives 2. Enter is blocked once this count reaches the limit.
                Dim iCrlfCnt As Integer = If(IsNothing(sCrlf) = True, 0, sCrlf.Length - 1)
                If iCrlfCnt >= _Prp_MaxCrlfCnt Then
                    ' With a limit of 2 and two LFs already present, the Enter key never reaches
                    ' the text, so the box stays at three lines.
                    e.SuppressKeyPress = True
                End If
            ElseIf e.Control And e.KeyCode = Keys.V Then
                '貼り付け
                pri_paste_flg = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enabled（変更後）
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>変更後の処理</remarks>
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        ' Both branches below leave UserPaint off, keeping the native drawing whether enabled or
        ' not.
        MyBase.OnEnabledChanged(e)

        If (Me.Enabled) Then
            'オーナードローをOFFにする
            Me.SetStyle(ControlStyles.UserPaint, False)
        Else
            'オーナードローをOFFにする
            Me.SetStyle(ControlStyles.UserPaint, False)
        End If

        '再描画する
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' OnPaint(カスタマイズ処理)
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>Enable = Trueの場合、通常のテキスト描画</remarks>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        MyBase.OnPaint(e)

        '文字色の塗りつぶしブラシをつくる
        Dim b As New SolidBrush(Me.ForeColor)
        'Textを描画する
        e.Graphics.DrawString(Me.Text, Me.Font, b, -3, 1)
        'リソースを解放する
        b.Dispose()
    End Sub

    '--↓WndProc関数のオーバーライド処理--
    '参考:https://msdn.microsoft.com/ja-jp/library/system.windows.forms.control.wndproc(v=vs.90).aspx
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Messages that return early here never reach MyBase.WndProc, so the control's default
        ' handling of them is skipped.
        Select Case m.Msg
            Case &H102 'WM_CHAR　文字入力するたびに発生するメッセージ
                ' WParam carries the character code; OnChar sets Handled to drop characters that
                ' exceed the byte limit.
                Dim e As New KeyPressEventArgs(ChrW(m.WParam.ToInt32()))
                OnChar(e)
                'ハンドルされた場合は、何もしない
                If e.Handled = True Then
                    Exit Sub
                End If
            Case &H302 'WM_PASTE
                If pri_paste_flg = True Then
                    ' Kept so the text before the paste can be restored when the user declines the
                    ' cut.
                    Dim sCrlfOrig As String = Me.Text
                    Dim sCrlfOrigs() As String = Split(sCrlfOrig, System.Environment.NewLine)
                    ' The paste is first applied under the byte limit, and only then is the
                    ' resulting line count checked.
                    OnPaste(New System.EventArgs)
                    Dim sCrlf() As String = Split(Me.Text, vbLf)
                    ' More parts than limit plus one means too many lines; with a limit of 2, text
                    ' "a", "b", "c", "d" gives 4 parts, over 3.
                    If sCrlf.Length > _Prp_MaxCrlfCnt + 1 Then
                        If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.FindForm.Text, String.Format("最大改行数({0}行)を超えた分の内容は切り捨てられます。" & _
                                                            System.Environment.NewLine & "よろしいですか？", _Prp_MaxCrlfCnt + 1), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.Yes Then
                            'TXTBoxに収めるための処理
                            Dim sRet As String = ""
                            ' Keeps the parts up to index Prp_MaxCrlfCnt, rejoined with NewLine;
                            ' the example above becomes "a", "b", "c" on three lines, dropping
                            ' "d".
                            For i As Integer = 0 To sCrlf.Length - 1
                                If i = _Prp_MaxCrlfCnt Then
                                    sRet = sRet & sCrlf(i)
                                    Exit For
                                Else
                                    sRet = sRet & sCrlf(i) & System.Environment.NewLine
                                End If
                            Next
                            Me.Text = sRet
                        Else
                            ' On No the whole paste is undone, not only the extra lines.
                            Me.Text = sCrlfOrig
                        End If
                    End If
                    pri_paste_flg = False
                    ' Returning here keeps the default paste from inserting the clipboard text a
                    ' second time.
                    Exit Sub
                Else
                    'WndProc向け
                    If CLng(Me.MaxLength) * 2 > Prp_MaxByteLength Then
                        OnPaste(New System.EventArgs)
                        Exit Sub
                    End If
                End If
        End Select

        MyBase.WndProc(m)
    End Sub

    'OnChar関数は、KeyPressイベントが発生した時に起きている
    ''' <summary>
    ''' 文字入力する際に、最大文字数を超えた分を入力させなくする処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>WndProc→OnChar</remarks>
    Protected Overridable Sub OnChar(ByVal e As KeyPressEventArgs)
        '制御文字やDelete、BackSpaceの時は何もしない
        If Char.IsControl(e.KeyChar) Then
            ' Control characters such as Backspace and Enter are never counted or blocked here.
            Exit Sub
        End If


        '入力しようとする文字のバイト数を取得
        Dim bcnt As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(e.KeyChar.ToString)
        '現在の文字列のバイト数を取得
        Dim txtLen As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.Text)

        ' The selection is subtracted because typing replaces it; with a limit of 100 and 99 bytes
        ' present, a two-byte character is refused (101) unless at least one byte is selected
        ' (100).
        Dim intSelectTextLen As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.SelectedText)

        '入力できる文字数を超えているか調べる
        If txtLen + bcnt - intSelectTextLen > Prp_MaxByteLength Then
            '超えている時は、入力をキャンセル
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' 貼り付け時に、最大文字数を超えた分を入力させなくする処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>WndProc→OnPaste(If</remarks>
    Protected Overridable Sub OnPaste(ByVal e As EventArgs)
        '貼り付け可のデータか調べる
        Dim iClip As Object = Clipboard.GetDataObject.GetData(DataFormats.Text)
        ' With no text on the clipboard nothing is inserted, and because WndProc returns after
        ' OnPaste, the default paste does not run either.
        If iClip Is Nothing Then
            Exit Sub
        End If

        '貼り付ける文字列
        Dim pasteText As String = iClip.ToString()

        '貼り付けする文字列のバイト数
        Dim nPasteByte As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(pasteText)
        '現在の文字列のバイト数を取得
        Dim nTextByte As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.Text)
        '選択しているテキストを取得
        Dim nSelectTextByte As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Me.SelectedText)

        '貼り付けできる文字数を取得する
        Dim nCanInputLength As Integer = Prp_MaxByteLength - (nTextByte - nSelectTextByte)

        ' With a limit of 100, 90 bytes present and 10 selected, 20 bytes are free: a 15-byte
        ' paste goes in whole, a 30-byte paste is cut to its first 20 bytes.
        If nCanInputLength <= 0 Then
            'すでに最大入力文字数に達している
            Exit Sub
        ElseIf nCanInputLength >= nPasteByte Then
            '最大入力文字数以内に収まっている時
            Me.SelectedText = pasteText
        Else
            '最大入力文字数以内に収まっていない時
            '入力可能な文字数分を貼り付ける
            Me.SelectedText = Me.fncGetMidB(pasteText, 1, nCanInputLength).ToString
        End If

    End Sub

    ''' <summary>
    ''' Returns the part of stTarget that starts at the 1-based byte iStart and spans iByteSize
    ''' Shift_JIS bytes; zero or a size past the end means up to the end.
    ''' </summary>
    Private Function fncGetMidB(ByVal stTarget As String, ByVal iStart As Integer, Optional ByVal iByteSize As Integer = 0) As String
        Try
            If stTarget = "" Then
                Return ""
            End If

            ' Bytes from iStart to the end; a 10-byte string with iStart 1 gives 10.
            Dim intSize As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget) - iStart + 1
            If iByteSize = 0 OrElse iByteSize > intSize Then
                iByteSize = intSize
            End If

            'バイト配列にする
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")
            Dim bData(iByteSize - 1) As Byte
            Array.Copy(enc.GetBytes(stTarget), iStart - 1, bData, 0, iByteSize)

            ' The checks below drop the last character when it is NUL, or when the re-encoded
            ' result, counted from iStart, is one byte longer than iByteSize.
            Dim stRetBuff = enc.GetString(bData)
            'バイト数が減っている場合、末尾が切り捨てられた再考差っている場合
            Dim intbuffsize As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stRetBuff) - iStart + 1
            '末尾がNullの場合
            If Asc(Strings.Right(stRetBuff, 1)) = 0 Then
                Return stRetBuff.Substring(0, stRetBuff.Length - 1)
            ElseIf iByteSize = intbuffsize - 1 Then
                Return stRetBuff.Substring(0, stRetBuff.Length - 1)
            Else
                Return stRetBuff
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "クラス外部処理"

    Private _Prp_MaxByteLength As Integer
    <Category("動作"), _
     Description("エディット コントロールに入力できる最大文字バイト数を指定します。"), _
     DefaultValue(pri_conMaxByteLength)> _
    Public Overridable Property Prp_MaxByteLength() As Integer
        Get
            Return Me._Prp_MaxByteLength
        End Get
        Set(ByVal Value As Integer)
            If Me._Prp_MaxByteLength = Value Then Exit Property
            Me._Prp_MaxByteLength = Value
        End Set
    End Property

    Private _Prp_MaxCrlfCnt As Integer
    ''' <summary>
    ''' The setter repaints; zero turns off the line-break checks in KeyDown and on paste.
    ''' </summary>
    <Description("最大改行数を設定します。（0は指定なし）")> _
    <DefaultValue(pri_conMaxCrlfCnt)> _
    Public Property Prp_MaxCrlfCnt() As Integer
        Get
            Return Me._Prp_MaxCrlfCnt
        End Get
        Set(ByVal value As Integer)
            Me._Prp_MaxCrlfCnt = value
            Me.Invalidate()
        End Set
    End Property

#End Region

End Class
