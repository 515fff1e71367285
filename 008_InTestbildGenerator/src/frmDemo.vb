' Shows frames from a test-image generator in a picture box. On load the form connects the
' generator and starts playback. Each ImageArrayIsReady event then reads the generator's byte
' array and turns it into a bitmap using the frame's size and bytes per pixel. Two buttons pass
' clicks on to the generator's input and format dialogs. ArrayToImageData and BytesInPixelFormat
' copy a raw byte array into a locked 24 bpp bitmap in a single block.
Imports System.Runtime.InteropServices

Public Class frmDemo
    Private WithEvents cTestBildGenerator As New clsTestBildGenerator

    Private Sub frmDemo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is made before Play is set, so playback is switched on for a generator
        ' that is already connected.
        Me.cTestBildGenerator.ConnectToCamera("")
        Me.cTestBildGenerator.Play = True
    End Sub

    ''' <summary>
    ''' BitsPerPixel is turned into bytes by integer division, for example 24 \ 8 = 3, and that
    ''' value picks the pixel format for the shown copy.
    ''' </summary>
    Private Sub cTestBildGenerator_ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As System.Drawing.Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer) Handles cTestBildGenerator.ImageArrayIsReady
        ' The frame is read in the format it was made in; Mono's PictureBox shows no 24 bpp bitmaps, so a 32 bpp copy is shown.
        Me.pic.Image = New Bitmap(TB.Imaging.modImaging.ArrayToBitmapData(Me.cTestBildGenerator.ImageByteArray, ImageSize, TB.Imaging.modImaging.PixelFormatInBytes(BitsPerPixel \ 8)))
        ' Invalidate makes the picture box repaint with the newly assigned image.
        Me.pic.Invalidate()
    End Sub

    Private Function ArrayToImageData(ByVal ArrSrc() As Byte, ByVal ImageSize As System.Drawing.Size, ByVal PixelFormat As System.Drawing.Imaging.PixelFormat) As System.Drawing.Bitmap
        Dim img As System.Drawing.Bitmap = Nothing
        Dim bmd As System.Drawing.Imaging.BitmapData
        Dim ErrorMessage As String = ""

        If ArrSrc Is Nothing Then Return img

        bmd = Nothing
        'DIB anlegen 
        Try
            ' If this throws, img stays Nothing, so the LockBits call below also throws and is
            ' caught as well.
            img = New Bitmap(ImageSize.Width, ImageSize.Height, Imaging.PixelFormat.Format24bppRgb)
        Catch ex As Exception
            ErrorMessage = ex.Message & vbNewLine & "Image: " & ImageSize.Width & "x" & ImageSize.Height
        End Try
        'Stride berechnen (Zeile in Pixel * Größe Pixelformat) 
        Dim BytesInPixel As Integer = BytesInPixelFormat(PixelFormat)
        Try
            bmd = img.LockBits(New Rectangle(0, 0, ImageSize.Width, ImageSize.Height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format24bppRgb)
        Catch ex As Exception
            ErrorMessage = ex.Message & vbNewLine & "Image: " & ImageSize.Width & "x" & ImageSize.Height
        End Try
        ' Where the bitmap could not be made or locked, the picture box gets Nothing and shows no image.
        If bmd Is Nothing Then Return Nothing
        'Unmanaged Pointer holen
        Dim Stride As Integer = bmd.Stride
        ' Stride counts each row's padding to a multiple of 4 bytes. For example, 641 pixels at 3
        ' bytes is 1923, rounded up to 1924, and with 480 rows iLength is 923520.
        Dim iLength As Integer = Stride * ImageSize.Height

        If ArrSrc.Length < iLength Then
            ' Padding with zero bytes to iLength keeps Marshal.Copy from reading past the end.
            ' ReDim creates a new array, so the caller's array is left unchanged.
            ReDim Preserve ArrSrc(0 To iLength - 1)
        End If
        'alles in ImageData kopieren 
        If ErrorMessage = "" Then
            ' The whole buffer is copied at once, so ArrSrc must already be laid out with the
            ' bitmap's stride.
            Marshal.Copy(ArrSrc, 0, bmd.Scan0, iLength)
            img.UnlockBits(bmd)
        End If

        Return img
    End Function

    Private Function BytesInPixelFormat(ByVal PixelFormat As System.Drawing.Imaging.PixelFormat) As Integer
        Select Case PixelFormat
            Case Imaging.PixelFormat.Format8bppIndexed : Return 1
            Case Imaging.PixelFormat.Format24bppRgb : Return 3
            Case Imaging.PixelFormat.Format32bppRgb : Return 4
            Case Else
                ' Formats not listed here are treated as 3 bytes, the 24 bpp size.
                Return 3 'Standardwert ... zur Notfallfallbehandlung
        End Select
    End Function

    Private Sub btnInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInput.Click
        ' The generator owns the dialog, and the form only forwards the click.
        Me.cTestBildGenerator.ShowInputDialog()
    End Sub

    Private Sub btnFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat.Click
        Me.cTestBildGenerator.ShowFormatDialog()
    End Sub
End Class
