'STAND-IN for the camera maker's SDK (BGAPI), which cannot be had here: a simulated camera with only the
'members that clsBaumer (002_InBaumer) calls. One system holds one colour camera. Once started, the camera
'renders a test scene (colour bars, a grey ramp and a moving white square) in the chosen image format and
'pixel format, brighter or darker by its exposure, gain and white balance, and hands each frame to the
'registered callback from a thread of its own. Every method returns 1 for success and 0 for failure.
Namespace BGAPI

    Public Enum BGAPIX_DeviceType
        bgapix_devicetype_undefined = 0
        bgapix_devicetype_color = &H22
    End Enum

    Public Structure BGAPI_FeatureState
        Public bIsEnabled As Boolean
    End Structure
    Public Structure BGAPIX_TypeINT
        Public current As Integer
    End Structure
    Public Structure BGAPIX_TypeBOOL
        Public current As Boolean
    End Structure
    'A list of choices; current is the index of the chosen one.
    Public Structure BGAPIX_TypeListINT
        Public current As Integer
        Public length As Integer
        Public array() As Integer
    End Structure
    Public Structure BGAPIX_TypeRangeINT
        Public current As Integer
        Public minimum As Integer
        Public maximum As Integer
    End Structure
    Public Structure BGAPIX_TypeRangeFLOAT
        Public current As Single
        Public minimum As Single
        Public maximum As Single
    End Structure
    'Image region in pixels; right and bottom are exclusive.
    Public Structure BGAPIX_TypeROI
        Public left, top, right, bottom As Integer
    End Structure
    Public Structure BGAPIX_CameraInfo
        Public [type] As BGAPIX_DeviceType
        Public modelName As String
        Public modelIdent As Integer
        Public firmwareVersion As String
        Public hardwareVersion As String
    End Structure
    Public Structure BGAPIX_CameraImageFormat
        Public iFormat As Integer
        Public sName As String
    End Structure

    'Called for each frame with the owner given at registration and the filled image.
    Public Delegate Function BGAPI_NOTIFY_CALLBACK(ByVal callBackOwner As Object, ByRef image As Image) As Integer

    Public Module EntryPoint
        Public Function getBGAPIVersion(ByRef version As String) As Integer
            version = "simulation 1.0"
            Return 1
        End Function
        Public Function countSystems(ByRef count As Integer) As Integer
            count = 1
            Return 1
        End Function
        Public Function createSystem(ByVal index As Integer, ByRef sys As System) As Integer
            If index <> 0 Then Return 0
            If sys Is Nothing Then sys = New System
            Return 1
        End Function
    End Module

    Public Class System
        Private IsOpen As Boolean

        Public Function open() As Integer
            IsOpen = True
            Return 1
        End Function
        Public Function release() As Integer
            IsOpen = False
            Return 1
        End Function
        'An open system sees its one camera.
        Public Function countCameras(ByRef count As Integer) As Integer
            count = If(IsOpen, 1, 0)
            Return If(IsOpen, 1, 0)
        End Function
        Public Function createCamera(ByVal index As Integer, ByRef cam As Camera) As Integer
            If Not IsOpen OrElse index <> 0 Then Return 0
            If cam Is Nothing Then cam = New Camera
            cam.Attach()
            Return 1
        End Function
        Public Function releaseCamera(ByVal cam As Camera) As Integer
            If cam Is Nothing Then Return 0
            cam.setStart(False)
            Return 1
        End Function
        'The simulation keeps no user ids.
        Public Function doDeleteCamUserIds() As Integer
            Return 1
        End Function
        Public Function createImage(ByRef img As Image, ByVal externalBuffer As Boolean) As Integer
            img = New Image
            Return 1
        End Function
    End Class

    Public Class Camera
        Public Const PixelFormatBgr24 As Integer = 35127316
        Public Const PixelFormatMono8 As Integer = 17301505
        Private Shared ReadOnly FormatNames() As String = {"Full resolution 1280x960", "Binning 2x2 640x480", "Binning 4x4 320x240"}
        Private Shared ReadOnly FormatSizes() As Size = {New Size(1280, 960), New Size(640, 480), New Size(320, 240)}
        Private Shared ReadOnly PixelFormats() As Integer = {PixelFormatBgr24, PixelFormatMono8}

        Private Attached As Boolean
        Private ImageFormat As Integer
        Private PixelFormat As Integer
        Private Gain As Single
        Private Exposure As Integer
        Private WhiteBalance() As Single
        Private Owner As Object
        Private Callback As BGAPI_NOTIFY_CALLBACK
        Private Armed As Image
        Private Grabber As Thread

        'The camera's power-on values: first format, BGR, gain 1, 20 ms, white balance 1.
        Friend Sub Attach()
            Attached = True
            ImageFormat = 0
            PixelFormat = PixelFormatBgr24
            Gain = 1
            Exposure = 20000
            WhiteBalance = New Single() {1, 1, 1}
        End Sub

        Public Function getDeviceInformation(ByRef info As BGAPIX_CameraInfo) As Integer
            If Not Attached Then Return 0
            info.type = BGAPIX_DeviceType.bgapix_devicetype_color
            info.modelName = "Simulated camera"
            info.modelIdent = 1
            info.firmwareVersion = "sim 1.0"
            info.hardwareVersion = "none"
            Return 1
        End Function
        Public Function open() As Integer
            Return If(Attached, 1, 0)
        End Function
        'Frames are handed over only through the callback.
        Public Function getDataAccess(ByRef state As BGAPI_FeatureState, ByRef modes As BGAPIX_TypeListINT, ByRef mode As BGAPIX_TypeINT, ByRef enabled As BGAPIX_TypeBOOL) As Integer
            state.bIsEnabled = True
            modes = New BGAPIX_TypeListINT With {.array = {0}, .length = 1}
            mode.current = 0
            enabled.current = True
            Return 1
        End Function
        Public Function registerNotifyCallback(ByVal callBackOwner As Object, ByVal notify As BGAPI_NOTIFY_CALLBACK) As Integer
            Owner = callBackOwner
            Callback = notify
            Return 1
        End Function
        'Hands the camera the buffer that its next frame is written to.
        Public Function setImage(ByVal img As Image) As Integer
            If img Is Nothing Then Return 0
            Armed = img
            Return 1
        End Function

        'Stopping does not wait for the frame under way: its callback may be waiting for the caller's thread.
        Public Function setStart(ByVal start As Boolean) As Integer
            SyncLock Me
                If start AndAlso Grabber Is Nothing Then
                    Grabber = New Thread(AddressOf Grab) With {.IsBackground = True, .Name = "BGAPI simulation"}
                    Grabber.Start()
                ElseIf Not start Then
                    Grabber = Nothing
                End If
            End SyncLock
            Return 1
        End Function
        Public Function getStart(ByRef state As BGAPI_FeatureState) As Integer
            state.bIsEnabled = Grabber IsNot Nothing
            Return 1
        End Function

        Public Function getImageFormat(ByRef state As BGAPI_FeatureState, ByRef formats As BGAPIX_TypeListINT) As Integer
            state.bIsEnabled = True
            formats = New BGAPIX_TypeListINT With {.array = {0, 1, 2}, .length = 3, .current = ImageFormat}
            Return 1
        End Function
        Public Function setImageFormat(ByVal format As Integer) As Integer
            If format < 0 OrElse format >= FormatSizes.Length Then Return 0
            ImageFormat = format
            Return 1
        End Function
        Public Function getImageFormatDescription(ByVal format As Integer, ByRef description As BGAPIX_CameraImageFormat) As Integer
            If format < 0 OrElse format >= FormatSizes.Length Then Return 0
            description.iFormat = format
            description.sName = FormatNames(format)
            Return 1
        End Function
        'Every image format offers the same pixel formats.
        Public Function getPixelFormat(ByVal format As Integer, ByRef state As BGAPI_FeatureState, ByRef formats As BGAPIX_TypeListINT) As Integer
            state.bIsEnabled = True
            formats = New BGAPIX_TypeListINT With {.array = CType(PixelFormats.Clone, Integer()), .length = PixelFormats.Length, .current = Array.IndexOf(PixelFormats, PixelFormat)}
            Return 1
        End Function
        Public Function setPixelFormat(ByVal format As Integer) As Integer
            If Array.IndexOf(PixelFormats, format) < 0 Then Return 0
            PixelFormat = format
            Return 1
        End Function

        'Values outside a range are set to its nearest end.
        Public Function getGain(ByRef state As BGAPI_FeatureState, ByRef value As BGAPIX_TypeRangeFLOAT) As Integer
            state.bIsEnabled = True
            value = New BGAPIX_TypeRangeFLOAT With {.minimum = 1, .maximum = 10, .current = Gain}
            Return 1
        End Function
        Public Function setGain(ByVal value As Single) As Integer
            Gain = Math.Max(1, Math.Min(10, value))
            Return 1
        End Function
        'Exposure in microseconds.
        Public Function getExposure(ByRef state As BGAPI_FeatureState, ByRef value As BGAPIX_TypeRangeINT) As Integer
            state.bIsEnabled = True
            value = New BGAPIX_TypeRangeINT With {.minimum = 20, .maximum = 5000000, .current = Exposure}
            Return 1
        End Function
        Public Function setExposure(ByVal value As Integer) As Integer
            Exposure = Math.Max(20, Math.Min(5000000, value))
            Return 1
        End Function
        Public Function getWhiteBalance(ByRef state As BGAPI_FeatureState, ByRef red As BGAPIX_TypeRangeFLOAT, ByRef green As BGAPIX_TypeRangeFLOAT, ByRef blue As BGAPIX_TypeRangeFLOAT, ByRef region As BGAPIX_TypeROI) As Integer
            state.bIsEnabled = True
            red = New BGAPIX_TypeRangeFLOAT With {.minimum = 1, .maximum = 10, .current = WhiteBalance(0)}
            green = New BGAPIX_TypeRangeFLOAT With {.minimum = 1, .maximum = 10, .current = WhiteBalance(1)}
            blue = New BGAPIX_TypeRangeFLOAT With {.minimum = 1, .maximum = 10, .current = WhiteBalance(2)}
            region = New BGAPIX_TypeROI With {.right = FormatSizes(ImageFormat).Width, .bottom = FormatSizes(ImageFormat).Height}
            Return 1
        End Function
        'Switched off, every channel has the factor 1.
        Public Function setWhiteBalance(ByVal enable As Boolean, ByVal red As Single, ByVal green As Single, ByVal blue As Single) As Integer
            If Not enable Then red = 1 : green = 1 : blue = 1
            WhiteBalance = New Single() {Math.Max(1, Math.Min(10, red)), Math.Max(1, Math.Min(10, green)), Math.Max(1, Math.Min(10, blue))}
            Return 1
        End Function

        'One frame per exposure, at most 25 a second. A frame with no buffer handed back is dropped.
        Private Sub Grab()
            Dim Frame As Integer
            Do While Grabber Is Thread.CurrentThread
                Thread.Sleep(Math.Max(40, Exposure \ 1000))
                Dim Img As Image = Interlocked.Exchange(Armed, Nothing)
                If Img Is Nothing Then Continue Do
                'Stopped meanwhile: the buffer is left for the thread of the next start.
                If Grabber IsNot Thread.CurrentThread Then Interlocked.CompareExchange(Armed, Img, Nothing) : Exit Do
                Frame += 1
                Render(Img, Frame)
                Try
                    If Callback IsNot Nothing Then Callback(Owner, Img)
                Catch ex As Exception
                    'An error in the caller's callback does not end the camera's thread.
                End Try
            Loop
        End Sub

        'The scene's rows: colour bars over a grey ramp, and a white square moving through the bars.
        Private Sub Render(ByVal Img As Image, ByVal Frame As Integer)
            Dim Sz As Size = FormatSizes(ImageFormat)
            Dim Bytes As Integer = If(PixelFormat = PixelFormatMono8, 1, 3)
            Dim RowBytes As Integer = Sz.Width * Bytes
            Dim Pixels(RowBytes * Sz.Height - 1) As Byte
            Dim Bars() As Color = {Color.White, Color.Yellow, Color.Cyan, Color.Lime, Color.Magenta, Color.Red, Color.Blue, Color.Black}
            Dim Side As Integer = Sz.Height \ 4
            Dim SquareX As Integer = (Frame * Sz.Width \ 80) Mod (Sz.Width - Side)
            Dim BarRow(RowBytes - 1) As Byte, SquareRow(RowBytes - 1) As Byte, RampRow(RowBytes - 1) As Byte
            For x As Integer = 0 To Sz.Width - 1
                Dim C As Color = Bars(x * Bars.Length \ Sz.Width)
                SetPixel(BarRow, x * Bytes, Bytes, C.R / 340.0F, C.G / 340.0F, C.B / 340.0F)
                SetPixel(RampRow, x * Bytes, Bytes, CSng(x / Sz.Width), CSng(x / Sz.Width), CSng(x / Sz.Width))
            Next
            Array.Copy(BarRow, SquareRow, RowBytes)
            For x As Integer = SquareX To SquareX + Side - 1
                SetPixel(SquareRow, x * Bytes, Bytes, 1, 1, 1)
            Next
            For y As Integer = 0 To Sz.Height - 1
                Dim Row() As Byte = If(y >= Side AndAlso y < 2 * Side, SquareRow, If(y < Sz.Height * 2 \ 3, BarRow, RampRow))
                Buffer.BlockCopy(Row, 0, Pixels, y * RowBytes, RowBytes)
            Next
            Img.Fill(Pixels, Sz, Bytes * 8, PixelFormat)
        End Sub
        'Scene values 0..1 times exposure (relative to 20 ms), gain and, in colour, the channel's white balance.
        Private Sub SetPixel(ByVal Row() As Byte, ByVal o As Integer, ByVal Bytes As Integer, ByVal R As Single, ByVal G As Single, ByVal B As Single)
            Dim Light As Single = Exposure / 20000.0F * Gain
            Dim Wb() As Single = WhiteBalance
            If Bytes = 1 Then
                Row(o) = Level((R + G + B) / 3 * Light)
            Else
                Row(o) = Level(B * Light * Wb(2))
                Row(o + 1) = Level(G * Light * Wb(1))
                Row(o + 2) = Level(R * Light * Wb(0))
            End If
        End Sub
        Private Shared Function Level(ByVal v As Single) As Byte
            Return CByte(Math.Max(0, Math.Min(255, v * 255)))
        End Function
    End Class

    'A frame buffer in unmanaged memory, filled by the camera.
    Public Class Image
        Private Buffer As IntPtr
        Private Length As Integer
        Private Size As Size
        Private Bpp As Integer
        Private PixelFormat As Integer

        Friend Sub Fill(ByVal Pixels() As Byte, ByVal ImageSize As Size, ByVal BitsPerPixel As Integer, ByVal Format As Integer)
            If Pixels.Length <> Length Then
                If Buffer <> IntPtr.Zero Then Marshal.FreeHGlobal(Buffer)
                Buffer = Marshal.AllocHGlobal(Pixels.Length)
                Length = Pixels.Length
            End If
            Marshal.Copy(Pixels, 0, Buffer, Length)
            Size = ImageSize
            Bpp = BitsPerPixel
            PixelFormat = Format
        End Sub
        Protected Overrides Sub Finalize()
            If Buffer <> IntPtr.Zero Then Marshal.FreeHGlobal(Buffer)
            MyBase.Finalize()
        End Sub

        'Until the camera has filled it, the image holds nothing to read.
        Public Function getPixelFormat(ByRef format As Integer) As Integer
            format = PixelFormat
            Return If(Length > 0, 1, 0)
        End Function
        Public Function getSize(ByRef width As Integer, ByRef height As Integer) As Integer
            width = Size.Width
            height = Size.Height
            Return If(Length > 0, 1, 0)
        End Function
        Public Function getBpp(ByRef bitsPerPixel As Integer) As Integer
            bitsPerPixel = Bpp
            Return If(Length > 0, 1, 0)
        End Function
        Public Function getImageLength(ByRef imageLength As Integer) As Integer
            imageLength = Length
            Return If(Length > 0, 1, 0)
        End Function
        Public Function [get](ByRef data As IntPtr) As Integer
            data = Buffer
            Return If(Length > 0, 1, 0)
        End Function
    End Class

End Namespace
