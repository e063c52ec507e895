''' <summary>
''' Extends the date picker so that stepping a field past its end with the arrow keys carries into
''' the next month or year. When disabled, it covers itself with a gray label that spells out the
''' date. The key, drop-down and setter overrides set two flags. OnValueChanged reads those flags
''' together with oldValue to decide whether to replace the new value. The mouse-down handler
''' records which field was clicked.
''' </summary>
Public Class dtpDateTimePicker
    Inherits System.Windows.Forms.DateTimePicker

#Region "宣言部"
    Private lbl As Label
    ''' <summary>
    ''' True by default and reset to True after every value change. Only a change right after a
    ''' typed character, a key not matched in OnKeyDown, subSetValue, or a pick made while the
    ''' drop-down calendar is shown skips the carry-over check.
    ''' </summary>
    Private UpDownPressed As Boolean
    Private DropDownShown As Boolean
    Private ValueChanging As Boolean
    ''' <summary>
    ''' Value as it stood after the previous OnValueChanged; it is compared with the new value to
    ''' spot a field that wrapped instead of carrying.
    ''' </summary>
    Private oldValue As Date
    Public p_forcus As c_forcus
#End Region

#Region "定数定義"
    Public Enum c_forcus
        year = 1
        month
        day
    End Enum
    ''' <summary>
    ''' Pixel x offsets that split the control into year, month and day areas for the mouse-down
    ''' handler.
    ''' </summary>
    Private Enum c_ym_pos
        ympos = 60
        mdpos = 117
    End Enum
#End Region

#Region "初期処理"
    Public Sub New()
        lbl = New Label
        UpDownPressed = True
        ValueChanging = False
        DropDownShown = False
        oldValue = Value
        p_forcus = c_forcus.year
        lbl.ForeColor = Color.Gray
        lbl.BackColor = Color.WhiteSmoke
        lbl.Text = Me.Text
        lbl.Visible = False
        lbl.Padding = New Padding(0, 2, 0, 0)

        ' Added as a child so the label covers the picker when it is shown on disable.
        Me.Controls.Add(lbl)
    End Sub
#End Region

#Region "Controlイベント処理(入力不可時コントロール全体を四角で囲む)"
    Private Sub subEnabledChanged(sender As Object, e As System.EventArgs) Handles MyBase.EnabledChanged
        Dim strYmd As String

        If Me.Enabled = False Then
            Me.BackColor = Color.WhiteSmoke
            lbl.Size = Me.Size
            lbl.Location = New Point(-2, 0)
            ' With empty Text the label keeps whatever text it had before.
            If Me.Text.Length > 0 Then
                strYmd = Value.ToString("yyyyMMdd")
                ' Digits are cut from the yyyyMMdd string, and month and day are reparsed to drop
                ' the leading zero, then right-aligned to width two, so 03 becomes " 3".
                lbl.Text = strYmd.Substring(0, 4) & "年" & "  " & Int32.Parse(strYmd.Substring(4, 2)).ToString.PadLeft(2) & "月" & "  " & Int32.Parse(strYmd.Substring(6, 2)).ToString.PadLeft(2) & "日"
            End If
            lbl.Visible = True
        Else
            lbl.Visible = False
            Me.BackColor = Color.White
        End If

    End Sub


    Private Sub ucpDateTimePacker_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown

        ' Clicks left of 60 pick the year, clicks from 60 to 116 the month, and clicks from 117 on
        ' the day.
        If e.X < CType(c_ym_pos.ympos, Integer) Then
            p_forcus = c_forcus.year
        Else
            If e.X < CType(c_ym_pos.mdpos, Integer) Then
                p_forcus = c_forcus.month
            Else
                p_forcus = c_forcus.day
            End If
        End If
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' A key counts as up or down when its code contains all the bits of Keys.Down or Keys.Up;
        ' any other key clears the flag.
        If (CInt((e.KeyCode)) And CType(System.Windows.Forms.Keys.Down, Integer)) = CType(System.Windows.Forms.Keys.Down, Integer) Then
            UpDownPressed = True
        ElseIf (CInt((e.KeyCode)) And CType(System.Windows.Forms.Keys.Up, Integer)) = CType(System.Windows.Forms.Keys.Up, Integer) Then
            UpDownPressed = True
        Else
            UpDownPressed = False
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        UpDownPressed = False
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal eventargs As System.EventArgs)
        DropDownShown = True
        MyBase.OnDropDown(eventargs)
    End Sub

    Protected Overrides Sub OnCloseUp(ByVal eventargs As System.EventArgs)
        DropDownShown = False
        MyBase.OnCloseUp(eventargs)
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
        Dim undef As String
        Dim tmpDate As Date


        ' Assigning Value below raises this method again; the guard makes that inner call return
        ' at once, so only the outer call updates oldValue.
        If ValueChanging Then
            Return

        End If
        ValueChanging = True
        Try

            If UpDownPressed AndAlso Not DropDownShown Then

                ' Down on day 1 wraps to the same month's last day, for example 31. The value is
                ' instead set to oldValue minus one day, which is the last day of the previous
                ' month, clamped to MinDate.
                If oldValue.Day = 1 AndAlso Value.Day > 2 Then

                    ' 月替わり、年替わり処理

                    tmpDate = oldValue.AddDays(-1)
                    Value = If(tmpDate < MinDate, MinDate, tmpDate)

                ElseIf oldValue.Day > 2 AndAlso Value.Day = 1 Then

                    ' Up from a late day wraps to day 1 of the same month, so it becomes oldValue
                    ' plus one day instead, clamped to MaxDate.
                    tmpDate = oldValue.AddDays(1)
                    Value = If(tmpDate > MaxDate, MaxDate, tmpDate)

                ElseIf oldValue.Month = 1 AndAlso Value.Month > 2 Then

                    ' 月替わり、年替わり処理

                    tmpDate = oldValue.AddMonths(-1)
                    ' The same carry applies to months: January stepped down to December of the
                    ' same year becomes December of the previous year.
                    Value = If(tmpDate < MinDate, MinDate, tmpDate)

                ElseIf oldValue.Month > 2 AndAlso Value.Month = 1 Then

                    tmpDate = oldValue.AddMonths(1)
                    Value = If(tmpDate > MaxDate, MaxDate, tmpDate)
                End If
            End If
        Finally
            ' The flags are reset even if assigning Value throws; UpDownPressed goes back to True,
            ' so the next change is checked unless something clears the flag first.
            ValueChanging = False
            UpDownPressed = True
        End Try
        If Me.Enabled = False AndAlso Me.Text.Length > 0 Then
            undef = Value.ToString("yyyyMMdd")
            lbl.Text = undef.Substring(0, 4) & "年" & "  " & Int32.Parse(undef.Substring(4, 2)).ToString.PadLeft(2) & "月" & "  " & Int32.Parse(undef.Substring(6, 2)).ToString.PadLeft(2) & "日"
        End If
        ' The event is raised with the corrected value, and oldValue is recorded only after that.
        MyBase.OnValueChanged(e)
        oldValue = Value
    End Sub
#End Region

#Region "年月日設定(2008.06.30)"
    ''' <summary>
    ''' Clearing the flag keeps a programmatic jump from being read as a wrap; without it, moving
    ''' from day 1 to day 15 would be replaced by the day before day 1.
    ''' </summary>
    Public Sub subSetValue(ByVal prm_date As Date)
        UpDownPressed = False
        Me.Value = prm_date
    End Sub
#End Region

End Class
