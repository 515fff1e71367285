' Loads a camera page into an embedded WebBrowser and copies the picture shown there into the
' PictureBox pic. Apply builds the page address from the URL, user name and password fields.
' Select stores the rectangle of the picture found in the browser, and Grab copies that screen
' area into a bitmap kept in pic. Grab and Test3 read the stored rectangle, so Select has to run
' first; until it does, they exit because the width or height is zero or less. Test2 instead has
' the browser's ActiveX object draw the page's first element into a bitmap through OleDraw.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.reflection


Imports System.Drawing


Partial Public Class frmDemo
    Const WM_PRINT As Integer = 791 ' Use the WM_PRINT command to request that the control draws itself in the gdi of the screen.
    Const PRF_CLIENT As Int32 = &H4
    Const PRF_CHILDREN As Int32 = &H10
    Const PRF_NON_CLIENT As Int32 = &H2


    ' Declarations - send windows message to alternative window handle
    Public Declare Function SendMessage Lib "User32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As IntPtr, ByVal lParam As Int32) As Int32
    'Used to get the device context for the desktop window.
    Public Declare Function GetWindowDC Lib "User32.dll" Alias "GetWindowDC" (ByVal hwnd As Int32) As Integer
    'Used to release the device context for the desktop window.

    Public Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
    'Creates a device content compatible with the current screen.

    Public Declare Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hdc As Integer) As Integer
    'Used to copy the desktop onto a bitmap.

    Public Declare Function CreateCompatibleBitmap Lib "gdi32.dll" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    <DllImport("GDI32.DLL")> _
    Private Shared Function DeleteObject(ByVal objectHandle As IntPtr) As Boolean
    End Function

    Public Declare Function SelectObject Lib "gdi32.dll" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer

    Public Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As Boolean

    Dim myUrl As Uri
    ''' <summary>
    ''' Set together by GetObjectPosition, so m_ImageSize always equals ImageRectangle.Size; both
    ''' stay empty until Select runs.
    ''' </summary>
    Private m_ImageSize As Size
    Private ImageRectangle As Rectangle

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The credentials go to frmFormat.CameraUrl along with the address. New Uri throws if the
        ' string it returns cannot be parsed as a URI.
        myUrl = New Uri(frmFormat.CameraUrl(txtUrl.Text, txtUserName.Text, MaskedTextBoxPassword.Text))
        WebBrowser.Url = myUrl
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        GetObjectPosition()
    End Sub

    Private Sub btnGrab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrab.Click
        ' The bitmap is made once and reused, so later size changes do not resize it; without a
        ' picture found by Select there is nothing to grab.
        If m_ImageSize.Width <= 0 OrElse m_ImageSize.Height <= 0 Then Exit Sub
        If pic.Image Is Nothing Then
            pic.Size = ImageRectangle.Size
            pic.Image = New Bitmap(m_ImageSize.Width, m_ImageSize.Height, PixelFormat.Format24bppRgb)
        End If
        Using g As Graphics = Graphics.FromImage(pic.Image)
            ' ImageRectangle is used as screen coordinates here. For a rectangle at (100, 50)
            ' sized 640x480, the screen pixels (100, 50) to (739, 529) are copied to (0, 0) of the
            ' bitmap.
            g.CopyFromScreen(ImageRectangle.Left, ImageRectangle.Top, 0, 0, ImageRectangle.Size)
        End Using
        ' Drawing into the existing Image does not repaint the PictureBox on its own, so
        ' Invalidate forces the repaint.
        pic.Invalidate()
    End Sub

    Private Sub GetObjectPosition()
        ImageRectangle = frmFormat.FindImageRectangle(WebBrowser)
        m_ImageSize = ImageRectangle.Size
    End Sub

    Private Sub Test1()


    End Sub

    Private Sub Test2()
        ' Children(0) below would fail when no page has loaded or the body has no child elements.
        If WebBrowser.Document Is Nothing OrElse WebBrowser.Document.Body Is Nothing OrElse WebBrowser.Document.Body.Children.Count = 0 Then Exit Sub
        ' The browser is resized to the first body element's offset size, so the bitmap and bounds
        ' below cover just that element.
        Me.WebBrowser.Height = WebBrowser.Document.Body.Children(0).OffsetRectangle.Height 'List item 0.....Rest will be item 1.........
        Me.WebBrowser.Width = WebBrowser.Document.Body.Children(0).OffsetRectangle.Width

        Dim toDisplay As Rectangle = _
        New Rectangle(0, 0, WebBrowser.Width, WebBrowser.Height)
        Dim b As Bitmap = New Bitmap(WebBrowser.Width, WebBrowser.Height, PixelFormat.Format32bppArgb)
        Dim gr As Graphics = Graphics.FromImage(b)
        Dim hdcDest As IntPtr = gr.GetHdc()
        ' OleDraw takes the control's IUnknown and an HDC. The aspect value 1 is DVASPECT_CONTENT,
        ' the normal content view.
        Dim hPtr As IntPtr = Marshal.GetIUnknownForObject(WebBrowser.ActiveXInstance)
        OLE32.OleDraw(hPtr, 1, hdcDest, toDisplay)
        ' GetIUnknownForObject adds a reference, which Release balances. ReleaseHdc has to run
        ' before gr is disposed.
        Marshal.Release(hPtr)
        gr.ReleaseHdc(hdcDest)
        gr.Dispose()
    End Sub


    Private Sub Test3()
        Dim source As Bitmap = Nothing
        Dim Bmp As Bitmap

        Dim hwnd As IntPtr

        Dim hBmp As IntPtr
        Dim hDC As IntPtr
        Dim newDC As IntPtr
        Dim hOldBitmap As IntPtr
        ' The crop below comes from the rectangle stored by Select, so Test3 has nothing to cut
        ' out before Select runs.
        If ImageRectangle.Width <= 0 OrElse ImageRectangle.Height <= 0 Then Exit Sub
        hwnd = Me.Handle
        hwnd = WebBrowser.Handle

        ' WM_PRINT makes the browser window paint itself into a memory DC that holds a compatible
        ' bitmap. The old bitmap is selected back before DeleteDC, and FromHbitmap copies the
        ' pixels so that hBmp can then be deleted.
        newDC = CreateCompatibleDC(0)
        hDC = GetWindowDC(hwnd)
        hBmp = CreateCompatibleBitmap(hDC, Me.Width, Me.Height)
        ReleaseDC(hwnd, hDC)
        hOldBitmap = SelectObject(newDC, hBmp)
        SendMessage(hwnd, WM_PRINT, newDC, PRF_CLIENT Or PRF_CHILDREN)
        SelectObject(newDC, hOldBitmap)
        DeleteDC(newDC)

        source = Bitmap.FromHbitmap(hBmp)
        DeleteObject(hBmp)
        ' ImageRectangle is cut out of the captured window image. For example, a rectangle at (20,
        ' 30) sized 320x240 takes source pixels (20, 30) through (339, 269).
        Bmp = New Bitmap(ImageRectangle.Width, ImageRectangle.Height, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(Bmp)
            g.DrawImage(source, New Rectangle(0, 0, Bmp.Width, Bmp.Height), ImageRectangle, GraphicsUnit.Pixel)
        End Using
        source.Dispose()
    pic.SizeMode = PictureBoxSizeMode.AutoSize
    ' The previous image is disposed before it is replaced, since nothing else holds it.
    If pic.Image IsNot Nothing Then pic.Image.Dispose()
    pic.Image = Bmp
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Test1()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Test2()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Test3()
    End Sub

    Public Class OLE32

        ''' <summary>
        ''' Used by Test2 to make the browser's ActiveX object render into a device context. The
        ''' bounds are passed ByRef so that OleDraw receives a pointer to them.
        ''' </summary>
        Public Declare Function OleDraw Lib "ole32.dll" ( _
            ByVal pUnk As IntPtr, _
            ByVal dwAspect As Integer, _
            ByVal hdcDraw As IntPtr, _
            ByRef lprcBounds As Rectangle _
            ) As Integer
    End Class

End Class
