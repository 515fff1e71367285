' Loads, creates, rescales, encodes and converts GDI+ bitmaps, and moves pixel data between
' bitmaps and byte arrays. Two kinds of byte array appear: raw pixel buffers laid out row by row
' with a stride (BitmapDataToArray, ArrayToBitmapData) and encoded image files (BitmapToArray,
' ArrayToBitmap). BytesInPixelFormat and GetScanline give the per-pixel and per-row sizes a raw
' buffer needs. The no-copy ArrayToBitmapData keeps its source array pinned through a weak table
' keyed by the returned bitmap.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace TB.Imaging
Public Module modImaging

    'Ladet Bitmaps ohne Sperre
    Public Function LoadBitmapWithoutLock(ByVal FileName As String) As Bitmap
        Dim out As Bitmap
        Dim fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
        ' GDI+ reads the image stream for the bitmap's lifetime, so it gets a copy in memory.
        Dim ms As New MemoryStream
        fs.CopyTo(ms)
        out = New Bitmap(ms)
        ' Once the copy is made the file is closed, so it can be moved or overwritten while the
        ' bitmap is in use.
        fs.Close()
        LoadBitmapWithoutLock = out
    End Function

    'Erzeugt eine Farbablauf Bitmap
    Public Function FarbVerlauf(ByVal ObjSize As Size, Optional ByVal Col1 As Integer = -1, Optional ByVal Col2 As Integer = -1) As Bitmap
        ' Colours are ARGB integers; -1 selects the default, which is white at the top and gray at
        ' the bottom of the vertical gradient.
        If Col1 = -1 Then Col1 = Color.White.ToArgb
        If Col2 = -1 Then Col2 = Color.Gray.ToArgb
        Dim bm_n As New Bitmap(ObjSize.Width, ObjSize.Height)
        Dim grfx As Graphics = Graphics.FromImage(bm_n)
        Dim rect As New Rectangle(0, 0, ObjSize.Width, ObjSize.Height)
        Dim linGradBrush As New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(Col1), Color.FromArgb(Col2), Drawing2D.LinearGradientMode.Vertical)
        grfx.FillRectangle(linGradBrush, rect)
        Return bm_n
    End Function

    'Bitmap in Komprimiertes Jpeg Image speichern (DateiName incl. Pfad)
    Public Sub SaveJpg(ByVal FileName As String, _
                       ByVal Img As Image, _
                       ByVal QualityPercent As Long)
        ' Any value outside 0 to 100, such as -5, becomes 100.
        If QualityPercent < 0 Or QualityPercent > 100 Then
            QualityPercent = 100
        End If
        Dim Ratio As New EncoderParameter(Global.System.Drawing.Imaging.Encoder.Quality, QualityPercent)
        Dim CodecInfo As ImageCodecInfo = GetEncoderInfo("image/jpeg")
        Dim EncoderParams As New EncoderParameters(1)
        EncoderParams.Param(0) = Ratio
        Img.Save(FileName, CodecInfo, EncoderParams)
    End Sub
    'Hilfsfunktion zum Encoden von Jpgs
    Private Function GetEncoderInfo(ByVal MimeType As String) As ImageCodecInfo
        Dim j As Integer
        Dim Encoders() As ImageCodecInfo

        Encoders = ImageCodecInfo.GetImageEncoders()
        ' Linear search over the installed encoders; Nothing is returned when no encoder has the
        ' given MIME type.
        For j = 0 To UBound(Encoders)
            If Encoders(j).MimeType = MimeType Then
                Return Encoders(j)
            End If
        Next
        Return Nothing
    End Function

    'Erzeugt ein verkleinertes Bitmap (Zoom in Prozent)
    Public Function CreateReScaledImage(ByVal SrcBm As Bitmap, _
                                     ByVal Percent As Single) As Bitmap
        If SrcBm Is Nothing Then Return Nothing
        ' Percent scales both sides: a 200 x 150 bitmap at 50 becomes 100 x 75. CInt rounds to the
        ' nearest integer, with ties going to the even one.
        Dim w As Integer = CInt(SrcBm.Width / 100 * Percent)
        Dim h As Integer = CInt(SrcBm.Height / 100 * Percent)
        Return CreateReScaledImage(SrcBm, New Size(w, h))
    End Function

    'Normales Reduziert/Vergrößert ein Bild
    Public Function CreateReScaledImage(ByVal SrcBm As Bitmap, _
                                     ByVal NewSize As Size) As Bitmap
        If SrcBm Is Nothing Then Return Nothing
        ' A matching size returns a clone, so the caller always gets a bitmap separate from the
        ' source.
        If SrcBm.Size = NewSize Then Return CType(SrcBm.Clone, Bitmap)
        ' A side that rounds to 0 is raised to 1 pixel; for example, 1 percent of a 40-pixel width
        ' gives CInt(0.4) = 0, which becomes 1.
        Dim dstBm As New Bitmap(Math.Max(1, NewSize.Width), Math.Max(1, NewSize.Height), SrcBm.PixelFormat)
        Dim g As Graphics = Graphics.FromImage(dstBm)
        Try
            Dim rc As New Rectangle(0, 0, SrcBm.Width, SrcBm.Height)
            Dim rcDst As New Rectangle(0, 0, dstBm.Width, dstBm.Height)
            If rcDst.Width < 1 Then rcDst.Width = 1
            If rcDst.Height < 1 Then rcDst.Height = 1
            ' With nearest-neighbour sampling and no smoothing, each destination pixel takes one
            ' source pixel's colour rather than a blend.
            g.InterpolationMode = Global.System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor
            g.SmoothingMode = Global.System.Drawing.Drawing2D.SmoothingMode.None
            g.DrawImage(SrcBm, rcDst, rc, GraphicsUnit.Pixel)
        Finally
            If Not g Is Nothing Then g.Dispose()
        End Try
        Return dstBm
    End Function

    'Datenbereich einer Bitmap in ein ByteArray legen!
    Public Function BitmapDataToArray(ByVal bmSrc As Bitmap) As Byte()
        ' Passes the bitmap's own format, so no conversion bitmap is drawn.
        Return BitmapDataToArray(bmSrc, bmSrc.PixelFormat)
    End Function
    Public Function BitmapDataToArray(ByVal bmSrc As Bitmap, ByVal NeededDestinationPixelFormat As PixelFormat) As Byte()
        Dim out() As Byte = Nothing
        Dim dstBmp As Bitmap = Nothing
        If bmSrc Is Nothing Then Return out
        Dim bmData As BitmapData
        Dim lBufsize As Integer
        Dim Size As Size = bmSrc.Size
        ' LockBits below asks for the target format, and drawing onto a bitmap of that format
        ' first means the locked data is already in it.
        If NeededDestinationPixelFormat <> bmSrc.PixelFormat Then
            dstBmp = New Bitmap(Size.Width, Size.Height, NeededDestinationPixelFormat)
            Dim g As Graphics = Graphics.FromImage(dstBmp)
            Try
                g.DrawImage(bmSrc, 0, 0)
            Finally
                If Not g Is Nothing Then g.Dispose()
            End Try
            bmSrc = dstBmp
        End If
        bmData = bmSrc.LockBits(New Rectangle(0, 0, Size.Width, Size.Height), ImageLockMode.ReadOnly, NeededDestinationPixelFormat)
        'Berechnen der Stride, die jede Zeile im Puffer einnimmt muss ein Vielfaches von 4 sein!!
        lBufsize = Size.Height * bmData.Stride
        ' Height times stride includes any row padding: a 5-pixel-wide 24-bit bitmap has 16-byte
        ' rows, made of 15 pixel bytes and 1 padding byte.
        ReDim out(lBufsize)
        'Kopieren des Bildes an die Adresse des Arrays
        Marshal.Copy(bmData.Scan0, out, 0, lBufsize)
        bmSrc.UnlockBits(bmData)
        If Not dstBmp Is Nothing Then dstBmp = Nothing
        Return out
    End Function

    ''' <summary>
    ''' Computes the 4-byte-aligned row length used as a stride. A width of 5 at 3 bytes per pixel
    ''' gives 15, and 15 Mod 4 is 3, so the result is 15 + 4 - 3 = 16.
    ''' </summary>
    Public Function GetScanline(ByVal ImgSize As Size, ByVal PixelFormat As PixelFormat) As Integer
        Dim PixelBytes As Integer = BytesInPixelFormat(PixelFormat)
        Dim scanlinewidth As Integer
        ' Multiplication binds tighter than Mod, so this tests the whole row byte count.
        If ImgSize.Width * PixelBytes Mod 4 = 0 Then
            scanlinewidth = ImgSize.Width * PixelBytes
        Else
            scanlinewidth = ImgSize.Width * PixelBytes + 4 - ImgSize.Width * PixelBytes Mod 4
        End If
        Return scanlinewidth
    End Function

    'Keeps an array pinned while a bitmap points at its data
    Private Class PinnedArray
        Public Handle As GCHandle
        Protected Overrides Sub Finalize()
            Handle.Free()
        End Sub
    End Class
    ''' <summary>
    ''' The table keeps each PinnedArray only while its bitmap key is reachable, so the pin is not
    ''' released while the bitmap can still read the array.
    ''' </summary>
    Private ReadOnly PinnedArrays As New Global.System.Runtime.CompilerServices.ConditionalWeakTable(Of Bitmap, PinnedArray)

    'Byte Array in Bitmap Data wandeln
    Public Function ArrayToBitmapData(ByVal ArrSrc() As Byte, ByVal ImageSize As Size, ByVal SourceArrayPixelFormat As PixelFormat, ByVal Stride As Integer, ByVal MakeACopy As Boolean) As Bitmap
        If MakeACopy Then
            ' This path ignores Stride and uses the stride GDI+ chooses for the new bitmap, so the
            ' array must already be laid out that way.
            Return ArrayToBitmapData(ArrSrc, ImageSize, SourceArrayPixelFormat)
        Else
            Dim out As Bitmap = Nothing
            Dim Handle As GCHandle
            Dim Ptr As IntPtr
            Handle = GCHandle.Alloc(ArrSrc, GCHandleType.Pinned)
            Ptr = Handle.AddrOfPinnedObject()
            ' The bitmap reads the array in place, so later changes to the array show up in the
            ' bitmap. Neither size nor Stride is checked against the array length.
            out = New Bitmap(ImageSize.Width, ImageSize.Height, Stride, SourceArrayPixelFormat, Ptr)
            ' The array stays pinned while the bitmap lives; the pin is freed once it is collected.
            PinnedArrays.Add(out, New PinnedArray With {.Handle = Handle})
            Return out
        End If
    End Function
    Public Function ArrayToBitmapData(ByVal ArrSrc() As Byte, ByVal ImageSize As Size, ByVal SourceArrayPixelFormat As PixelFormat) As Bitmap
        Dim out As Bitmap = Nothing
        If ArrSrc Is Nothing Then Return out
        Dim bmData As BitmapData
        Dim Size As Size = ImageSize
        out = New Bitmap(Size.Width, Size.Height, SourceArrayPixelFormat)
        bmData = out.LockBits(New Rectangle(0, 0, Size.Width, Size.Height), ImageLockMode.WriteOnly, SourceArrayPixelFormat)
        Dim lBufsize As Integer = Size.Height * bmData.Stride
        ' An array shorter than height times stride is not copied at all, and no error is raised.
        If ArrSrc.Length >= lBufsize Then
            Marshal.Copy(ArrSrc, 0, bmData.Scan0, lBufsize)
        End If
        out.UnlockBits(bmData)
        Return out
    End Function

    'Anzahl Bytes eines Pixels ermitteln
    Public Function BytesInPixelFormat(ByVal PixelFormat As PixelFormat) As Integer
        ' Formats not listed, such as 16-bit or 1-bit ones, count as 3 bytes.
        Select Case PixelFormat
            Case Global.System.Drawing.Imaging.PixelFormat.Format8bppIndexed '1
                Return 1
            Case Global.System.Drawing.Imaging.PixelFormat.Format24bppRgb '3
                Return 3
            Case Global.System.Drawing.Imaging.PixelFormat.Format32bppArgb '4
                Return 4
            Case Global.System.Drawing.Imaging.PixelFormat.Format32bppRgb
                Return 4
            Case Else
                'ERROR UnKnownPixelFormat
                Return 3
        End Select
    End Function

    'Anzahl Bytes zum PixelFormat ermitteln
    Public Function PixelFormatInBytes(ByVal Bytes As Integer) As PixelFormat
        ' 4 maps to 32bppArgb, so 32bppRgb comes back as ARGB after a round trip through
        ' BytesInPixelFormat. Any other count gives 24bppRgb.
        Select Case Bytes
            Case 1
                Return PixelFormat.Format8bppIndexed
            Case 3
                Return PixelFormat.Format24bppRgb
            Case 4
                Return PixelFormat.Format32bppArgb
            Case Else
                'ERROR UnKnownPixelFormat
                Return PixelFormat.Format24bppRgb
        End Select
    End Function

    'Ändert das PixelFormat von einem Bitmap manipuliert den Quellbitmap!
    Public Sub BitmapToNewPixelFormat(ByRef bm As Bitmap, ByVal DstPixelFormat As PixelFormat)
        ' A matching format leaves the caller's reference untouched. Otherwise the ByRef parameter
        ' is replaced with a redrawn copy in the new format.
        If bm.PixelFormat = DstPixelFormat Then Exit Sub
        Dim bmNew As New Bitmap(bm.Width, bm.Height, DstPixelFormat)
        Dim g As Graphics = Graphics.FromImage(bmNew)
        Try
            g.InterpolationMode = Global.System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor
            g.DrawImage(bm, 0, 0)
        Finally
            If Not g Is Nothing Then g.Dispose()
        End Try
        bm = bmNew
    End Sub

    'Erzeugt aus einem Bitmap mit gegebenem Format, ein ByteArray
    Public Function BitmapToArray(ByVal Bm As Bitmap, ByVal ImageFormat As ImageFormat) As Byte()
        If Bm Is Nothing Then Return Nothing
        Dim ms As New MemoryStream
        ' Produces encoded file bytes in the given format, such as PNG or JPEG, not the raw pixel
        ' rows that BitmapDataToArray returns.
        Bm.Save(ms, ImageFormat)
        Return ms.ToArray
    End Function

    'Erzeugt aus einem ByteArray ein Bitmap
    Public Function ArrayToBitmap(ByVal B As Byte()) As Bitmap
        ' The stream is left open because the bitmap decodes from it for as long as the bitmap is
        ' used.
        Return CType(Bitmap.FromStream(New MemoryStream(B)), Bitmap)
    End Function

End Module
End Namespace
