' Prints a snapshot of a Windows Forms form. PrintForm copies the form's client area into a bitmap
' with CaptureControl and keeps it in memoryImage for the PrintPage handler. It then prints one
' landscape page and disposes the bitmap. The capture must happen before Print, because the
' handler only draws what that field holds.
Imports System.Runtime.InteropServices

Public Class clsPrintForm

#Region "Win32API関連の宣言..."

    <DllImport("gdi32.dll")> _
    Private Shared Function BitBlt( _
        ByVal hdcDest As IntPtr, _
        ByVal nXDest As Integer, _
        ByVal nYDest As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, _
        ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, _
        ByVal dwRop As Integer) _
    As Boolean
    End Function

    Private Const SRCCOPY As Integer = &HCC0020

#End Region

    ''' <summary>
    ''' Shared by PrintForm and the PrintPage handler. It is usable only while PrintForm's Print
    ''' call runs, because it is disposed right afterwards.
    ''' </summary>
    Private memoryImage As Bitmap

    ''' <summary>帳票の文字色</summary>
    Public Class enumFontColor
        Public Const BlackColor As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Black
    End Class

    ''' <summary>帳票の背景色</summary>
    Public Class enumFillColor
        Public Const WhiteColor As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.RGB_WHITE
    End Class

#Region "フォームをまるごとプリントする..."

    Public Sub PrintForm(ByVal frm As System.Windows.Forms.Form)
        'フォームのイメージを取得する
        memoryImage = CaptureControl(frm)

        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        pd.DefaultPageSettings.Landscape = True
        Try
            pd.Print()
        Finally
            memoryImage.Dispose()
            pd.Dispose()
        End Try
    End Sub

#End Region

#Region "指定されたコントロールのイメージを取得する..."

    Public Function CaptureControl(ByVal ctrl As System.Windows.Forms.Control) As Bitmap
        ' Width and height come from the client rectangle, so the title bar and borders are
        ' excluded. Passing the Graphics object gives the bitmap the screen's resolution.
        Dim g As System.Drawing.Graphics = ctrl.CreateGraphics
        'イメージを作成
        Dim bmp As New System.Drawing.Bitmap(ctrl.ClientRectangle.Width, _
                                             ctrl.ClientRectangle.Height, g)
        Dim gBmp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        'DCを取得
        Dim dcReceiver As IntPtr = g.GetHdc()
        ' BitBlt with SRCCOPY copies whatever is currently drawn in that window area into the
        ' bitmap. Both DCs are released before their Graphics objects are disposed.
        Dim dcBmp As IntPtr = gBmp.GetHdc()
        'DeviceContextを再現
        BitBlt(dcBmp, 0, 0, bmp.Width, bmp.Height, dcReceiver, 0, 0, SRCCOPY)
        'リソースを解放します
        g.ReleaseHdc(dcReceiver)
        gBmp.ReleaseHdc(dcBmp)
        gBmp.Dispose()
        g.Dispose()
        ' イメージを返す
        Return bmp
    End Function

#End Region

#Region "プリントイメージの作成..."

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws the bitmap at the page's top-left corner without fitting it to the page.
        ' HasMorePages is left false, so only one page prints.
        e.Graphics.DrawImage(memoryImage, 0, 0)
    End Sub

#End Region


End Class
