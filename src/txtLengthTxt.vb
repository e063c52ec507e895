' A TextBox that limits input by its Shift_JIS byte count (Prp_MaxByteLength, 100 by default) and,
' when Prp_MaxCrlfCnt is above 0, by its number of line breaks. WndProc catches WM_CHAR and
' WM_PASTE before the base control sees them. Typed characters go through OnChar, which can drop
' them. Pastes go through OnPaste, which cuts clipboard text to the remaining byte room using
' fncGetMidB. KeyDown blocks Enter beyond the line limit and flags Ctrl+V, so that WM_PASTE also
' trims extra lines after asking the user.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Text
Public Class txtLengthTxt
    Inherits TextBox

#Region "定数宣言"
    ''' <summary>
    ''' Set on Enter only when a mouse button is down; the next MouseDown then repeats SelectAll, so
    ''' the click that focused the box keeps the whole text selected.
    ''' </summary>
    Private pri_Flag As Boolean = False
    ''' <summary>
    ''' Set by Ctrl+V in KeyDown only while a line limit is active. It routes the next WM_PASTE into
    ''' the line-trimming path and is cleared there.
    ''' </summary>
    Private pri_paste_flg As Boolean = False
    Private Const pri_conMaxByteLength As Integer = 100
    ''' <summary>
    ''' A value of 0 means no line-break limit; KeyDown and the paste flag are skipped.
    ''' </summary>
    Private Const pri_conMaxCrlfCnt As Integer = 0
#End Region


#Region "プロパティー定義"
    Private _Prp_MaxByteLength As Integer
    <Description("エディット コントロールに入力できる最大文字バイト数を指定します。"), _
      Category("動作"), _
      DefaultValue(pri_conMaxByteLength)> _
    Public Overridable Property Prp_MaxByteLength() As Integer
        Get
            Return _Prp_MaxByteLength
        End Get
        Set(ByVal Value As Integer)
            If _Prp_MaxByteLength <> Value Then
                _Prp_MaxByteLength = Value
            End If
        End Set
    End Property

    Private _Prp_MaxCrlfCnt As Integer
    <Description("最大改行数を設定します。（0は指定なし）"), _
        DefaultValue(pri_conMaxCrlfCnt)> _
    Public Property Prp_MaxCrlfCnt As Integer
        Get
            Return _Prp_MaxCrlfCnt
        End Get
        Set(value As Integer)
            _Prp_MaxCrlfCnt = value
            ' Repaints the control after the limit changes; no existing text is trimmed here.
            Invalidate()
        End Set
    End Property

#End Region


    '=====================================================================================
    '処理名称    :コンストラクタ
    '処理説明    :初期設定
    '=====================================================================================
    Public Sub New()
        Prp_MaxByteLength = pri_conMaxByteLength
        Prp_MaxCrlfCnt = pri_conMaxCrlfCnt
        ' An empty ContextMenuStrip is assigned in place of the standard edit menu.
        ContextMenuStrip = New ContextMenuStrip
    End Sub

    ''' <summary>
    ''' Runs from inside MyBase.OnEnabledChanged in the override below, so these colors are set
    ''' before that override repaints.
    ''' </summary>
    Private Sub subEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Me.Enabled = False Then
            ForeColor = Color.Gray
            BackColor = Color.WhiteSmoke
        Else
            ForeColor = Color.Black
            BackColor = Color.White
        End If
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
        Me.SelectAll()
        ' Entering by Tab leaves the flag unset, so later clicks place the caret normally.
        If Not Control.MouseButtons = MouseButtons.None Then
            pri_Flag = True
        End If
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If pri_Flag Then
            Me.SelectAll()
            pri_Flag = False
        End If
    End Sub

    Private Sub txtCom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If _Prp_MaxCrlfCnt > 0 Then

            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                Dim strVals() As String = Split(Me.Text, System.Environment.NewLine)
                ' Line breaks are counted as segments minus one. For example, "a" + NewLine + "b"
                ' splits into 2 segments, giving 1 break; with a limit of 1, Enter is suppressed.
                Dim cntEnter As Integer = If(Not IsNothing(strVals), strVals.Length - 1, 0)   '改行数
                If cntEnter >= _Prp_MaxCrlfCnt Then
                    e.SuppressKeyPress = True
                End If
            ElseIf e.Control And e.KeyCode = Keys.V Then
                pri_paste_flg = True
            End If
        End If

    End Sub



    '-----------------------------------------------------------------------------------
    '機能：EnabledChangedイベント発生時の処理
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        ' Calling the base first raises EnabledChanged, so subEnabledChanged runs before the
        ' repaint below.
        MyBase.OnEnabledChanged(e)

        If Me.Enabled Then
            '使用可能
            SetStyle(ControlStyles.UserPaint, False)
        Else
            '使用不能
            SetStyle(ControlStyles.UserPaint, False)
        End If
        Me.Invalidate()  '再描画
    End Sub

    '-----------------------------------------------------------------------------------
    '機能：Paintイベント発生時の処理
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim sb As New SolidBrush(ForeColor)

        ' Draws Text in the current ForeColor at a small offset; the brush is disposed right after
        ' drawing.
        e.Graphics.DrawString(Me.Text, Me.Font, sb, -3, 1)

        sb.Dispose()
    End Sub

    '-----------------------------------------------------------------------------------
    '機能：Windowsメッセージ処理時の処理
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_CHAR As Integer = &H102&
        Const WM_PASTE As Integer = &H302&


        Select Case m.Msg
            Case WM_CHAR
                Dim wParam As IntPtr = m.WParam
                Dim ke As New KeyPressEventArgs(ChrW(wParam.ToInt32))
                ' When OnChar sets Handled, returning here skips MyBase.WndProc, so the character
                ' never reaches the control.
                Call OnChar(ke)
                If ke.Handled Then
                    Return
                End If
            Case WM_PASTE

                ' In this path the paste is always done by OnPaste, which already respects the
                ' byte limit; line trimming follows afterwards.
                If pri_paste_flg Then
                    Dim preBefore As String = Me.Text
                    Dim strVals() As String = Split(preBefore, System.Environment.NewLine)

                    '貼り付け
                    OnPaste(New System.EventArgs)

                    ' Counts the line breaks after the paste and compares them with
                    ' Prp_MaxCrlfCnt. The message shows the limit plus one, because it speaks in
                    ' lines, not breaks.
                    Dim strValp() As String = Split(Me.Text, System.Environment.NewLine)
                    If strValp.Length - 1 > _Prp_MaxCrlfCnt Then
                        If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.FindForm.Text, String.Format("最大改行数({0}行)を超えた分の内容は切り捨てられます。" & System.Environment.NewLine & "よろしいですか？", _Prp_MaxCrlfCnt + 1).ToString, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = System.Windows.Forms.DialogResult.Yes Then
                            preBefore = ""

                            ' Keeps the first Prp_MaxCrlfCnt + 1 segments. For example, with a
                            ' limit of 2 and segments a, b, c, d, the result is a, NewLine, b,
                            ' NewLine, c.
                            For upaste As Integer = 0 To strValp.Length - 1
                                If upaste = _Prp_MaxCrlfCnt Then        '最後の改行分
                                    preBefore = preBefore & strValp(upaste)
                                    Exit For
                                Else
                                    preBefore = preBefore & strValp(upaste) & System.Environment.NewLine
                                End If
                            Next

                        End If

                        ' If the user answers No, preBefore still holds the text from before the
                        ' paste, so the paste is undone.
                        Me.Text = preBefore

                    End If
                    pri_paste_flg = False
                    Return
                Else
                    ' Without a line-limit flag, OnPaste handles the paste unless twice MaxLength
                    ' fits within the byte limit. In that case the base control pastes.
                    If Me.MaxLength * 2 > Prp_MaxByteLength Then
                        Call OnPaste(New EventArgs())
                        Return
                    End If
                End If

        End Select

        MyBase.WndProc(m)
    End Sub

    '-----------------------------------------------------------------------------------
    '機能：Charイベント発生時の処理
    '-----------------------------------------------------------------------------------
    Protected Overridable Overloads Sub OnChar(ByVal e As KeyPressEventArgs)
        Dim lenOnekey As Integer
        Dim nowleng As Integer
        Dim lenSelect As Integer

        ' Control characters such as Backspace skip the byte check, so deleting always works.
        Dim iskeyPass As Boolean = Char.IsControl(e.KeyChar)

        If iskeyPass Then
            Exit Sub
        End If

        With Encoding.GetEncoding("Shift_JIS")
            nowleng = .GetByteCount(Me.Text)
            lenOnekey = .GetByteCount(e.KeyChar.ToString())
            lenSelect = .GetByteCount(Me.SelectedText)

        End With

        ' The selection is replaced, so its bytes are freed. For example, with a limit of 100, 99
        ' bytes used and nothing selected, a full-width character (2 bytes) gives 101 and is
        ' dropped, while "a" (1 byte) gives 100 and is accepted.
        If nowleng + lenOnekey - lenSelect > Prp_MaxByteLength Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    '-----------------------------------------------------------------------------------
    '機能：JIS文字変換
    '-----------------------------------------------------------------------------------
    Protected Overridable Overloads Sub OnPaste(ByVal e As EventArgs)
        Dim lenInp As Object = Clipboard.GetDataObject().GetData(DataFormats.Text)
        Dim lenText, lenPaste, lenSelect, lenAll, pasteSize As Integer
        Dim clipString As String

        '// クリップボードにデータがなかった場合         
        If lenInp Is Nothing Then
            Exit Sub
        End If

        '// 貼り付けデータの長さを取得する    
        With Encoding.GetEncoding("Shift_JIS")
            clipString = lenInp.ToString
            lenAll = .GetByteCount(Me.Text)
            lenPaste = .GetByteCount(clipString)
            lenSelect = .GetByteCount(Me.SelectedText)
            ' The room left is the byte limit minus the text that survives the paste. For example,
            ' with a limit of 100, 95 bytes of text and a 5-byte selection, lenText is 90, so up
            ' to 10 bytes can be pasted.
            lenText = lenAll - lenSelect
        End With

        ' 貼り付け可能な長さを計算
        pasteSize = Prp_MaxByteLength - lenText

        '貼り付け可能な長さが0以下の場合
        If (pasteSize <= 0) Then
            Exit Sub
        End If

        ' クリップボードから取得したデータの長さが、貼り付け可能な長さ分より小さかったら、そのまま貼り付ける
        If pasteSize >= lenPaste Then
            ' Assigning SelectedText replaces the selection, or inserts at the caret, which
            ' matches what lenSelect assumed.
            Me.SelectedText = clipString
        Else
            ' 最大文字数までの文字列を取得
            Me.SelectedText = fncGetMidB(clipString, 1, pasteSize).ToString
        End If
    End Sub

    ''' <summary>
    ''' Takes a substring by Shift_JIS bytes, with iStart counted from 1. An omitted iByteSize
    ''' arrives as 0.
    ''' </summary>
    Private Function fncGetMidB(ByVal stTarget As String, ByVal iStart As Integer, Optional ByVal iByteSize As Integer = Nothing) As String
        Try

            Dim iRtn As Integer

            If stTarget = "" Then Return ""

            With Encoding.GetEncoding("Shift_JIS")
                '切り出し可能なバイト長
                iRtn = .GetByteCount(stTarget) - iStart + 1

                '指定なしの場合最大に見なす
                If Not (iByteSize <> Nothing AndAlso iByteSize <= iRtn) Then
                    ' A size of 0, or one larger than the bytes available after iStart, takes
                    ' everything from iStart to the end.
                    iByteSize = iRtn
                End If

                Dim eSjis As System.Text.Encoding
                Dim outF() As Byte   '切り出し先一時格納場所
                eSjis = Encoding.GetEncoding("Shift-JIS")
                ReDim outF(iByteSize - 1)

                'バイト単位で切り出します。
                'これをしないで単純にLen関数でやると、
                '2バイト目の途中で切られるバグが発生します
                Array.Copy(eSjis.GetBytes(stTarget), iStart - 1, outF, 0, iByteSize)
                ' Decoding a byte count that ends halfway through a double-byte character can
                ' produce a last character that does not fit the byte size; the checks below drop
                ' it.
                fncGetMidB = eSjis.GetString(outF)
                iRtn = .GetByteCount(fncGetMidB) - iStart + 1

                ' The last character is removed if it is NUL, or if the decoded result re-encodes
                ' one byte longer than requested. This keeps the result within iByteSize.
                If Asc(Strings.Right(fncGetMidB, 1)) = 0 Then
                    fncGetMidB = fncGetMidB.Substring(0, fncGetMidB.Length - 1)
                ElseIf iByteSize = iRtn - 1 Then
                    fncGetMidB = fncGetMidB.Substring(0, fncGetMidB.Length - 1)
                End If
            End With
        Catch oExcept As clsShard.ThrowException
            ' A ThrowException coming from below gets this class and method added through
            ' subAddKeiro and is rethrown unchanged.
            Call oExcept.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that carries its message, the
            ' original exception, and this class and method name.
            Throw New clsShard.ThrowException( _
                   ex.Message, ex, _
                   System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function
End Class
