''' <summary>
''' ホストの画像設定画面
''' 処理概要 : prm_ary_key（種別、表示名、初回、現在の画像）で開き、利用者が選んだ画像ファイルの画像を
'''            prm_ary_key(0) に入れて selected = True を返す。
''' </summary>
Public Class frmPicSet
    Inherits Form

    ''' <summary>
    ''' A copy of the caller's key. Changes reach the caller only through the assignment back to the
    ''' ByRef parameter after ShowDialog returns.
    ''' </summary>
    Private pri_key As clsShard.srtPrmKey
    Private picImage As New PictureBox With {.Location = New Point(10, 40), .Size = New Size(300, 200), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
    Private txtFile As New TextBox With {.Location = New Point(10, 10), .Width = 220, .Name = "txtFile"}
    Private WithEvents btnRef As New Button With {.Text = "参照", .Location = New Point(235, 8), .Width = 75}
    Private WithEvents btnSet As New Button With {.Text = "設定", .Location = New Point(10, 250), .Name = "btnSet"}
    Private WithEvents btnBack As New Button With {.Text = "戻る", .Location = New Point(110, 250)}

    ''' <summary>
    ''' 画面表示（ライブラリの画面と同じ呼び方：選んだ画像は prm_key.prm_ary_key(0)、selected で返す）
    ''' </summary>
    Public Sub subShowForm(ByVal Owner As IWin32Window, ByRef prm_key As clsShard.srtPrmKey, Optional ByVal prm_dialog As Boolean = True, Optional ByVal prm_owner_hide As Boolean = True)
        pri_key = prm_key
        pri_key.selected = False
        ' Entry 1 of prm_ary_key supplies the title.
        Text = "画像設定 - " & CStr(pri_key.prm_ary_key(1))
        ClientSize = New Size(320, 285)
        StartPosition = FormStartPosition.CenterParent
        ' Entry 3 must be an Image or Nothing, or CType throws. Nothing leaves the preview empty.
        picImage.Image = CType(pri_key.prm_ary_key(3), Image)
        Controls.AddRange({txtFile, btnRef, picImage, btnSet, btnBack})
        ShowDialog(Owner)
        prm_key = pri_key
    End Sub

    ''' <summary>参照：画像ファイルを選ぶ</summary>
    Private Sub btnRef_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRef.Click
        Using dlg As New OpenFileDialog With {.Filter = "画像|*.jpg;*.jpeg;*.png;*.bmp;*.gif|すべて|*.*"}
            ' The preview loads from the path, but 設定 reads txtFile, so a path typed by hand is
            ' also used.
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName : picImage.ImageLocation = dlg.FileName
        End Using
    End Sub

    ''' <summary>設定：選んだファイルの画像を返す</summary>
    Private Sub btnSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSet.Click
        Try
            ' Image.FromFile holds the file open while the image lives. Copying it into a new
            ' Bitmap and then disposing the original releases the file.
            Using img As Image = Image.FromFile(txtFile.Text)
                ' The whole array is replaced by a one-element array, so the caller gets back only
                ' the image and the other entries are gone.
                pri_key.prm_ary_key = {New Bitmap(img)}
            End Using
            pri_key.selected = True
            Close()
        Catch ex As Exception
            ' An empty or unreadable path makes FromFile throw. The error is wrapped, selected
            ' stays False, and the form stays open.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>戻る（設定しない）</summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        Close()
    End Sub

End Class
