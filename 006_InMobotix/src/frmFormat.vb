Imports System.Runtime.InteropServices

''' <summary>
''' Hosts the camera settings page. Closing the window parks it off-screen instead, unless
''' ExitActive is set.
''' </summary>
Public Class frmFormat

    Public Class OLE32
        Public Declare Function OleDraw Lib "ole32.dll" (ByVal pUnk As System.IntPtr, _
                                       ByVal dwAspect As Integer, _
                                       ByVal hdcDraw As System.IntPtr, _
                                       ByRef lprcBounds As System.Drawing.Rectangle) As Integer
    End Class


    Private Const PRF_NONCLIENT As Integer = &H2 ' Draw the window frame.
    Private Const PRF_CLIENT As Integer = &H4 ' Draw the client area.
    Private Const PRF_ERASEBKGND As Integer = &H8 ' Erase the background before drawing the window.
    Private Const PRF_CHILDREN As Integer = &H10 ' Draw all visible children windows.
    Private Const PRF_OWNED As Integer = &H20 ' Draw all owned windows.
    Private Const WM_PRINT As Integer = &H317
    Private Const WM_CLOSE As Integer = &H10
    Private Const WM_PAINT As Integer = &HF
    Private Const WM_PRINTCLIENT As Integer = &H318
    Dim m_IsReady As Boolean
    Friend ImageRectangle As Rectangle
    Private m_ImageSize As Size
    Private m_Stride As Integer
    Private m_GrabIsActive As Boolean

    Public ReadOnly Property ImageSize() As Size
        Get
            Return m_ImageSize
        End Get
    End Property
    Public Property Stride() As Integer
        Get
            Return m_Stride
        End Get
        Set(ByVal value As Integer)
            m_Stride = value
        End Set
    End Property
    ''' <summary>
    ''' Reports not ready while a grab runs or the form is exiting, whatever m_IsReady holds.
    ''' </summary>
    Public ReadOnly Property IsReady() As Boolean
        Get
            If m_GrabIsActive Then Return False
            If ExitActive Then Return False
            Return m_IsReady
        End Get
    End Property

    <DllImport("User32.dll")> _
    Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As Integer) As Integer
    End Function

    <DllImport("User32.dll")> _
    Shared Function PrintWindow(ByVal hWnd As IntPtr, ByVal hDc As Integer, ByVal lParam As Integer) As Integer
    End Function

    <DllImport("User32.dll")> _
    Shared Function GetWindowDC(ByVal hwnd As Integer) As Integer
    End Function

    <DllImport("user32.dll")> _
   Shared Function ReleaseDC(ByVal hDC As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")> _
    Shared Function ReleaseDC(ByVal hWnd As System.IntPtr, ByVal hDC As System.IntPtr) As Int32
    End Function

    <DllImport("gdi32.dll")> _
    Shared Function CreateCompatibleDC(ByVal hdc As Integer) As Integer
    End Function

    <DllImport("gdi32.dll")> _
    Shared Function CreateCompatibleBitmap(ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    End Function

    <DllImport("gdi32.dll")> _
    Shared Function DeleteDC(ByVal hdc As Integer) As Integer
    End Function

    <DllImport("GDI32.DLL")> _
 Private Shared Function DeleteObject(ByVal objectHandle As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Shared Function SelectObject(ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    End Function

    <DllImport("user32.dll")> _
    Shared Function GetDesktopWindow() As Integer
    End Function

    <DllImport("gdi32.dll")> _
    Shared Function BitBlt(ByVal hDCDest As Integer, ByVal XDest As Integer, ByVal YDest As Integer, _
      ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hDCSrc As Integer, ByVal XSrc As Integer, _
      ByVal YSrc As Integer, ByVal dwRop As Integer) As Integer
    End Function


    ''' <summary>
    ''' Rechecks the taskbar button on every move step, so dragging the window back on-screen shows
    ''' it again.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_MOVING Then
            ShowHideTaskBar()
        End If
        MyBase.WndProc(m)
    End Sub


    Const WM_MOVING As Integer = &H216
    ''' <summary>
    ''' Only a top-left corner at non-negative coordinates counts as visible. Any negative
    ''' coordinate hides the taskbar button.
    ''' </summary>
    Private Sub ShowHideTaskBar()
        If Me.Left >= 0 And Me.Top >= 0 Then
            ShowInTaskbar = True
        Else
            ShowInTaskbar = False
        End If
    End Sub
    Public ExitActive As Boolean
    ''' <summary>
    ''' Cancels the close and moves the form fully off-screen, 10 pixels beyond its own size. At 800
    ''' x 650 it lands at (-810, -660). A form already off-screen, or one with ExitActive set,
    ''' closes normally, as it does when Windows shuts down or the user logs off.
    ''' </summary>
    Private Sub frmFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If ExitActive = False And Me.Left >= 0 And Me.Top >= 0 And e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True
            Me.Location = New Point(0 - Me.Width - 10, 0 - Me.Height - 10)
        End If
    End Sub

    Private Sub WebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser.DocumentCompleted
        GetObjectPosition()
    End Sub

    ''' <summary>
    ''' Ticks every second after a resize. Once the form is off-screen the timer stops, but this
    ''' tick still calls GetObjectPosition.
    ''' </summary>
    Private Sub TimerResize_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerResize.Tick
        If Me.Left < 0 Or Me.Top < 0 Then TimerResize.Enabled = False
        GetObjectPosition()
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Overrides the designer size of 554 x 352.
        Me.Width = 800
        Me.Height = 650
        ' Stays off the taskbar until ShowHideTaskBar sees an on-screen position.
        Me.ShowInTaskbar = False
    End Sub

    Private Sub frmFormat_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ShowHideTaskBar()
    End Sub

    Private Sub frmFormat_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ShowHideTaskBar()
    End Sub

    Private Sub frmFormat_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        TimerResize.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the camera page. User name and password go into the URL as http://user:password@host;
    ''' an empty URL ends the link.
    ''' </summary>
    Public Sub SetUrl(ByVal Url As String, ByVal UserName As String, ByVal Password As String)
        m_IsReady = False
        If String.IsNullOrEmpty(Url) Then
            WebBrowser.Navigate("about:blank")
            Exit Sub
        End If
        WebBrowser.Url = New Uri(CameraUrl(Url, UserName, Password))
    End Sub

    ''' <summary>
    ''' The address with the credentials in it; without a user name the address stays as it is
    ''' (given "http://" where it has no scheme).
    ''' </summary>
    Public Shared Function CameraUrl(ByVal Url As String, ByVal UserName As String, ByVal Password As String) As String
        If String.IsNullOrEmpty(UserName) Then Return If(Url.Contains("://"), Url, "http://" & Url)
        If Url.StartsWith("http://") Then Url = Url.Substring(Len("http://"))
        Return "http://" & UserName & ":" & Password & "@" & Url
    End Function

    ''' <summary>
    ''' Finds the camera picture, the largest image of the page, and keeps its screen position.
    ''' </summary>
    Private Sub GetObjectPosition()
        ImageRectangle = FindImageRectangle(WebBrowser)
        m_ImageSize = ImageRectangle.Size
        m_IsReady = m_ImageSize.Width > 0 AndAlso m_ImageSize.Height > 0
    End Sub

    ''' <summary>
    ''' Screen rectangle of the largest image in the browser's page; empty while no page is loaded.
    ''' </summary>
    Friend Shared Function FindImageRectangle(ByVal Browser As WebBrowser) As Rectangle
        If Browser.Document Is Nothing Then Return Rectangle.Empty
        Dim Picture As HtmlElement = Nothing
        For Each Img As HtmlElement In Browser.Document.Images
            Dim Area As Integer = Img.OffsetRectangle.Width * Img.OffsetRectangle.Height
            If Picture Is Nothing OrElse Area > Picture.OffsetRectangle.Width * Picture.OffsetRectangle.Height Then Picture = Img
        Next
        If Picture Is Nothing Then Return Rectangle.Empty
        ' OffsetRectangle is relative to the OffsetParent, so the parents' offsets are added up.
        Dim Position As Point = Point.Empty
        Dim Element As HtmlElement = Picture
        Do While Element IsNot Nothing
            Position.Offset(Element.OffsetRectangle.Location)
            Element = Element.OffsetParent
        Loop
        Return New Rectangle(Browser.PointToScreen(Position), Picture.OffsetRectangle.Size)
    End Function

    ''' <summary>
    ''' Copies the camera picture from the screen; Nothing while no picture was found.
    ''' </summary>
    Public Function GrabImage() As Bitmap
        If ImageRectangle.Width <= 0 OrElse ImageRectangle.Height <= 0 Then Return Nothing
        m_GrabIsActive = True
        Try
            Dim Bm As New Bitmap(ImageRectangle.Width, ImageRectangle.Height, Imaging.PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(Bm)
                g.CopyFromScreen(ImageRectangle.Left, ImageRectangle.Top, 0, 0, ImageRectangle.Size)
            End Using
            Return Bm
        Finally
            m_GrabIsActive = False
        End Try
    End Function
End Class
