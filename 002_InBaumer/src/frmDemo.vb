' Demo window that drives a clsBaumer camera object and shows its frames live. Button1 must run
' first: it creates cBaumer, lists the cameras, picks the first one and enables the other two
' buttons. Button2 connects and sets Play, and Button3 clears Play and disconnects; closing the
' form does the same once cBaumer exists. Each ImageArrayIsReady event is moved onto the UI thread
' through ImgAsync, and its byte array is then copied into the PictureBox bitmap.
Option Strict On
Option Explicit On

Public Class frmDemo

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    Private WithEvents cBaumer As clsBaumer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.TextBox1.AppendText("Initialize: ")

        cBaumer = New clsBaumer

        Me.TextBox1.AppendText("OK" & vbNewLine & "Counting cameras: ")

        Dim Temp As New List(Of String)

        ' GetCameras fills the passed list.
        cBaumer.GetCameras(Temp)

        Me.TextBox1.AppendText(CStr(Temp.Count) & vbNewLine & "Selected camera: ")
        If Temp.Count > 0 Then
            ' With no camera found, CameraName keeps its previous value, which is Nothing on the
            ' first run.
            CameraName = Temp(0)
        End If

        Me.TextBox1.AppendText(CameraName & vbNewLine)

        If Temp.Count > 0 Then
            Me.Button2.Enabled = True
            Me.Button3.Enabled = True
        Else
            Me.Button2.Enabled = False
            Me.Button3.Enabled = False
        End If

        ' The delegate points back at the event handler, so Invoke can run that handler again on
        ' the UI thread.
        ImgAsync = AddressOf Me.cBaumer_ImageArrayIsReady
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        cBaumer.ConnectToCamera(CameraName)
        cBaumer.Play = True
    End Sub

    Private CameraName As String

    ''' <summary>
    ''' This signature matches ImageArrayIsReady, so the handler itself can serve as the delegate
    ''' target.
    ''' </summary>
    Private Delegate Sub ImgDelegate(ByVal ImageIdentifier As Integer, ByVal ImageSize As System.Drawing.Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer)
    Private ImgAsync As ImgDelegate

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        cBaumer.Play = False
        cBaumer.DisconnectFromCamera()
    End Sub

    Private Sub frmDemo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If cBaumer IsNot Nothing Then
            Button3_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cBaumer_ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As System.Drawing.Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer) Handles cBaumer.ImageArrayIsReady

        If Me.InvokeRequired Then
            ' Invoke blocks the camera's thread until the UI thread has copied the frame.
            Me.Invoke(Me.ImgAsync, New Object() {ImageIdentifier, ImageSize, BitsPerPixel, Stride})
        Else
            Dim TempImg As System.Drawing.Bitmap

            ' The bitmap is reused and rebuilt only when the frame size changes. It has 32 bits per pixel, since
            ' Mono draws no 24-bit bitmap on screen; LockBits below still takes the frame's 24-bit rows.
            If PictureBox1.Image Is Nothing OrElse PictureBox1.Image.Size <> ImageSize Then
                If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
                PictureBox1.Image = New System.Drawing.Bitmap(ImageSize.Width, ImageSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            End If

            TempImg = CType(PictureBox1.Image, System.Drawing.Bitmap)

            ' The lock gives a 24-bit view, and its Stride sets the copy length. For example, a
            ' 640 by 480 frame has a stride of 1920, so 921,600 bytes are copied. A width of 641
            ' needs 1923 bytes per row, padded to 1924.
            Dim ImgData As System.Drawing.Imaging.BitmapData = TempImg.LockBits(New Rectangle(0, 0, TempImg.Width, TempImg.Height), System.Drawing.Imaging.ImageLockMode.WriteOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            System.Runtime.InteropServices.Marshal.Copy(cBaumer.ImageByteArray, 0, ImgData.Scan0, ImgData.Height * ImgData.Stride)

            ' Unlocking writes the 24-bit rows back into the 32-bit bitmap.
            TempImg.UnlockBits(ImgData)
            PictureBox1.Image = TempImg
            ' The bitmap object is unchanged, so Invalidate is what makes the box repaint.
            PictureBox1.Invalidate()
        End If

    End Sub

End Class
