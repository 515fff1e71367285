Imports TB_Interface.clsInterfaces
Imports TB_Interface.Functions
Imports System.Runtime.InteropServices
Imports TB_Interface.TB.Imaging.modImaging


<ComVisible(False)> _
Partial Public Class clsBaumer
    Implements VideoInputInterface


#Region " Variablen, structunen, Enumerationen, Delegates "

    ''' <summary>
    ''' Holds one sampled pixel as three channel bytes; CalculateRgbLevels writes the fields
    ''' directly and uses each byte as an index into the 256-entry histograms.
    ''' </summary>
    Private Structure RGB
        Public R As Byte
        Public G As Byte
        Public B As Byte
        Public Sub New(ByVal NewColor As Color)
            Me.R = NewColor.R
            Me.G = NewColor.G
            Me.B = NewColor.B
        End Sub
    End Structure
    ''' <summary>
    ''' A single value with an optional range. While ValueMin and ValueMax are both -1 the range
    ''' counts as unknown and values pass through unchanged; otherwise every read and write is
    ''' clamped. Only New(True) sets that -1 marker. A default instance has the range 0 to 0, so any
    ''' value stored into it reads back as 0 until a range is assigned.
    ''' </summary>
    Private Structure MinMaxValueStructure
        Private m_Value As Single
        Public DefaultValue As Single
        Public ValueMin As Single
        Public ValueMax As Single

        Public Property Value() As Single
            Get
                ' Clamping again on read matters because ranges are filled in later: a value
                ' stored while the range was unknown is pulled into the camera's range as soon as
                ' ValueMin and ValueMax are set, without being rewritten.
                Return TrimedValue(Me.m_Value)
            End Get
            Set(ByVal value As Single)
                Me.m_Value = TrimedValue(value)
            End Set
        End Property

        ''' <summary>
        ''' Passing False leaves both limits at 0; SetDefaultSettings passes True so each range
        ''' reads as unknown until the camera reports it.
        ''' </summary>
        Public Sub New(ByVal Initialize As Boolean)
            If Initialize Then
                Me.ValueMin = -1
                Me.ValueMax = -1
            End If
        End Sub
        ''' <summary>
        ''' Example with the range 1 to 4: 6 becomes 4, 0.5 becomes 1, and 2.5 stays. The
        ''' pass-through needs both limits at -1, so a range with only one limit at -1 still clamps.
        ''' The min test runs before the max test, so if ValueMin exceeds ValueMax the result is
        ''' ValueMax.
        ''' </summary>
        Public Function TrimedValue(ByVal NewValue As Single) As Single
            If Me.ValueMin = -1 And Me.ValueMax = -1 Then Return NewValue
            If NewValue < Me.ValueMin Then NewValue = Me.ValueMin
            If NewValue > Me.ValueMax Then NewValue = Me.ValueMax
            Return NewValue
        End Function
    End Structure
    ''' <summary>
    ''' Histogram and extremes of the last sampled frame, written by CalculateRgbLevels and read by
    ''' CalculateImageBalance. Red, Green and Blue each have 256 entries indexed by channel level; a
    ''' sampled level holds -1 plus its hit count times the sampling step, so with every tenth pixel
    ''' sampled a single hit reads 9.
    ''' </summary>
    <ComVisible(False)> _
    Public Structure RgbLevelStructure
        Public Red() As Integer
        Public Green() As Integer
        Public Blue() As Integer
        Public LightestRed As Byte
        Public LightestGreen As Byte
        Public LightestBlue As Byte
        Public LightestGray As Byte
        Public DarkestRed As Byte
        Public DarkestGreen As Byte
        Public DarkestBlue As Byte
        Public DarkestGray As Byte
    End Structure
    ''' <summary>
    ''' All state for the one connected camera. It is a structure held in a field, so nested members
    ''' such as WhiteBalance.Red.Value are assigned in place through the Baumer field; copying a
    ''' member into a local variable and changing that copy would leave the field unchanged.
    ''' </summary>
    <ComVisible(False)> _
    Private Structure BaumerStructure
        Public CameraType As BGAPI.BGAPIX_DeviceType
        Public Camera As BGAPI.Camera
        Public CameraInfo As BGAPI.BGAPIX_CameraInfo
        Public System As BGAPI.System
        Public WhiteBalance As ColorTable
        Public Amplify As MinMaxValueStructure
        Public RgbLevels As RgbLevelStructure
        Public ColorPalette As Drawing.Imaging.ColorPalette
        Public BufferBaumerImage As BGAPI.Image
        Public ImageFormatList As BGAPI.BGAPIX_TypeListINT
    End Structure
    ''' <summary>
    ''' Exposure and per-channel white balance values with their camera ranges, plus flags.
    ''' NeedActiveExposureBalance forces one exposure pass after connecting even when the image
    ''' already looks balanced; the two IsAuto flags are results written at the end of
    ''' CalculateImageBalance.
    ''' </summary>
    <ComVisible(False)> _
    Private Structure ColorTable
        Public NeedActiveExposureBalance As Boolean
        Public NeedActiveWhiteBalance As Boolean
        Public IsAutoWhiteBalanceActive As Boolean
        Public IsAutoExposureActive As Boolean
        Public Exposure As MinMaxValueStructure
        Public Red As MinMaxValueStructure
        Public Green As MinMaxValueStructure
        Public Blue As MinMaxValueStructure
    End Structure

    ''' <summary>
    ''' Selects extra behaviour for the private ConnectToCamera; the calls in this class pass None.
    ''' </summary>
    Private Enum OptionEnum As Byte
        None = 0
        ShowFormat = 1
    End Enum

    ''' <summary>
    ''' Signature of SetWhiteBalanceAsync, so the three gains can be written to the camera on a pool
    ''' thread through BeginInvoke instead of inside the frame callback.
    ''' </summary>
    Private Delegate Sub WhiteBalanceDelegate(ByVal Red As Single, ByVal Green As Single, ByVal Blue As Single)


#End Region


    ''' <summary>
    ''' BGAPI calls in this class return an integer status that is compared against these two
    ''' values; 1 is treated as success.
    ''' </summary>
    Private Const ERR As Integer = 0
    Private Const NOERR As Integer = 1


#Region " DirectShow "

    'Probleme
    Private OldFpsTime As Date
    Private LocalFpsCounter As Integer
    Private LocalFpsCamCounter As Integer

    Private m_CamFps As Single
    Private m_Fps As Single
    ''' <summary>
    ''' Bytes per image row, written by CreateBitmapArray for each frame and passed along with
    ''' ImageArrayIsReady.
    ''' </summary>
    Private m_Stride As Integer
    Private m_Play As Boolean
    Private m_CurrentImage As Bitmap
    ''' <summary>
    ''' Single lock for the frame buffer and CurrentImage. CreateBitmapArray, MyFrameCallback,
    ''' ImageByteArray and CurrentImage all take it, so a buffer reference is never handed out or
    ''' swapped in the middle of a refill.
    ''' </summary>
    Private ImageSyncLockCurrentImage As Object = New Object
    Private m_ImageSize As Size
    Private m_DeviceName As String
    ''' <summary>
    ''' -1 means no input selected; DisconnectFromCamera restores it and the public ConnectToCamera
    ''' passes it through.
    ''' </summary>
    Private m_PinInputIndex As Integer = -1
    ''' <summary>
    ''' Raw pixel bytes of the latest frame. CreateBitmapArray reallocates it only when the frame
    ''' length changes and otherwise copies into the same array, and the demo overlay replaces it
    ''' with a new array.
    ''' </summary>
    Private m_ImageBufferArray() As Byte

    ''' <summary>
    ''' Clamped to 1..5000 by the FrameRateTime setter; RefreshPreviewRate pushes the stored value
    ''' through that setter again.
    ''' </summary>
    Private m_FrameRateTime As Integer
    Private OldGrabTime As Date
    ''' <summary>
    ''' Milliseconds spent in the last MyFrameCallback run, exposed through GrabTime.
    ''' </summary>
    Private m_GrabTime As Integer


    Private m_HasSphereDialog As Boolean

    ''' <summary>
    ''' The camera state described by BaumerStructure; DisconnectFromCamera sets its handles back to
    ''' Nothing.
    ''' </summary>
    Private Baumer As BaumerStructure
    Private fMessageBox As New TB_Interface.frmMessageBox
    ''' <summary>
    ''' Gray factor of the previous exposure pass. -999 marks the first pass after connecting:
    ''' CalcExposureTime then treats the image as balanced and skips outlier damping.
    ''' </summary>
    Private OldCurrentFactorGray As Single = 0

    ''' <summary>
    ''' Settings form whose buttons mirror the current values. ConnectToCamera attaches its change
    ''' events to ucButtonGetChange and ucButtonGetActiveChange, and the setters below write back
    ''' into the buttons.
    ''' </summary>
    Private fBaumerColors As New frmBaumerColors
    ''' <summary>
    ''' Per-channel automatic white balance switches; AutoWhiteBalance is True while any of the
    ''' three is True.
    ''' </summary>
    Private m_AutoWhiteBalanceRed As Boolean = True
    Private m_AutoWhiteBalanceGreen As Boolean = True
    Private m_AutoWhiteBalanceBlue As Boolean = True
    ''' <summary>
    ''' Recent gray factors, oldest first, used by CalculateImageBalance to smooth exposure
    ''' decisions and trimmed to m_ExposureHistoryDepth entries after each pass.
    ''' </summary>
    Private ExposureHistory As New List(Of Single)
    Private m_ExposureHistoryDepth As Integer = 6
    Private m_AutoExposure As Boolean = True
    ''' <summary>
    ''' Upper limit in milliseconds for automatically chosen exposure; CalcExposureTime and
    ''' CalculateRgbToMinOrMax clamp to 1..this value.
    ''' </summary>
    Private m_MaxAutoExposureTime As Single = 5000
    ''' <summary>
    ''' Gains last sent to the camera. SetWhiteBalance writes again only when a channel moves
    ''' further than the tolerance from these values, and the WhiteBalance setters update them after
    ''' a direct write.
    ''' </summary>
    Private m_OldColorRed As Single
    Private m_OldColorGreen As Single
    Private m_OldColorBlue As Single
    ''' <summary>
    ''' Cap on the gain CalcExposureTime computes; a value of -1 or less removes the cap.
    ''' </summary>
    Private m_GainMax As Single = 10
    ''' <summary>
    ''' Time of the last balance pass; MyFrameCallback starts a new pass only when more than 150 ms
    ''' have passed since this value.
    ''' </summary>
    Private OldColorCalcDate As Date
    Private FrameCallBackIsActive As Boolean


#Region "ASyncWhiteBalanceDelegate"
    ''' <summary>
    ''' Created once with the instance; BeginInvoke on it runs SetWhiteBalanceAsync on a pool thread
    ''' and then SetWhiteBalanceAsyncResult when the write is done.
    ''' </summary>
    Private ASyncWhiteBalanceDelegate As New WhiteBalanceDelegate(AddressOf SetWhiteBalanceAsync)
    ''' <summary>
    ''' True between starting an asynchronous white balance write and its completion.
    ''' MyFrameCallback skips balancing while it is set, and RefreshWhiteBalanceData clears it.
    ''' </summary>
    Private SetWhiteBalanceAsyncFlag As Boolean
    ''' <summary>
    ''' Kept so the Play setter can wait with EndInvoke for a write that is still running before it
    ''' starts or stops the camera.
    ''' </summary>
    Private IAsyncResultWhiteBalance As IAsyncResult
#End Region

    ''' <summary>
    ''' Counts calls of CreateBitmapArray; wraps from 32767 to 0.
    ''' </summary>
    Private ImageIdentifier As Integer
    ''' <summary>
    ''' Frame number passed with ImageArrayIsReady, counted in MyFrameCallback and wrapping from
    ''' 32767 to 0 like ImageIdentifier.
    ''' </summary>
    Private m_ImageIdentifier As Integer

    'Einstellungen
    Private m_FilterFrequency As Single = 50
    ''' <summary>
    ''' Written by CreateBitmapArray from the image's bit depth; MyFrameCallback picks the histogram
    ''' pixel format from it, 8 or 24.
    ''' </summary>
    Private m_BitsPerPixel As Integer


#End Region


#Region " VideoInputInterface Members"


#Region "Events"


    ''' <summary>
    ''' Raised by MyFrameCallback after a valid frame has been copied. Handlers read the pixels
    ''' through ImageByteArray; rows can be longer than width times bytes per pixel, see
    ''' CreateBitmapArray.
    ''' </summary>
    Public Event ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As System.Drawing.Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer) Implements VideoInputInterface.ImageArrayIsReady
    Public Event PlayStateHasChanged(ByVal Play As Boolean) Implements VideoInputInterface.PlayStateHasChanged
    Public Event SendCommand As GlobalInterface.SendCommandEventHandler Implements GlobalInterface.SendCommand

    ''' <summary>
    ''' Accepts either one string or a List(Of String) of entries shaped Key|Value; a single string
    ''' without a bar gets one appended, so it splits into a key and an empty value. Any other
    ''' argument type, or Nothing, throws inside the Try and is swallowed. The result is False on
    ''' every path.
    ''' </summary>
    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements VideoInputInterface.AdditionalModulFunction
        Dim ReturnValue As Boolean = False
        Dim L As List(Of String)

        Try
            If VariantData.GetType Is GetType(String) Then
                L = New List(Of String)
                Dim S As String = VariantData
                If S.Contains("|") = False Then S += "|"
                L.Add(S)
            Else
                L = VariantData
            End If

            For Each S As String In L
                If S IsNot Nothing Then
                    If S.Contains("|") Then
                        ' Only the first two pieces are taken: for "a|b|c" the key is "a" and the
                        ' value "b".
                        Dim Key As String = S.Split("|"c)(0)
                        Dim Value As String = S.Split("|"c)(1)

                    End If
                End If
            Next

        Catch ex As Exception

        End Try

        Return ReturnValue
    End Function
    Public ReadOnly Property HasInputDialog() As Boolean Implements VideoInputInterface.HasInputDialog
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property HasFormatDialog() As Boolean Implements VideoInputInterface.HasFormatDialog
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property ClassIcon48x48() As System.Drawing.Bitmap Implements VideoInputInterface.ClassIcon48x48
        Get
            Return My.Resources.Digital_Icon
        End Get
    End Property
    ''' <summary>
    ''' CreateBitmapArray overwrites the backing field for every frame, so a size set here lasts
    ''' only until the next frame arrives.
    ''' </summary>
    Public Property ImageSize() As System.Drawing.Size Implements VideoInputInterface.ImageSize
        Get
            Return Me.m_ImageSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            Me.m_ImageSize = value
        End Set
    End Property
    Public Property ImageNeeded As Boolean Implements VideoInputInterface.ImageNeeded
    ''' <summary>
    ''' Likewise overwritten by CreateBitmapArray for every frame from the image's bit depth.
    ''' </summary>
    Public Property BitsPerPixel() As Integer Implements VideoInputInterface.BitsPerPixel
        Get
            Return Me.m_BitsPerPixel
        End Get
        Set(ByVal value As Integer)
            Me.m_BitsPerPixel = value
        End Set
    End Property

#End Region

#Region " Properties "
    ''' <summary>
    ''' Read by MyFrameCallback and CalculateImageBalance on each frame; the auto-exposure button on
    ''' the settings form switches it.
    ''' </summary>
    Public Property AutoExposure() As Boolean
        Get
            Return Me.m_AutoExposure
        End Get
        Set(ByVal value As Boolean)
            Me.m_AutoExposure = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given; Do50HzFilter reads the backing field on the next exposure pass, and the
    ''' filter button also nudges exposure, see ucButtonGetChange.
    ''' </summary>
    Public Property FilterFrequency() As Single
        Get
            Return Me.m_FilterFrequency
        End Get
        Set(ByVal value As Single)
            Me.m_FilterFrequency = value
        End Set
    End Property
    ''' <summary>
    ''' Example: 20000 is stored as 10000, and 0 as 1.
    ''' </summary>
    Public Property MaxAutoExposureTime() As Single
        Get
            Return Me.m_MaxAutoExposureTime
        End Get
        Set(ByVal value As Single)
            Me.m_MaxAutoExposureTime = Me.myTrim(value, 1, 10000)
        End Set
    End Property
    ''' <summary>
    ''' Gain on a 0 to 10 scale where 10 means the camera's maximum. The getter turns NaN or
    ''' infinity into 1.
    ''' </summary>
    Public Property Amplify() As Single
        Get
            Dim Back As Single = Baumer.Amplify.Value
            If Single.IsNaN(Back) Then Back = 1
            If Single.IsInfinity(Back) Then Back = 1
            Return Back
        End Get
        Set(ByVal value As Single)
            ' Stored first, clamped only if the gain range is already known; while stopped the
            ' camera is not touched.
            Baumer.Amplify.Value = value

            If Me.Play Then
                Dim MyFakt As Single
                Dim ErrorCode As Integer

                ' -1 is the unknown-range marker from SetDefaultSettings; the range is read once
                ' from the camera, and the value is stored again so that it is clamped to that
                ' range.
                If Baumer.Amplify.ValueMin = -1 Then
                    'The system is not initialized
                    Dim Gain As New BGAPI.BGAPIX_TypeRangeFLOAT
                    ErrorCode = Baumer.Camera.getGain(Nothing, Gain)
                    Baumer.Amplify.ValueMin = Gain.minimum
                    Baumer.Amplify.ValueMax = Gain.maximum
                    Baumer.Amplify.Value = value
                End If

                ' Example: camera maximum 8 and value 5 send 4 to setGain. The scaling uses the
                ' argument, not the clamped stored value, and the form's gain button receives the
                ' stored value.
                MyFakt = Baumer.Amplify.ValueMax / 10 'Die max. Verstärkung der Kamera wird in 10 Teile zerlegt um zu ermitteln um wieviel verstärkt werden muss
                value *= MyFakt

                If Single.IsNaN(value) Then value = 1
                If Single.IsInfinity(value) Then value = 1
                ErrorCode = Baumer.Camera.setGain(value)

                Me.fBaumerColors.UcButtonGain.Value = Baumer.Amplify.Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposure in milliseconds; the camera works in microseconds, converted by MsToUSeconds and
    ''' uSecondsToMs. The getter turns NaN or infinity into 1.
    ''' </summary>
    Public Property ExposureTime() As Single
        Get
            Dim Back As Single = Baumer.WhiteBalance.Exposure.Value
            If Single.IsNaN(Back) Then Back = 1
            If Single.IsInfinity(Back) Then Back = 1
            Return Back
        End Get
        Set(ByVal value As Single)
            ' When not playing, the setter does nothing, not even storing the value, so exposure
            ' can only be changed on a running camera.
            If Me.Play Then
                ' On the first set after connecting, the camera's exposure range and current value
                ' are read and converted: for example, a range of 100 to 1000000 microseconds
                ' becomes 0.1 to 1000 ms.
                If Baumer.WhiteBalance.Exposure.ValueMin = -1 Then
                    Dim Exposure As New BGAPI.BGAPIX_TypeRangeINT
                    Dim ErrorCode As Integer = Baumer.Camera.getExposure(Nothing, Exposure)
                    Baumer.WhiteBalance.Exposure.ValueMin = uSecondsToMs(Exposure.minimum)
                    Baumer.WhiteBalance.Exposure.ValueMax = uSecondsToMs(Exposure.maximum)
                    Baumer.WhiteBalance.Exposure.Value = uSecondsToMs(Exposure.current)
                End If

                ' The stored value is clamped to the range, then converted: 25.5 ms becomes 25500
                ' microseconds.
                Baumer.WhiteBalance.Exposure.Value = value
                Dim NewExposure As Integer = Me.MsToUSeconds(Baumer.WhiteBalance.Exposure.Value)
                If Single.IsNaN(NewExposure) Then NewExposure = 100000
                If Single.IsInfinity(NewExposure) Then NewExposure = 100000

                Baumer.Camera.setExposure(NewExposure)
                Me.fBaumerColors.UcButtonExposure.Value = Baumer.WhiteBalance.Exposure.Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Red gain on a 0 to 10 scale relative to the camera maximum. Reading a value of 0 or less
    ''' triggers RefreshWhiteBalanceData, which only queries the camera while playing.
    ''' </summary>
    Public Property WhiteBalanceRed() As Double
        Get
            If Baumer.WhiteBalance.Red.Value <= 0 Then Me.RefreshWhiteBalanceData()
            Return Baumer.WhiteBalance.Red.Value
        End Get
        Set(ByVal value As Double)
            ' Example: camera maximum 4 and value 2.5 store 1.0. The value is stored even while
            ' stopped, but the camera and the form are only updated while playing.
            Dim MyFakt As Single = Baumer.WhiteBalance.Red.ValueMax / 10 'Die max. Verstärkung der Kamera wird in 10 Teile zerlegt um zu ermitteln um wieviel verstärkt werden muss
            Baumer.WhiteBalance.Red.Value = CSng(value * MyFakt)

            'Das Auslesen des WeissAbgleichs dauert groß, dadurch bleibt das Bild stehen.
            'Darum werden die Daten einmal abgerufen und dann gespeichert
            If Me.Play Then
                ' All three channels go out together and synchronously, and m_OldColorRed is
                ' updated so the next SetWhiteBalance measures its tolerance from this value.
                Baumer.Camera.setWhiteBalance(True, Baumer.WhiteBalance.Red.Value, Baumer.WhiteBalance.Green.Value, Baumer.WhiteBalance.Blue.Value)
                Me.m_OldColorRed = Baumer.WhiteBalance.Red.Value
                Me.fBaumerColors.UcButtonRed.Value = Baumer.WhiteBalance.Red.Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scale and flow as WhiteBalanceRed, for the green channel.
    ''' </summary>
    Public Property WhiteBalanceGreen() As Double
        Get
            If Baumer.WhiteBalance.Green.Value <= 0 Then Me.RefreshWhiteBalanceData()
            Return Baumer.WhiteBalance.Green.Value
        End Get
        Set(ByVal value As Double)
            Dim MyFakt As Single = Baumer.WhiteBalance.Green.ValueMax / 10 'Die max. Verstärkung der Kamera wird in 10 Teile zerlegt um zu ermitteln um wieviel verstärkt werden muss
            Baumer.WhiteBalance.Green.Value = CSng(value * MyFakt)

            'Das Auslesen des WeissAbgleichs dauert groß, dadurch bleibt das Bild stehen.
            'Darum werden die Daten einmal abgerufen und dann gespeichert
            If Me.Play Then
                Baumer.Camera.setWhiteBalance(True, Baumer.WhiteBalance.Red.Value, Baumer.WhiteBalance.Green.Value, Baumer.WhiteBalance.Blue.Value)
                Me.m_OldColorGreen = Baumer.WhiteBalance.Green.Value
                Me.fBaumerColors.UcButtonGreen.Value = Baumer.WhiteBalance.Green.Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scale and flow as WhiteBalanceRed, for the blue channel.
    ''' </summary>
    Public Property WhiteBalanceBlue() As Double
        Get
            If Baumer.WhiteBalance.Blue.Value <= 0 Then Me.RefreshWhiteBalanceData()
            Return Baumer.WhiteBalance.Blue.Value
        End Get
        Set(ByVal value As Double)
            Dim MyFakt As Single = Baumer.WhiteBalance.Blue.ValueMax / 10 'Die max. Verstärkung der Kamera wird in 10 Teile zerlegt um zu ermitteln um wieviel verstärkt werden muss
            Baumer.WhiteBalance.Blue.Value = CSng(value * MyFakt)

            'Das Auslesen des WeissAbgleichs dauert groß, dadurch bleibt das Bild stehen.
            'Darum werden die Daten einmal abgerufen und dann gespeichert
            If Me.Play Then
                Baumer.Camera.setWhiteBalance(True, Baumer.WhiteBalance.Red.Value, Baumer.WhiteBalance.Green.Value, Baumer.WhiteBalance.Blue.Value)
                Me.m_OldColorBlue = Baumer.WhiteBalance.Blue.Value
                Me.fBaumerColors.UcButtonBlue.Value = Baumer.WhiteBalance.Blue.Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' True while any channel is automatic; setting it switches all three through their own
    ''' setters.
    ''' </summary>
    Public Property AutoWhiteBalance() As Boolean
        Get
            If Me.m_AutoWhiteBalanceRed = False And Me.m_AutoWhiteBalanceGreen = False And Me.m_AutoWhiteBalanceBlue = False Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Me.AutoWhiteBalanceRed = value
            Me.AutoWhiteBalanceGreen = value
            Me.AutoWhiteBalanceBlue = value
        End Set
    End Property
    ''' <summary>
    ''' The check reads AutoWhiteBalance before the new value is assigned, so NeedActiveWhiteBalance
    ''' is cleared only when all three channels were already off.
    ''' </summary>
    Public Property AutoWhiteBalanceRed() As Boolean
        Get
            Return Me.m_AutoWhiteBalanceRed
        End Get
        Set(ByVal value As Boolean)
            If Me.AutoWhiteBalance = False Then Baumer.WhiteBalance.NeedActiveWhiteBalance = False
            Me.m_AutoWhiteBalanceRed = value
        End Set
    End Property
    ''' <summary>
    ''' Same order of check and assignment as AutoWhiteBalanceRed.
    ''' </summary>
    Public Property AutoWhiteBalanceGreen() As Boolean
        Get
            Return Me.m_AutoWhiteBalanceGreen
        End Get
        Set(ByVal value As Boolean)
            If Me.AutoWhiteBalance = False Then Baumer.WhiteBalance.NeedActiveWhiteBalance = False
            Me.m_AutoWhiteBalanceGreen = value
        End Set
    End Property
    ''' <summary>
    ''' Same order of check and assignment as AutoWhiteBalanceRed.
    ''' </summary>
    Public Property AutoWhiteBalanceBlue() As Boolean
        Get
            Return Me.m_AutoWhiteBalanceBlue
        End Get
        Set(ByVal value As Boolean)
            If Me.AutoWhiteBalance = False Then Baumer.WhiteBalance.NeedActiveWhiteBalance = False
            Me.m_AutoWhiteBalanceBlue = value
        End Set
    End Property

#End Region

#Region " VideoInput Anbindung "
    ''' <summary>
    ''' The setter clamps to 1..5000, so 0 becomes 1 and 9000 becomes 5000.
    ''' </summary>
    Public Property FrameRateTime() As Integer Implements VideoInputInterface.FrameRateTime
        Get
            Return Math.Abs(Me.m_FrameRateTime)
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then value = 1
            If value > 5000 Then value = 5000
            Me.m_FrameRateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live buffer, not a copy. The lock only covers handing out the reference, and the
    ''' next frame copies into the same array when its length is unchanged, so a reader that needs
    ''' stable pixels has to copy them.
    ''' </summary>
    Public Property ImageByteArray() As Byte() Implements VideoInputInterface.ImageByteArray
        Get
            SyncLock ImageSyncLockCurrentImage
                Return Me.m_ImageBufferArray
            End SyncLock
        End Get
        Set(ByVal value As Byte())
            ' A buffer set here is reused by the next frame only if its length matches that frame;
            ' otherwise CreateBitmapArray replaces it.
            SyncLock ImageSyncLockCurrentImage
                Me.m_ImageBufferArray = value
            End SyncLock
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a placeholder bitmap with the text centred on a dark red background. Example: at 320
    ''' pixels wide, text 100 pixels wide starts at x = 110.
    ''' </summary>
    Public Function GetEmptyImage(ByVal ImageSize As System.Drawing.Size, ByVal Text As String) As System.Drawing.Bitmap

        GetEmptyImage = New Bitmap(ImageSize.Width, ImageSize.Height)
        Dim F As New System.Drawing.Font("Arial", 16, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim X, Y As Integer

        Using MyGraph As Graphics = Graphics.FromImage(GetEmptyImage)
            MyGraph.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            MyGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            MyGraph.Clear(Color.FromArgb(160, 15, 10))

            'Draw Text
            X = CInt(MyGraph.MeasureString(Text, F).Width)
            Y = CInt(MyGraph.MeasureString(Text, F).Height)

            X = CInt((ImageSize.Width - X) / 2)
            Y = CInt((ImageSize.Height - Y) / 2)

            MyGraph.DrawString(Text, F, New SolidBrush(Color.White), X, Y)
        End Using

    End Function

    ''' <summary>
    ''' Get or set the current Postivie image
    ''' </summary>
    Public Property CurrentImage() As Bitmap
        Get
            ' The placeholder is created lazily, and the getter returns a clone, so the caller
            ' owns it and may dispose it without affecting the stored image.
            Dim LocalImage As System.Drawing.Bitmap = Nothing
            SyncLock ImageSyncLockCurrentImage
                If Me.m_CurrentImage Is Nothing Then
                    Me.m_CurrentImage = GetEmptyImage(New Size(320, 240), "NO IMAGE")
                End If
                LocalImage = CType(Me.m_CurrentImage.Clone, System.Drawing.Bitmap)

                Return LocalImage
            End SyncLock
        End Get
        Set(ByVal value As Bitmap)
            SyncLock ImageSyncLockCurrentImage

                ' The setter also stores a clone, so the caller keeps ownership of the bitmap it
                ' passed; passing Nothing throws here.
                Me.m_CurrentImage = CType(value.Clone, System.Drawing.Bitmap)
            End SyncLock
        End Set
    End Property


    ''' <summary>
    ''' Gibt alle Kameras zurück und füllt die Liste mit den Kameranamen
    ''' </summary>
    Public Sub GetCameras(ByRef L As System.Collections.Generic.List(Of String)) Implements VideoInputInterface.GetCameras
        ' Lists the model names of the cameras on system 0. The two flags record whether a system
        ' or camera handle already existed, so that only handles created here are released, and
        ' the Baumer fields are set back to Nothing at the end when they were created here.
        Dim G As String = ""
        Dim i01 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Ret As Integer = 1
        Dim SystemAllreadyCreated As Boolean = False
        Dim CameraAllreadyCreated As Boolean = False
        Dim BgapiVersion As String = ""

        ' L is ByRef, so a Nothing argument is replaced and the caller receives the new list.
        If L Is Nothing Then L = New List(Of String)
        If Baumer.System IsNot Nothing Then
            SystemAllreadyCreated = True
        End If
        If Baumer.Camera IsNot Nothing Then
            CameraAllreadyCreated = True
        End If
        Try
            Ret = BGAPI.EntryPoint.getBGAPIVersion(BgapiVersion)
            ' A failed version query only shows a message; enumeration is still attempted.
            If Ret = ERR Then
                Me.fMessageBox.ShowMessage("Baumer driver no installed or bad version" & vbCrLf & BgapiVersion, 30)
            End If

            Ret = BGAPI.EntryPoint.countSystems(i01)

            If Ret = NOERR AndAlso Baumer.System Is Nothing Then Baumer.System = New BGAPI.System
            ' An existing system is reused without creating a new one; otherwise system 0 is
            ' created only if countSystems succeeded.
            If SystemAllreadyCreated Or (Ret = NOERR AndAlso BGAPI.EntryPoint.createSystem(0, Baumer.System) = NOERR) Then
                If Me.IsConnected = False And Ret = NOERR Then Ret = Baumer.System.open()

                Ret = Baumer.System.countCameras(j)
                If CameraAllreadyCreated = False Then Baumer.Camera = New BGAPI.Camera
                For i = 0 To j - 1
                    Ret = Baumer.System.createCamera(i, Baumer.Camera)
                    Ret = Baumer.Camera.getDeviceInformation(Baumer.CameraInfo)
                    L.Add(Baumer.CameraInfo.modelName.ToString)
                    If CameraAllreadyCreated = False Then Baumer.System.releaseCamera(Baumer.Camera)
                    ' A system created here is released after the last camera, or, when there are
                    ' no cameras, right after counting.
                    If SystemAllreadyCreated = False And i = j - 1 Then Baumer.System.release()
                Next
                If j <= 0 Then Baumer.System.release()
            End If 'Camera nicht erzeugt werden konnte

            If CameraAllreadyCreated = False AndAlso Baumer.Camera IsNot Nothing Then Baumer.Camera = Nothing
            If SystemAllreadyCreated = False AndAlso Baumer.System IsNot Nothing Then Baumer.System = Nothing
        Catch ex As Exception
            ' An error ends the enumeration; the names collected so far stay in the list.
            Debug.WriteLine("Error in clsBaumer:GetCameras: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tears down in order: stop streaming, stop the camera, drop the image buffer, release the
    ''' camera through the system, then release the system itself. Each step checks for Nothing, so
    ''' calling it without a connection only resets the fields. The result is NOERR on every path.
    ''' </summary>
    Public Function DisconnectFromCamera() As Integer Implements VideoInputInterface.DisconnectFromCamera
        Dim I As Integer

        'Das Bild anhalten
        Me.Play = False

        'Die Kamera löschen
        If Baumer.Camera IsNot Nothing Then
            I = Baumer.Camera.setStart(False)
        End If

        If Baumer.BufferBaumerImage IsNot Nothing Then
            Baumer.BufferBaumerImage = Nothing
        End If

        'Das Systen release und löschen 
        If Baumer.System IsNot Nothing Then
            If Baumer.Camera IsNot Nothing Then
                I = Baumer.System.releaseCamera(Baumer.Camera)
                Baumer.Camera = Nothing
            End If
            I = Baumer.System.release()
            Baumer.System = Nothing
        End If

        'All einstellungen löschen 
        Baumer.CameraInfo.modelIdent = 0

        'Kamera Wieder als deaktiviert installieren.
        I = NOERR

        'Farben eingabemaske wieder zurücksetzen
        fBaumerColors.Visible = False

        'alle Informationen löschen 
        Me.m_DeviceName = Nothing
        Me.m_PinInputIndex = -1
        Me.m_HasSphereDialog = False

        Return I
    End Function
    ''' <summary>
    ''' Depends only on the camera handle: ConnectToCamera sets it before searching,
    ''' DisconnectFromCamera clears it, and a GetCameras call that created it clears it again.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean Implements VideoInputInterface.IsConnected
        Get
            If Baumer.Camera Is Nothing Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Acts only on a change of state. A pending asynchronous white balance write is waited for
    ''' first, unless ExitAktiv is set. On start, m_Play is set before RefreshWhiteBalanceData,
    ''' because that method reads the camera only while Play is True. On stop, it is cleared before
    ''' setStart(False), so CalculateImageBalance and CalculateRgbLevels already exit for frames
    ''' still arriving. Without a camera, m_Play stays as it was, but PlayStateHasChanged is still
    ''' raised.
    ''' </summary>
    Public Property Play() As Boolean Implements VideoInputInterface.Play
        Get
            Return Me.m_Play
        End Get
        Set(ByVal value As Boolean)
            If Me.m_Play <> value Then
                If (Not Me.IAsyncResultWhiteBalance Is Nothing) AndAlso Me.IAsyncResultWhiteBalance.IsCompleted = False And Me.ExitAktiv = False Then 'Versuchen den asynchronen Schreibbefehl abzuschließen
                    Me.ASyncWhiteBalanceDelegate.EndInvoke(Me.IAsyncResultWhiteBalance)
                End If

                Dim ErrorCode As Integer
                If value AndAlso Baumer.Camera IsNot Nothing Then
                    Try
                        ErrorCode = Baumer.Camera.setStart(True)
                        Me.m_Play = True
                    Catch ex As Exception
                        ' A start failure is shown to the user and leaves m_Play False; the white
                        ' balance refresh below then does nothing.
                        MsgBox("Error in clsBaumer:Play: " & ex.Message)
                        Me.m_Play = False
                    End Try

                    Me.RefreshWhiteBalanceData()

                ElseIf Not value AndAlso Baumer.Camera IsNot Nothing Then
                    Me.m_Play = False
                    ErrorCode = Baumer.Camera.setStart(False)
                End If

                Call Me.RefreshPreviewRate()
                RaiseEvent PlayStateHasChanged(Me.m_Play)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the last input index and no options.
    ''' </summary>
    Public Function ConnectToCamera(ByVal CameraName As String) As String Implements VideoInputInterface.ConnectToCamera
        Return Me.ConnectToCamera(CameraName, Me.m_PinInputIndex, OptionEnum.None)
    End Function
    ''' <summary>
    ''' DeviceName is not consulted; the single entry describes whatever CameraInfo holds from the
    ''' last device query.
    ''' </summary>
    Public Function GetPinName(ByVal DeviceName As String) As List(Of String)
        Dim L As List(Of String) = New List(Of String)
        Dim P As String = "Camera"

        P = ("FW: " & Baumer.CameraInfo.firmwareVersion & ", HW: " & Baumer.CameraInfo.hardwareVersion)
        L.Add(P)
        Return L
    End Function
    ''' <summary>
    ''' Pushes the stored value through the FrameRateTime setter so that it is clamped again.
    ''' </summary>
    Private Sub RefreshPreviewRate()
        Me.FrameRateTime = Me.m_FrameRateTime

    End Sub

    ''' <summary>
    ''' Returns "OK" or a text starting with "#". An empty name picks the first camera found by
    ''' GetCameras, with a "[BD] " prefix removed. With no cameras, an empty string stays empty and
    ''' ends in the not-found reply, while Nothing gives the no-device reply. The loop stops on the
    ''' first camera whose modelName compares equal with =, and cameras that do not match are
    ''' released while searching.
    ''' </summary>
    Private Function ConnectToCamera(ByVal CameraName As String, ByVal PinInputIndex As Integer, ByVal Opt As OptionEnum) As String
        Dim BgapiVersion As String = ""
        Dim i01 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim CameraFound As Boolean
        Dim Ret As Integer

        If CameraName Is Nothing OrElse CameraName.Length = 0 Then
            'Eine Kamera suchen
            Dim Devices As New List(Of String)
            'Die Kameras abfragen
            Me.GetCameras(Devices)
            If Devices.Count > 0 Then CameraName = Devices(0).Replace("[BD] ", "")

            If CameraName Is Nothing Then
                Return "#Error - No Device found"
            End If
        End If


        Try
            ' Streaming is stopped before the handles are replaced.
            Me.Play = False
            '-------------------------------------
            Ret = BGAPI.EntryPoint.getBGAPIVersion(BgapiVersion)
            If Ret = ERR Then
                Me.fMessageBox.ShowMessage("Baumer driver no installed or bad version" & vbCrLf & BgapiVersion, 30)
            End If

            Ret = BGAPI.EntryPoint.countSystems(i01)

            If Ret = NOERR AndAlso Baumer.System Is Nothing Then Baumer.System = New BGAPI.System

            ' CameraFound is reset for each camera, so it is True only when the loop left through
            ' Exit For, with Baumer.Camera still holding the match.
            If Ret = NOERR AndAlso BGAPI.EntryPoint.createSystem(0, Baumer.System) = NOERR Then

                If Me.IsConnected = False Then Ret = Baumer.System.open()
                Ret = Baumer.System.countCameras(j)
                Baumer.Camera = New BGAPI.Camera

                For i = 0 To j - 1
                    Ret = Baumer.System.createCamera(i, Baumer.Camera)
                    Ret = Baumer.Camera.getDeviceInformation(Baumer.CameraInfo)

                    CameraFound = False
                    If Baumer.CameraInfo.modelName.ToString = CameraName Then
                        CameraFound = True
                        Exit For
                    End If
                    Ret = Baumer.System.releaseCamera(Baumer.Camera)
                Next
            End If

            If CameraFound = False Then
                ' DisconnectFromCamera releases whatever the search left open before the error
                ' text is returned.
                Me.DisconnectFromCamera()
                Return "#Camera '" & CameraName & "' not found"
            End If

            Call Baumer.System.doDeleteCamUserIds()

            '-------------------------------------

        Catch ex As Exception
            'Error while connecting to camera
            Ret = ERR
            Me.DisconnectFromCamera()
            Return "#Error while connecting to camera: " & ex.Message
        End Try


        'Kamera Eigenschaften abrufen 
        Ret = Baumer.Camera.getDeviceInformation(Baumer.CameraInfo)
        Baumer.CameraType = Baumer.CameraInfo.type '[0x0002] = Graustufen   und    [0x0022] Farbe(BayerPixel)

        ' [0x001A] = USB3 VISION
        If Baumer.CameraType <> BGAPI.BGAPIX_DeviceType.bgapix_devicetype_undefined Then
            ' The camera is opened only when its device type is defined; for an undefined type the
            ' method still returns "OK" without opening the camera or registering the callback.
            Ret = Baumer.Camera.open()
            '*************************************
            Dim DefaultFeatureState As New BGAPI.BGAPI_FeatureState
            Dim DefaultFeatureList As New BGAPI.BGAPIX_TypeListINT
            Dim DefaultFeature As New BGAPI.BGAPIX_TypeINT
            Dim DefaultBoolean As New BGAPI.BGAPIX_TypeBOOL

            Ret = Baumer.Camera.getDataAccess(DefaultFeatureState, DefaultFeatureList, DefaultFeature, DefaultBoolean)

            '*************************************
            Ret = Baumer.Camera.registerNotifyCallback(Baumer.BufferBaumerImage, AddressOf Me.MyFrameCallback)

            ' From here on, frames are delivered to MyFrameCallback. On success the defaults are
            ' reset, an image object is created if none exists and handed to the camera with
            ' setImage, which MyFrameCallback repeats after each frame, and the form buttons are
            ' wired to handlers that dispatch on the control name.
            If Ret = NOERR Then
                Me.SetDefaultSettings()
                If Baumer.BufferBaumerImage Is Nothing Then Ret = Baumer.System.createImage(Baumer.BufferBaumerImage, False)
                Ret = Baumer.Camera.setImage(Baumer.BufferBaumerImage)

                'Dem Farbkontollfeld mitteilen welche Kamera genutzt wird
                AddHandler Me.fBaumerColors.UcButtonRed.ValueChanged, AddressOf ucButtonGetChange
                AddHandler Me.fBaumerColors.UcButtonGreen.ValueChanged, AddressOf ucButtonGetChange
                AddHandler Me.fBaumerColors.UcButtonBlue.ValueChanged, AddressOf ucButtonGetChange
                AddHandler Me.fBaumerColors.UcButtonExposure.ValueChanged, AddressOf ucButtonGetChange
                AddHandler Me.fBaumerColors.UcButtonGain.ValueChanged, AddressOf ucButtonGetChange
                AddHandler Me.fBaumerColors.UcButtonFilter.ValueChanged, AddressOf ucButtonGetChange

                AddHandler Me.fBaumerColors.UcButtonAutoExposure.ActiveChanged, AddressOf ucButtonGetActiveChange
                AddHandler Me.fBaumerColors.UcButtonAutoRgb.ActiveChanged, AddressOf ucButtonGetActiveChange
            End If
        End If

        Return "OK"
    End Function


    ''' <summary>
    ''' Maps the two toggle buttons, by lower-cased control name, to AutoExposure and
    ''' AutoWhiteBalance; other names are ignored, as is FromExternal.
    ''' </summary>
    Private Sub ucButtonGetActiveChange(ByVal sender As Object, ByVal NewValue As Boolean, ByVal FromExternal As Boolean)
        Dim MyButton As ucButton = CType(sender, ucButton)
        Dim MyName As String = MyButton.Name.ToLower
        Select Case MyName
            Case "ucbuttonautoexposure"
                Me.AutoExposure = NewValue
            Case "ucbuttonautorgb"
                Me.AutoWhiteBalance = NewValue
        End Select
    End Sub
    ''' <summary>
    ''' Routes slider changes, by lower-cased control name, into the matching property setter, which
    ''' scales and sends the value; unknown names are ignored.
    ''' </summary>
    Private Sub ucButtonGetChange(ByVal sender As Object, ByVal NewValue As Single, ByVal FromExternal As Boolean)
        Dim MyButton As ucButton = CType(sender, ucButton)
        Dim MyName As String = MyButton.Name.ToLower

        Select Case MyName
            Case "ucbuttonred"
                Me.WhiteBalanceRed = NewValue
            Case "ucbuttongreen"
                Me.WhiteBalanceGreen = NewValue
            Case "ucbuttonblue"
                Me.WhiteBalanceBlue = NewValue
            Case "ucbuttonexposure"
                Me.ExposureTime = NewValue
            Case "ucbuttongain"
                Me.Amplify = NewValue
            Case "ucbuttonfilter"
                Me.FilterFrequency = NewValue

                ' With auto exposure on, a filter change also moves the exposure: it is halved
                ' above 50 ms and doubled otherwise, so 80 becomes 40 and 30 becomes 60. The
                ' ExposureTime setter ignores this while stopped.
                If Me.AutoExposure = True Then

                    If Me.ExposureTime > 50 Then
                        Me.ExposureTime = Me.ExposureTime / 2
                    Else
                        Me.ExposureTime = Me.ExposureTime * 2
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Called at each connect: the value ranges count as unknown until they are read from this camera,
    ''' the next exposure pass is the first one, and the camera gets its image format.
    ''' </summary>
    Private Sub SetDefaultSettings()
        Baumer.Amplify = New MinMaxValueStructure(True)
        Baumer.WhiteBalance.Exposure = New MinMaxValueStructure(True)
        Baumer.WhiteBalance.Red = New MinMaxValueStructure(True)
        Baumer.WhiteBalance.Green = New MinMaxValueStructure(True)
        Baumer.WhiteBalance.Blue = New MinMaxValueStructure(True)
        Baumer.WhiteBalance.NeedActiveExposureBalance = True
        Me.OldCurrentFactorGray = -999
        Me.ExposureHistory.Clear()
        Me.SetImageFormat()
    End Sub

    'Setzt die Bildeinstellungen
    Private Sub SetImageFormat()
        ' Reads the camera's pixel and image format lists and selects entry 0 and entry 1 by
        ' position, so which formats are chosen depends on the order the camera reports them in.
        ' Any exception, such as a list with fewer than two entries, is shown as a message.
        Dim ErrorCode As Integer
        Dim ImageFormatList As BGAPI.BGAPIX_TypeListINT
        Dim PixelFormatList As BGAPI.BGAPIX_TypeListINT

        Try
            PixelFormatList = New BGAPI.BGAPIX_TypeListINT
            ImageFormatList = New BGAPI.BGAPIX_TypeListINT
            ErrorCode = Baumer.Camera.getImageFormat(Nothing, ImageFormatList)
            ErrorCode = Baumer.Camera.getPixelFormat(0, Nothing, PixelFormatList)
            'bgapix_imageformat_rgb_bayer_8, 1
            PixelFormatList.current = 0      '36200226 = 8Bit Graustufen,     '35127316 = BayerBitmus
            ImageFormatList.current = 1
            ErrorCode = Baumer.Camera.setPixelFormat(PixelFormatList.array(PixelFormatList.current))
            ErrorCode = Baumer.Camera.setImageFormat(ImageFormatList.array(ImageFormatList.current))

        Catch ex As Exception
            Me.fMessageBox.ShowMessage("Error while settings the imageformat", 10)
        End Try


    End Sub
    Public ReadOnly Property HasSphereDialog() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Function ShowShereProperties() As Boolean
        Return False
    End Function

    'Eigene Kameraeinstellungen vornehmen
    Public Function ShowFormatDialogOld() As Boolean
        ' Asks for a position in the camera's image format list through an input box, sets that
        ' entry, then restores the start state read before. Non-numeric input becomes 0 through
        ' Val, and a position outside the list throws and is shown as a message. It returns False
        ' on every path.
        Dim G As String = ""

        Dim ErrorCode As Integer
        Dim ValueList As New BGAPI.BGAPIX_TypeListINT
        Dim StartState As BGAPI.BGAPI_FeatureState

        If Me.IsConnected = False Then Return False

        ErrorCode = Baumer.Camera.getStart(StartState)

        ErrorCode = Baumer.Camera.getImageFormat(Nothing, ValueList)


        Try
            Dim s As New System.Text.StringBuilder("")
            s.AppendLine("Format: (Value from 0 to 3)")
            s.AppendLine("")
            s.AppendLine("********************")
            s.AppendLine("0 = 36Bit High Quality mode (48Bit used)")
            s.AppendLine("1 = 24Bit mode (default)")
            s.AppendLine("2 = 12Bit Indexed (B/W)")
            s.AppendLine("3 = 8Bit Indexed (B/W)")

            G = InputBox(s.ToString, "Baumer Format properties", ValueList.current.ToString)
            If G IsNot Nothing AndAlso G.Length > 0 Then
                ValueList.current = CInt(Val(G))
                ErrorCode = Baumer.Camera.setImageFormat(ValueList.array(ValueList.current))
                Baumer.Camera.setStart(StartState.bIsEnabled)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists every image format the camera describes as "[NNN] name", with the code padded to three
    ''' digits (code 7 becomes "[007] "), marks the current one and shows the selection form. The
    ''' choice comes back through fBaumerImageFormat_ImageFormatHasChanged, which parses that
    ''' prefix. The form is created before the connection check, and the function returns False on
    ''' every path.
    ''' </summary>
    Public Function ShowFormatDialog() As Boolean Implements VideoInputInterface.ShowFormatDialog
        Dim ValueList As New BGAPI.BGAPIX_TypeListINT
        Dim iCurrFormat As New BGAPI.BGAPIX_CameraImageFormat
        Dim MyCur As Windows.Forms.Cursor
        Dim MyIndex As Integer = -1
        Dim ErrorCode As Integer
        Dim OldState As BGAPI.BGAPI_FeatureState
        Dim FormatsList As New List(Of String)
        Dim i As Integer

        MyCur = Windows.Forms.Cursor.Current
        If Me.fBaumerImageFormat Is Nothing Then Me.fBaumerImageFormat = New frmBaumerImageFormat
        If Me.IsConnected = False Then Return False
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Try
            ErrorCode = Baumer.Camera.getImageFormat(OldState, ValueList)

            For i = 0 To ValueList.length - 1
                ErrorCode = Baumer.Camera.getImageFormatDescription(i, iCurrFormat)
                If iCurrFormat.Equals(Nothing) Then Exit For
                If iCurrFormat.iFormat = ValueList.array(ValueList.current) Then MyIndex = i

                FormatsList.Add("[" & String.Format("{0:000}", iCurrFormat.iFormat) & "] " & iCurrFormat.sName)
            Next

            Me.fBaumerImageFormat.RefresImageFormatList(FormatsList, MyIndex)
            Me.fBaumerImageFormat.ShowForm()

        Catch ex As Exception
            ' The cursor is reset before the message box so that it does not show as waiting; the
            ' saved cursor is restored afterwards either way.
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            MessageBox.Show("Error in ShowFormatDialog: " & ex.Message)
        End Try
        Windows.Forms.Cursor.Current = MyCur

    End Function

    ''' <summary>
    ''' Shows the colour settings form and returns True.
    ''' </summary>
    Public Function ShowInputDialog() As Boolean Implements VideoInputInterface.ShowInputDialog
        Me.fBaumerColors.ShowForm()
        Return True
    End Function

    Public ReadOnly Property GrabTime() As Integer Implements VideoInputInterface.GrabTime
        Get
            Return Me.m_GrabTime
        End Get
    End Property


    ''' <summary>
    ''' Registered with the camera in ConnectToCamera and called once per delivered frame. It copies
    ''' the frame, hands the image object back to the camera, runs balancing under the lock when
    ''' due, applies the demo overlay, and then raises ImageArrayIsReady outside the lock. The
    ''' return value is 0, since i is never assigned.
    ''' </summary>
    Private Function MyFrameCallback(ByVal sender As Object, ByRef BImg As BGAPI.Image) As Integer
        Dim Sw As New Stopwatch
        Dim MyError As Integer
        Dim i As Integer
        Dim ImageIsValid As Boolean
        Dim Pic As Bitmap
        Dim ForceToBitmapFormat As System.Drawing.Imaging.PixelFormat = Drawing.Imaging.PixelFormat.Format24bppRgb


        Me.OldGrabTime = Now
        Sw.Start()

        'Total frame counter for FPS calculation
        Me.m_ImageIdentifier += 1
        If Me.m_ImageIdentifier >= 32767 Then Me.m_ImageIdentifier = 0

        'Daten für HauptBild und Device kopieren
        ImageIsValid = Me.CreateBitmapArray(BImg, Me.m_ImageSize, Me.m_BitsPerPixel, Me.m_Stride)
        ' The pixels are already copied into m_ImageBufferArray, so the image object can be given
        ' back to the camera for the next frame.
        MyError = Baumer.Camera.setImage(Baumer.BufferBaumerImage)
        SyncLock ImageSyncLockCurrentImage
            If ImageIsValid Then
                Try
                    '----------------------------------------------------------------------------------------------------------------------------------------------------
                    Dim MyDateNow As Date = Now
                    Dim MyReduzeTime As TimeSpan = MyDateNow.Subtract(Me.OldColorCalcDate)
                    ' Balancing runs only when more than 150 ms have passed and no white balance
                    ' write is pending.
                    If MyReduzeTime.TotalMilliseconds > 150 And Me.SetWhiteBalanceAsyncFlag = False Then
                        If Me.AutoWhiteBalance Or Me.AutoExposure Then

                            ' Any other bit depth keeps the 24-bit layout for the histogram.
                            If Me.BitsPerPixel = 8 Then ForceToBitmapFormat = Drawing.Imaging.PixelFormat.Format8bppIndexed
                            If Me.BitsPerPixel = 24 Then ForceToBitmapFormat = Drawing.Imaging.PixelFormat.Format24bppRgb

                            'Die Rgb stufen berechnen damit die Maximachl abgeschätzt werden kann
                            Call Me.CalculateRgbLevels(ForceToBitmapFormat, Me.ImageSize, 0, Me.PrecisionPercent)

                            ' PrecisionPercent is the public field, 10 by default, so
                            ' CalculateRgbLevels samples every tenth pixel; 240 is clamped to 100
                            ' inside CalculateImageBalance.
                            Dim SwBalance As New Stopwatch
                            SwBalance.Start()

                            ' A True result means a white balance write was started. The date is
                            ' then set 100 ms back, so the next pass comes after about 50 ms
                            ' instead of 150 ms.
                            If Me.CalculateImageBalance(Me.BitsPerPixel, Me.PrecisionPercent, 240, 0) = False Then
                                'Falls eine Statistaktivität berechnet wird erhällt der Code mehr Rechenzeit für die Bildanzeige
                                Me.OldColorCalcDate = Now
                            Else
                                'Bei Änderungen muss die nächste Farbstatistik eine kurze Zeit warten um das Gesamtbild wieder anzugleichen.
                                Me.OldColorCalcDate = Now.Subtract(New TimeSpan(0, 0, 0, 0, 100))
                            End If

                            Debug.WriteLine("Time for CalculateImageBalance: " & SwBalance.ElapsedMilliseconds)
                        Else
                            Me.OldColorCalcDate = Now
                        End If
                    End If

                    ' At demo level or below, a moving caption is drawn into a copy of the frame,
                    ' and the buffer is replaced by that bitmap's bytes.
                    If cDongle.GetDongle(MyBase.ToString) <= DongleEnum.Demo Then
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------

                        Try
                            ' A copy: under Mono, libgdiplus crashes reading back a bitmap drawn on over the frame's own memory.
                            Pic = ArrayToBitmapData(Me.m_ImageBufferArray, Me.m_ImageSize, PixelFormatInBytes(CInt(Me.m_BitsPerPixel / 8)), Me.m_Stride, True)
                            ' The x position follows the clock: 2,000,000 ticks of 100 ns are 0.2
                            ' s, so the caption moves one pixel every 0.2 s and wraps at the image
                            ' width.
                            Using BitmapToPicBoxO As Graphics = Graphics.FromImage(Pic)
                                With BitmapToPicBoxO
                                    .DrawString("Baumer Input plugin demo (slower FPS mode)", _
                                                New Font("arial", 12, FontStyle.Italic), _
                                                Brushes.Gray, _
                                                CSng((Now.Ticks / 2000000) Mod Me.m_ImageSize.Width), _
                                                0)
                                End With
                            End Using

                            ' A new array replaces the buffer, so the next frame's
                            ' CreateBitmapArray reuses it only if the length still matches.
                            Me.m_ImageBufferArray = BitmapDataToArray(Pic)
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception

                End Try
            End If

        End SyncLock

        'Eventt auslösen
        If ImageIsValid Then
            ' Exceptions from handlers are swallowed so that the camera callback returns normally.
            Try
                RaiseEvent ImageArrayIsReady(Me.m_ImageIdentifier, Me.m_ImageSize, Me.m_BitsPerPixel, Me.m_Stride)
            Catch ex As Exception

            End Try
        End If


        'Diagnostik
        Sw.Stop()
        ' Covers the whole callback, including balancing and event handlers.
        Me.m_GrabTime = CInt(Sw.ElapsedMilliseconds)

        Return i
    End Function

    ''' <summary>
    ''' Sanitises, clamps and stores the three gains, and sends them asynchronously when any of them
    ''' moved further than ColorPixelTollerance from the last sent values. With
    ''' DoNotSetValueToDevice True, the clamped values are stored but nothing is sent and the result
    ''' is False; True means a write was started.
    ''' </summary>
    Private Function SetWhiteBalance(ByVal RedFaktor As Single, ByVal GreenFaktor As Single, ByVal BlueFaktor As Single, ByVal ColorPixelTollerance As Single, ByVal DoNotSetValueToDevice As Boolean) As Boolean
        Dim ValueChanged As Boolean = False

        If Single.IsInfinity(RedFaktor) Then RedFaktor = 1
        If Single.IsNaN(RedFaktor) Then RedFaktor = 1
        If Single.IsInfinity(GreenFaktor) Then GreenFaktor = 1
        If Single.IsNaN(GreenFaktor) Then GreenFaktor = 1
        If Single.IsInfinity(BlueFaktor) Then BlueFaktor = 1
        If Single.IsNaN(BlueFaktor) Then BlueFaktor = 1

        'Max. Weisswert der Kamera ermitteln
        If Baumer.WhiteBalance.Red.Value <= 0 OrElse _
            Baumer.WhiteBalance.Green.Value <= 0 OrElse _
            Baumer.WhiteBalance.Blue.Value <= 0 OrElse _
            Baumer.WhiteBalance.Red.ValueMax < 0 Then


            ' Fetches the ranges when any gain is unset or the red range is still unknown.
            Me.RefreshWhiteBalanceData()
        End If

        ' The lower bound is 1, not the camera minimum. Example with a maximum of 4: 5 becomes 4
        ' and 0.5 becomes 1. If the maximum is still -1, myTrim lets the minimum win and the value
        ' becomes 1.
        RedFaktor = Me.myTrim(RedFaktor, 1, Baumer.WhiteBalance.Red.ValueMax)
        Baumer.WhiteBalance.Red.Value = RedFaktor

        GreenFaktor = Me.myTrim(GreenFaktor, 1, Baumer.WhiteBalance.Green.ValueMax)
        Baumer.WhiteBalance.Green.Value = GreenFaktor

        BlueFaktor = Me.myTrim(BlueFaktor, 1, Baumer.WhiteBalance.Blue.ValueMax)
        Baumer.WhiteBalance.Blue.Value = BlueFaktor

        'Falls die Farben noch nicht gesetzt sind oder es große Abweichungen gibt
        If Math.Abs(Me.m_OldColorRed - Baumer.WhiteBalance.Red.Value) > ColorPixelTollerance Or _
                Math.Abs(Me.m_OldColorGreen - Baumer.WhiteBalance.Green.Value) > ColorPixelTollerance Or _
                Math.Abs(Me.m_OldColorBlue - Baumer.WhiteBalance.Blue.Value) > ColorPixelTollerance Then

            ' The flag is set before BeginInvoke, so the frame callback does not start another
            ' pass before the completion callback clears it.
            If Me.Play = True And DoNotSetValueToDevice = False Then

                Me.SetWhiteBalanceAsyncFlag = True
                Me.IAsyncResultWhiteBalance = Me.ASyncWhiteBalanceDelegate.BeginInvoke(Baumer.WhiteBalance.Red.Value, Baumer.WhiteBalance.Green.Value, Baumer.WhiteBalance.Blue.Value, AddressOf SetWhiteBalanceAsyncResult, Me.ASyncWhiteBalanceDelegate)

                ' Recorded as sent immediately, without waiting for the write, and mirrored into
                ' the form's buttons.
                Me.m_OldColorRed = Baumer.WhiteBalance.Red.Value
                Me.m_OldColorGreen = Baumer.WhiteBalance.Green.Value
                Me.m_OldColorBlue = Baumer.WhiteBalance.Blue.Value
                ValueChanged = True

                Me.fBaumerColors.UcButtonRed.Value = Baumer.WhiteBalance.Red.Value
                Me.fBaumerColors.UcButtonGreen.Value = Baumer.WhiteBalance.Green.Value
                Me.fBaumerColors.UcButtonBlue.Value = Baumer.WhiteBalance.Blue.Value
            End If
        End If

        Return ValueChanged
    End Function


    ''' <summary>
    ''' Runs on a pool thread; the status code is discarded.
    ''' </summary>
    Private Sub SetWhiteBalanceAsync(ByVal Red As Single, ByVal Green As Single, ByVal Blue As Single)
        Dim ErrorCode As Integer = Baumer.Camera.setWhiteBalance(True, Red, Green, Blue)
    End Sub
    ''' <summary>
    ''' Completion callback from BeginInvoke; clearing the flag lets the next balancing pass start.
    ''' </summary>
    Private Sub SetWhiteBalanceAsyncResult(ByVal ar As IAsyncResult)
        Me.SetWhiteBalanceAsyncFlag = False
    End Sub

    ''' <summary>
    ''' Measures how far the sampled frame is from the target brightness per channel, nudges the
    ''' channel gains, derives one gray factor for exposure, smooths it over recent passes, and
    ''' writes exposure and white balance. It needs CalculateRgbLevels to have filled
    ''' Baumer.RgbLevels for the same frame. Without a camera, a buffer or playback it returns False
    ''' at once; otherwise it returns whether a white balance write was started.
    ''' </summary>
    Private Function CalculateImageBalance(ByVal BitsPerPixel As Integer, ByVal PrecisionPercent As Integer, ByVal MaximumWhiteIntensityPercent As Single, ByVal AcceptedOverExposurePercent As Single) As Boolean
        If Baumer.Camera Is Nothing Then Exit Function
        If Me.m_ImageBufferArray Is Nothing Then Exit Function
        If Me.Play = False Then Exit Function

        Dim i01 As Integer

        Dim RedLevels(255) As Integer
        Dim GreenLevels(255) As Integer
        Dim BlueLevels(255) As Integer
        Dim ColorTollerance As Single

        Dim CurrentRedLightFaktor As Single = 1
        Dim CurrentGreenLightFaktor As Single = 1
        Dim CurrentBlueLightFaktor As Single = 1
        Dim BrightReserve As Boolean = False
        Dim FaktorsCorrected As Single = 1
        Dim AlertSet As Boolean = False

        Dim MaximumWhiteIntensity As Integer

        Dim Diagnostic00 As Integer = 0

        Dim LocalAutoWhiteBalanceRed As Boolean
        Dim LocalAutoWhiteBalanceGreen As Boolean
        Dim LocalAutoWhiteBalanceBlue As Boolean
        Dim ColorFKT As Single = 0.001F
        Dim NewExposureTime As Single = Me.ExposureTime
        Dim ExposureIsCorrected As Boolean = False
        Dim NewRed, NewGreen, NewBlue As Single
        Dim DoNotAskCamForRgbValues As Boolean = False
        Dim ImageByteLenghtForThisColor As Integer
        Dim CorrectColorFaktor As Boolean
        Dim CurrentFactorGray As Single
        Dim LocalIsAutoExposureActive As Boolean
        Dim LocalIsAutoWhiteBalanceActive As Boolean

        '=============================================================
        'Vorbereitungen
        MaximumWhiteIntensity = 0
        Diagnostic00 = 0
        i01 = 0
        LocalAutoWhiteBalanceRed = Me.AutoWhiteBalanceRed
        LocalAutoWhiteBalanceGreen = Me.AutoWhiteBalanceGreen
        LocalAutoWhiteBalanceBlue = Me.AutoWhiteBalanceBlue
        ColorFKT = 0.001
        NewExposureTime = Me.ExposureTime
        ExposureIsCorrected = False
        DoNotAskCamForRgbValues = False
        'Totale Rot, Grün, Blau Faktoren des Bildes abrufen
        NewRed = Baumer.WhiteBalance.Red.Value
        NewGreen = Baumer.WhiteBalance.Green.Value
        NewBlue = Baumer.WhiteBalance.Blue.Value
        Dim MySw As New Stopwatch
        MySw.Start()

        ' PrecisionPercent arrives as 10 from the callback, and MaximumWhiteIntensityPercent as
        ' 240, which becomes 100. MaximumWhiteIntensity is still 0 here, and that 0 is what
        ' CalculateFaktorForColor receives as its minimum intensity.
        PrecisionPercent = Me.myTrim(PrecisionPercent, 1, 100)
        MaximumWhiteIntensityPercent = Me.myTrim(MaximumWhiteIntensityPercent, 0, 100)
        MaximumWhiteIntensity = Me.myTrim(MaximumWhiteIntensity, 0, 255)

        ' With the defaults: 0.001 / 100 × 90 + 0.0551 = 0.056. A channel factor must differ from
        ' 1 by more than this to be corrected, and a gain must move by more than this to be sent.
        ColorTollerance = (Me.ColorPrecisionValue / 100) * (100 - PrecisionPercent) + Me.ColorPrecisionLQ

        ' Approximates the pixel count: a 640×480 frame at 24 bits has 921600 bytes, UBound
        ' 921599, which divided by 3 is about 307199.7 and converts to 307200. The histograms are
        ' weighted by the sampling step, so their totals are of the same order.
        ImageByteLenghtForThisColor = UBound(Me.m_ImageBufferArray) / (BitsPerPixel / 8)

        ' Each factor is above 1 when the channel is too dark and below 1 when too many pixels
        ' saturate; CalculateFaktorForColor shows the numbers.
        CurrentRedLightFaktor = Me.CalculateFaktorForColor(Baumer.RgbLevels.LightestRed, CInt(MaximumWhiteIntensityPercent), Baumer.RgbLevels.Red, ImageByteLenghtForThisColor, CInt(AcceptedOverExposurePercent), MaximumWhiteIntensity)
        CurrentGreenLightFaktor = Me.CalculateFaktorForColor(Baumer.RgbLevels.LightestGreen, CInt(MaximumWhiteIntensityPercent), Baumer.RgbLevels.Green, ImageByteLenghtForThisColor, CInt(AcceptedOverExposurePercent), MaximumWhiteIntensity)
        CurrentBlueLightFaktor = Me.CalculateFaktorForColor(Baumer.RgbLevels.LightestBlue, CInt(MaximumWhiteIntensityPercent), Baumer.RgbLevels.Blue, ImageByteLenghtForThisColor, CInt(AcceptedOverExposurePercent), MaximumWhiteIntensity)

        CorrectColorFaktor = True

        ' Each automatic channel outside the tolerance is moved by ChangeBaumerRgbColor, which
        ' updates NewRed, NewGreen and NewBlue by reference.
        If DoNotAskCamForRgbValues = False AndAlso Me.AutoWhiteBalance AndAlso Not ExposureIsCorrected Then

            'Die großen Farbänderungen wegnehmen
            If LocalAutoWhiteBalanceRed AndAlso Math.Abs(CurrentRedLightFaktor - 1) > ColorTollerance Then
                If Me.ChangeBaumerRgbColor("Red", CurrentRedLightFaktor, NewRed, NewGreen, NewBlue) Then  'Die Farbwerte werden nur geändert sobalt hier ein Faktor berechnet wurde.
                    AlertSet = True
                End If

            End If
            If LocalAutoWhiteBalanceGreen AndAlso Math.Abs(CurrentGreenLightFaktor - 1) > ColorTollerance Then
                If Me.ChangeBaumerRgbColor("Green", CurrentGreenLightFaktor, NewRed, NewGreen, NewBlue) Then  'Die Farbwerte werden nur geändert sobalt hier ein Faktor berechnet wurde.
                    AlertSet = True
                End If
            End If
            If LocalAutoWhiteBalanceBlue AndAlso Math.Abs(CurrentBlueLightFaktor - 1) > ColorTollerance Then
                If Me.ChangeBaumerRgbColor("Blue", CurrentBlueLightFaktor, NewRed, NewGreen, NewBlue) Then  'Die Farbwerte werden nur geändert sobalt hier ein Faktor berechnet wurde.
                    AlertSet = True
                End If
            End If

        End If

        '================================
        'Den Wert ermitteln um den Das Bild zu hell oder zu dunkel ist 
        CurrentFactorGray = 0


        If Me.AutoWhiteBalance Then
            i01 = 0

            'Durchschnittswert bilden
            If NewRed <= 1 And NewGreen > Baumer.WhiteBalance.Green.ValueMax * 1.05 Then LocalAutoWhiteBalanceGreen = False
            If NewRed <= 1 And NewBlue > Baumer.WhiteBalance.Blue.ValueMax * 1.05 Then LocalAutoWhiteBalanceBlue = False

            If NewGreen <= 1 And NewRed > Baumer.WhiteBalance.Red.ValueMax * 1.05 Then LocalAutoWhiteBalanceRed = False
            If NewGreen <= 1 And NewBlue > Baumer.WhiteBalance.Blue.ValueMax * 1.05 Then LocalAutoWhiteBalanceBlue = False

            If NewBlue <= 1 And NewRed > Baumer.WhiteBalance.Red.ValueMax * 1.05 Then LocalAutoWhiteBalanceRed = False
            If NewBlue <= 1 And NewGreen > Baumer.WhiteBalance.Green.ValueMax * 1.05 Then LocalAutoWhiteBalanceGreen = False

            'Red, Green und Bue die selbe Helligkeit geben
            BrightReserve = True

            If LocalAutoWhiteBalanceRed = False Then
                BrightReserve = False
            End If
            If LocalAutoWhiteBalanceGreen = False Then
                BrightReserve = False
            End If
            If LocalAutoWhiteBalanceBlue = False Then
                BrightReserve = False
            End If
            ' While all three channels are still in, the gray factor is the smallest of their
            ' factors, so exposure follows the channel that is brightest relative to its target;
            ' otherwise it is the mean of the remaining channels.
            If BrightReserve = False Then

                'Nur die verwendeten Farben werden beachtet und nicht die gemeinsame Belichtung wird gesucht
                If LocalAutoWhiteBalanceRed Then
                    CurrentFactorGray += CurrentRedLightFaktor
                    i01 += 1
                End If
                If LocalAutoWhiteBalanceGreen Then
                    CurrentFactorGray += CurrentGreenLightFaktor
                    i01 += 1
                End If
                If LocalAutoWhiteBalanceBlue Then
                    CurrentFactorGray += CurrentBlueLightFaktor
                    i01 += 1
                End If
                CurrentFactorGray = CurrentFactorGray / i01
            Else

                'Vergleichen welcher Wert der Niedrigste ist 
                If LocalAutoWhiteBalanceRed AndAlso (CurrentRedLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0) Then
                    CurrentFactorGray = CurrentRedLightFaktor
                End If
                If LocalAutoWhiteBalanceGreen AndAlso (CurrentGreenLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0) Then
                    CurrentFactorGray = CurrentGreenLightFaktor
                End If
                If LocalAutoWhiteBalanceBlue AndAlso (CurrentBlueLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0) Then
                    CurrentFactorGray = CurrentBlueLightFaktor
                End If


            End If
        Else

            'Keine Rgb berücksichtigen
            'totale Helligkeit
            If BrightReserve = False Then
                CurrentFactorGray = ((CurrentRedLightFaktor + CurrentGreenLightFaktor + CurrentBlueLightFaktor) / 3)
            Else

                'Den niedrigsten Wert ermitteln
                If CurrentRedLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0 Then
                    CurrentFactorGray = CurrentRedLightFaktor
                End If
                If CurrentGreenLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0 Then
                    CurrentFactorGray = CurrentGreenLightFaktor
                End If
                If CurrentBlueLightFaktor < CurrentFactorGray Or CurrentFactorGray = 0 Then
                    CurrentFactorGray = CurrentBlueLightFaktor
                End If


            End If


        End If

        'Diesen Faktor im Feedback speichern
        Me.ImageGrayFactor = CurrentFactorGray
        ' The raw factor is appended before smoothing, so the newest frame takes part in the
        ' decision.
        Me.ExposureHistory.Add(CurrentFactorGray)

        'Den Durchschnittswert zu glätten
        'Den Ersten Wert in Division aufnehmen
        Me.ImageGrayFactor = Me.ExposureHistory(0)
        For i01 = 1 To Me.ExposureHistory.Count - 1
            If Me.ExposureHistory(i01) - Me.ImageGrayFactor < 10 Then

                'Kleine änderungen akzeptieren
                Me.ImageGrayFactor = (Me.ImageGrayFactor + Me.ExposureHistory(i01)) / 2
            End If
        Next
        'Die History begrenzen
        Do
            ' Keeps at most m_ExposureHistoryDepth entries, 6 by default, by dropping the oldest;
            ' a count of 7 becomes 6.
            If Me.ExposureHistory.Count - 1 >= m_ExposureHistoryDepth Then
                Me.ExposureHistory.RemoveAt(0)
            Else
                Exit Do
            End If
        Loop


        'Testen ob eine Farbanpassung bei zu hellen Bildern nötig ist
        LocalIsAutoExposureActive = True

        ' Exposure is corrected when the smoothed factor lies outside 0.975..1.025 or a first pass
        ' is pending; CalcExposureTime receives this frame's raw factor, not the smoothed one.
        If Me.m_AutoExposure AndAlso (Me.ImageGrayFactor < 0.975 Or Me.ImageGrayFactor > 1.025 Or Baumer.WhiteBalance.NeedActiveExposureBalance) Then
            Call Me.CalcExposureTime(CurrentFactorGray)
            ' The local flag ends up False when the new exposure lies strictly between the camera
            ' minimum and MaxAutoExposureTime, which sets IsAutoExposureActive below.
            If Me.ExposureTime < Me.MaxAutoExposureTime And Me.ExposureTime > Baumer.WhiteBalance.Exposure.ValueMin Then
                LocalIsAutoExposureActive = False
            End If
            Baumer.WhiteBalance.NeedActiveExposureBalance = False
        End If


        'Testen ob eine Farbanpassung nötig ist
        LocalIsAutoWhiteBalanceActive = True

        If Me.AutoWhiteBalance Then

            ' CalculateRgbToMinOrMax may rescale all three gains and change the exposure before
            ' the gains are written.
            If Me.DynamicRgbCalc Then
                Call Me.CalculateRgbToMinOrMax(PrecisionPercent, NewRed, NewGreen, NewBlue)
            End If
            ' The first call only clamps and stores the gains; the second call below sends them
            ' when the change exceeds the tolerance.
            LocalIsAutoWhiteBalanceActive = Not Me.SetWhiteBalance(NewRed, NewGreen, NewBlue, ColorTollerance, True)


            MySw.Reset()
            MySw.Start()

            If Me.IsColorAtLimit(NewRed, NewGreen, NewBlue) = False Or LocalIsAutoWhiteBalanceActive = True Then

                LocalIsAutoWhiteBalanceActive = Not Me.SetWhiteBalance(NewRed, NewGreen, NewBlue, ColorTollerance, False)
                MySw.Stop()
                Debug.WriteLine("  Sub Time for CalculateImageBalance 1: " & MySw.ElapsedMilliseconds)

            End If

        End If

        ' IsAutoExposureActive is True only when auto exposure is on and its correction stayed
        ' inside the limits; IsAutoWhiteBalanceActive only when a white balance write was started.
        If LocalIsAutoExposureActive = False And Me.m_AutoExposure = True Then
            Baumer.WhiteBalance.IsAutoExposureActive = True
        Else
            Baumer.WhiteBalance.IsAutoExposureActive = False
        End If
        If LocalIsAutoWhiteBalanceActive = False And Me.AutoWhiteBalance = True Then
            Baumer.WhiteBalance.IsAutoWhiteBalanceActive = True
        Else
            Baumer.WhiteBalance.IsAutoWhiteBalanceActive = False
        End If

        Return Baumer.WhiteBalance.IsAutoWhiteBalanceActive

    End Function

    ''' <summary>
    ''' Runs only when no channel is pinned at a limit. The tolerance separates long from short
    ''' exposure: with PrecisionPercent 10 it is (201 − 20) × 20 = 3620 ms. Above it, or at 100
    ''' percent, the gains are scaled so the smallest becomes 1; below it, so the largest becomes
    ''' 10; at exactly 3620 neither happens. With auto exposure on, exposure moves against the
    ''' gains. It returns False on every path.
    ''' </summary>
    Private Function CalculateRgbToMinOrMax(ByVal PrecisionPercent As Integer, ByRef NewRed As Single, ByRef NewGreen As Single, ByRef NewBlue As Single) As Boolean
        Dim NewExposureTime As Integer
        Dim MyWhiteBalanceTollerance As Integer
        If Me.IsColorAtLimit(NewRed, NewGreen, NewBlue) = False Then
            Dim MaxFactor As Single
            Dim MinFactor As Single
            Dim LightExposure As Single
            Dim TimeFactor As Single

            MyWhiteBalanceTollerance = (201 - PrecisionPercent - PrecisionPercent) * 20

            'Rot Grün Blau auf die Maximale bzw. Minimale Hellkeit bringen (setzen)
            MinFactor = NewRed
            ' TimeFactor becomes 1 over the smallest gain and LightExposure 10 over the largest.
            ' Example with 1.5, 2 and 3: 0.667 and 3.33.
            TimeFactor = 1 / NewRed
            If NewGreen < MinFactor Then : MinFactor = NewGreen : TimeFactor = 1 / NewGreen : End If
            If NewBlue < MinFactor Then : MinFactor = NewBlue : TimeFactor = 1 / NewBlue : End If

            MaxFactor = NewRed
            LightExposure = 10 / NewRed
            If NewGreen > MaxFactor Then : MaxFactor = NewGreen : LightExposure = 10 / NewGreen : End If
            If NewBlue > MaxFactor Then : MaxFactor = NewBlue : LightExposure = 10 / NewBlue : End If

            'Die BildFarben auf die Tollaranzgrenze bringen
            MinFactor -= 1
            Dim MinBackup As Single = MinFactor
            If PrecisionPercent < 100 Then MinFactor = MinFactor / ((3000 / (PrecisionPercent / 10)) / ExposureTime)

            'Es können nur min. -100% hinzugefügt werden 
            If MinFactor > MinBackup Then MinFactor = MinBackup
            Dim MaxBackup As Single = MaxFactor
            MaxFactor = 10 - MaxFactor
            MaxFactor = MaxFactor / (PrecisionPercent / 10)
            If MaxFactor < 0 Then MaxFactor = 0


            'Es können nur min. -100% hinzugefügt werden 
            If ExposureTime > MyWhiteBalanceTollerance Or PrecisionPercent = 100 Then

                'Photos werden zu hell angezeigt
                'Den Weiss und Schwarzpunkt aller Farben nach unten Drehen
                NewRed = NewRed * TimeFactor
                NewGreen = NewGreen * TimeFactor
                NewBlue = NewBlue * TimeFactor

                'RGB werden im hellen umbereich gejustiert
                If Me.m_AutoExposure Then
                    ' Example: 1.5, 2 and 3 become 1, 1.33 and 2. Exposure grows by T × (smallest
                    ' − 1), limited to 0..200 ms: at 4000 ms with a smallest gain of 1.5, the raw
                    ' step of 2000 is cut to 200, giving 4200, which is then clamped to
                    ' MaxAutoExposureTime.
                    NewExposureTime = CInt(ExposureTime / TimeFactor)
                    NewExposureTime -= ExposureTime
                    If NewExposureTime < 0 Then NewExposureTime = 0
                    If NewExposureTime > 200 Then NewExposureTime = 200
                    NewExposureTime = Me.myTrim(ExposureTime + NewExposureTime, 1, Me.m_MaxAutoExposureTime)
                    If ExposureTime <> NewExposureTime Then 'Belichtung darf nicht im selben Durchlauf übernommen werden
                        Me.ExposureTime = NewExposureTime
                    End If
                End If

            End If
            If ExposureTime < MyWhiteBalanceTollerance And PrecisionPercent < 100 Then

                'Photos werden zu hell angezeigt
                'Den Weiss und Schwarzpunkt aller Farben nach oben Drehen
                NewRed = NewRed * LightExposure
                NewGreen = NewGreen * LightExposure
                NewBlue = NewBlue * LightExposure

                'RGB werden im heklen umbereich gejustiert
                If Me.m_AutoExposure Then
                    ' Example: 1.5, 2 and 3 become 5, 6.67 and 10. Exposure shrinks by the same
                    ' ratio, limited to -1000..200 ms: at 30 ms, 30 / 3.33 = 9, a step of -21, so
                    ' 9 ms. SetWhiteBalance later clamps any gain above the camera maximum.
                    NewExposureTime = CInt(ExposureTime / LightExposure)
                    NewExposureTime -= ExposureTime
                    If NewExposureTime < -1000 Then NewExposureTime = -1000 '(Du musst deutlich viel schneller runter zoomen um so schnell wie möglich die Hintergrundhelligkeit zu berichtigen)
                    If NewExposureTime > 200 Then NewExposureTime = 200
                    NewExposureTime = Me.myTrim(ExposureTime + NewExposureTime, 1, Me.m_MaxAutoExposureTime)
                    If ExposureTime <> NewExposureTime Then 'Belichtung darf nicht im selben Durchlauf übernommen werden
                        Me.ExposureTime = NewExposureTime
                    End If
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' True when one gain is at or below 1 while another reaches the red channel's maximum: with a
    ''' maximum of 4, red 1 and blue 4 are at the limit, red 1.1 and blue 4 are not.
    ''' </summary>
    Private Function IsColorAtLimit(ByVal NewRed As Single, ByVal NewGreen As Single, ByVal NewBlue As Single) As Boolean
        Dim Max, Min As Single
        Dim ColorMinMax As Boolean = False

        '------------------------------------------------------------------------------------------------------
        'It's important to test this values with overexposited areas
        Min = 1
        Max = Baumer.WhiteBalance.Red.ValueMax
        '------------------------------------------------------------------------------------------------------

        If NewRed <= Min And (NewGreen >= Max Or NewBlue >= Max) Then ColorMinMax = True
        If NewGreen <= Min And (NewRed >= Max Or NewBlue >= Max) Then ColorMinMax = True
        If NewBlue <= Min And (NewGreen >= Max Or NewRed >= Max) Then ColorMinMax = True

        Return ColorMinMax
    End Function


    'Berechnet aus den Daten von
    Private Sub CalcExposureTime(ByVal CurrentFactorGray As Single)
        ' Derives a new exposure from the gray factor, where above 1 means too dark. A jump of
        ' more than 1 is damped to the halfway point (old 1.0 and new 3.0 give 2.0), and the first
        ' pass uses factor 1 with a 100 ms base. The gain is set from the exposure, exposure moves
        ' by base × (factor − 1) scaled down, and the result is clamped, snapped to the flicker
        ' grid and set. ExposureTime reaches the camera only while playing.
        Dim OldGain As Single = Me.Amplify
        Dim NewLightTime As Single = Me.ExposureTime

        'Differenz nicht größer werden lassen als 1 sollte der Wert zb. als Ausreisser erscheinen (zb. beim verstellen eines Controls)
        If Me.OldCurrentFactorGray > -999 AndAlso CurrentFactorGray - Me.OldCurrentFactorGray > 1.0F Then
            Debug.Write("Verstärkung zur Ansicht eines schwarzen Bildes unterdrückt. OldF:" & Me.OldCurrentFactorGray & ", New:F " & CurrentFactorGray)

            CurrentFactorGray = CurrentFactorGray / 10 * 5 + Me.OldCurrentFactorGray / 10 * 5
            Debug.WriteLine(", Better: " & CurrentFactorGray)
        End If

        'Unterdrückt das Bild sobalt ein Bild zu dunkel wird(Nur beim ersten durchlauf)
        If Me.OldCurrentFactorGray = -999 Then
            CurrentFactorGray = 1
            NewLightTime = 100
        End If

        'Das Alte Bild merken
        Me.OldCurrentFactorGray = CurrentFactorGray

        'Verstärkungswerte berechnen 
        Dim GainAdd As Single = NewLightTime / 360

        ' Gain follows exposure: base / 360, times ImageAccelerationFactor when the public
        ' PrecisionPercent is below 50, capped at m_GainMax. With the defaults, 100 ms gives 100 /
        ' 360 × 5 ≈ 1.39, and 720 ms or more reaches the cap of 10, which is the camera maximum on
        ' the Amplify scale.
        If Me.AutoAmplify Then
            If PrecisionPercent < 50 Then GainAdd *= Me.ImageAccelerationFactor
            If m_GainMax > -1 AndAlso GainAdd > m_GainMax Then GainAdd = m_GainMax

            Me.Amplify = GainAdd
        End If

        ' If the gain just rose, the step is multiplied by 1 + old / new, which lies between 1 and
        ' 2; old 1 and new 2 give 1.5.
        NewLightTime *= CurrentFactorGray - 1
        If Me.Amplify > OldGain Then
            NewLightTime *= ((1 + (OldGain / Me.Amplify)) / 1)
        End If

        'Faktor3 ==> FaktorDunkel
        If CurrentFactorGray > 1 Then
            ' Too-dark steps are scaled by FaktorExposureIsToDark and too-bright ones by
            ' FaktorExposureIsToBright. Example at 40 ms with factor 2 and unchanged gain: 40 × 1
            ' × 0.32 = 12.8, giving 52.8 ms, which the 50 Hz grid turns into 60 ms.
            NewLightTime = CSng(NewLightTime * Me.FaktorExposureIsToDark)
            Debug.WriteLine("Bild zu dunkel -> Aufhellen nötig um: " & NewLightTime & "ms")
        Else
            NewLightTime = CSng(NewLightTime * Me.FaktorExposureIsToBright)
            Debug.WriteLine("Bild zu hell -> Abdunkeln nötig um: " & NewLightTime & "ms")
        End If


        'Belichtungszeit setzen
        NewLightTime = Me.myTrim(Me.ExposureTime + NewLightTime, 1, Me.m_MaxAutoExposureTime)

        ' With auto exposure off, only the gain is updated.
        If Me.m_AutoExposure Then
            Call Me.Do50HzFilter(NewLightTime)

            'Belichtung darf nicht im selben Durchlauf übernommen werden
            Me.ExposureTime = NewLightTime
        End If

    End Sub


    ''' <summary>
    ''' Snaps an exposure to the mains period of 1000 / frequency ms, which is 20 ms at 50 Hz:
    ''' shorter times become the period divided by a whole number, longer ones a whole multiple of
    ''' it. At 50 Hz, 7 gives 20 / 3 ≈ 6.67 and 47 gives 40. Math.Round rounds halves to even, so 50
    ''' gives 40 and 30 also gives 40.
    ''' </summary>
    Private Sub Do50HzFilter(ByRef T As Single)
        'Hier wird das 50Hz Filter angewendet
        Dim LightFrequency As Single = Me.m_FilterFrequency
        Dim Fakt As Integer

        If Me.m_FilterFrequency <= 0 Then Exit Sub

        'Possible 50, 100, 150, 200, 250, 300 ...
        LightFrequency = 1000 / LightFrequency
        If T < LightFrequency Then
            Fakt = CInt(Math.Round(LightFrequency / T, 0))
            T = LightFrequency / Fakt
        Else
            Fakt = CInt(Math.Round(T / LightFrequency, 0))
            T = Fakt * LightFrequency
        End If

    End Sub

    ''' <summary>
    ''' Moves one gain by FaktorRgb of its deviation: red 2 with factor 1.2 gives 2 + 2 × 0.2 × 0.35
    ''' = 2.14. If the result leaves 1..red maximum, it returns True and pushes the other two the
    ''' opposite way by old × (1 / Value − 1) × 0.35, so green 3 at factor 1.2 becomes 2.825, but
    ''' only while both stay below 1.1 × maximum when raising, or above 1 / 1.1 when lowering. An
    ''' unknown key changes nothing.
    ''' </summary>
    Private Function ChangeBaumerRgbColor(ByVal Key As String, ByVal Value As Single, ByRef NewR As Single, ByRef NewG As Single, ByRef NewB As Single) As Boolean
        Dim Max, Min As Single
        Dim ColorMinMax As Boolean = False
        Dim R, G, B As Single
        Dim Fakt As Single

        'Mindest und Max Werte der Kamera 1..10.0
        Min = 1
        Max = Baumer.WhiteBalance.Red.ValueMax

        R = NewR
        G = NewG
        B = NewB
        Fakt = Me.FaktorRgb

        'Alle Farben berechnen 
        Select Case Key
            Case "Red"
                R = R + NewR * (Value - 1) * Me.FaktorRgb

                If R < Min Or R > Max Then
                    ColorMinMax = True

                    'Die gegenfarben mitändern 
                    If Value > 1 Then
                        If NewG < Max * 1.1 And NewB < Max * 1.1 Then
                            NewG = NewG + NewG * ((1 / Value) - 1) * Fakt
                            NewB = NewB + NewB * ((1 / Value) - 1) * Fakt
                        End If
                    Else
                        If NewG > Min / 1.1 And NewB > Min / 1.1 Then
                            NewG = NewG + NewG * ((1 / Value) - 1) * Fakt
                            NewB = NewB + NewB * ((1 / Value) - 1) * Fakt
                        End If
                    End If

                End If
                NewR = R

            Case "Green"
                G = G + NewG * (Value - 1) * Me.FaktorRgb
                If G < Min Or G > Max Then
                    ColorMinMax = True
                    'Die gegenfarben mitändern 
                    If Value > 1 Then
                        If NewR < Max * 1.1 And NewB < Max * 1.1 Then
                            NewR = NewR + NewR * ((1 / Value) - 1) * Fakt
                            NewB = NewB + NewB * ((1 / Value) - 1) * Fakt
                        End If
                    Else
                        If NewR > Min / 1.1 And NewB > Min / 1.1 Then
                            NewR = NewR + NewR * ((1 / Value) - 1) * Fakt
                            NewB = NewB + NewB * ((1 / Value) - 1) * Fakt
                        End If
                    End If
                End If
                NewG = G

            Case "Blue"
                B = B + NewB * (Value - 1) * Me.FaktorRgb
                If B < Min Or B > Max Then
                    ColorMinMax = True
                    'Die gegenfarben mitändern 
                    If Value > 1 Then
                        If NewR < Max * 1.1 And NewG < Max * 1.1 Then
                            NewR = NewR + NewR * ((1 / Value) - 1) * Fakt
                            NewG = NewG + NewG * ((1 / Value) - 1) * Fakt
                        End If
                    Else
                        If NewR > Min / 1.1 And NewG > Min / 1.1 Then
                            NewR = NewR + NewR * ((1 / Value) - 1) * Fakt
                            NewG = NewG + NewG * ((1 / Value) - 1) * Fakt
                        End If
                    End If

                End If
                NewB = B

        End Select
        Return ColorMinMax
    End Function

    ''' <summary>
    ''' Turns a channel histogram into a correction factor, above 1 for too dark and below 1 for too
    ''' bright. Walking down from level 255, counts are summed until at least the accepted
    ''' overexposed share is reached; that level becomes MaxFaktor. From the callback the accepted
    ''' share is 0, so the walk stops at 255 and Fakt becomes 1 minus the fraction of pixels at
    ''' level 255.
    ''' </summary>
    Private Function CalculateFaktorForColor(ByVal CurrentColorMax As Byte, ByVal MaximumWhiteIntensityPercent As Integer, ByVal ColorCount() As Integer, ByVal ImageByteLenghtForThisColor As Integer, ByVal AcceptedOverExposurePercent As Integer, ByVal MinimumWhiteIntensity As Byte) As Single

        Dim MsgCount As Integer
        Dim AcceptedValuesForExposure As Integer
        Dim Fakt As Single = 1
        Dim MaxFaktor As Integer
        ' Number of pixels allowed at the top levels: 1% of 307200 pixels is 3072.
        AcceptedValuesForExposure = CInt(ImageByteLenghtForThisColor / 100 * AcceptedOverExposurePercent)


        ' Percent to level: 100% gives 255, and 50% gives CByte(127.5) = 128, since halves round
        ' to even.
        Dim MaximumWhiteIntensity As Byte = CByte(2.55 * MaximumWhiteIntensityPercent)
        Dim MaxColorDifferent As Integer

        'Max Farbabweichung
        MaxColorDifferent = CByte(MaximumWhiteIntensity - MinimumWhiteIntensity)
        MinimumWhiteIntensity = CByte(2.55 * AcceptedOverExposurePercent)

        If CurrentColorMax >= MaximumWhiteIntensity - 5 Or True Then

            Dim k As Integer

            'suchen bis der weit selbst ermittelt wird
            MsgCount = 0
            k = 0
            Dim MyValue As Integer = 254

            MyValue = 255
            Do
                ' Entries of -1 mark levels never sampled and are skipped; adding stops once the
                ' accepted count is exceeded.
                If MsgCount <= AcceptedValuesForExposure AndAlso ColorCount(MyValue) > -1 Then
                    MsgCount += ColorCount(MyValue)
                End If
                If MsgCount >= AcceptedValuesForExposure Then
                    MaxFaktor = MyValue
                    Exit Do
                End If

                MyValue -= 1
                If MyValue < 1 Then Exit Do 'Die Schleiffe beenden 

            Loop

            Fakt = (MsgCount - AcceptedValuesForExposure) / (ImageByteLenghtForThisColor - AcceptedValuesForExposure)

            ' When every pixel is accepted as overexposed the denominator is 0, and the resulting
            ' infinity is replaced by a small factor.
            If Single.IsInfinity(Fakt) Then Fakt = 0.0011F

            'Die Anzahl Farben reduzieren
            Fakt = Fakt / (255 / MaxFaktor)

            'Dadurch das die Dunkelwerte mitgezählt werden ist die Summe garantiert kleiner als die Anzahl Bytes im Bild. Fakt ist darum kleiner als 1.
            Fakt = 1 - Fakt

            'Immer um 0.0012 Vermindern um zu verhindern dass die Farbanpassung ganz einschläft
            If Fakt < 0.0012 Then Fakt = 0.0012
            If Single.IsInfinity(Fakt) Then Fakt = 0.0011F
            If Single.IsNaN(Fakt) Then Fakt = 1
            ' With 1% or less saturated, the factor is the white target over the lightest level: a
            ' lightest level of 200 gives 255 / 200 = 1.275. Otherwise the brightness share is
            ' returned, so 5% saturated gives 0.95 at a 100% white target.
            If Fakt >= 0.99 Then

                'Faktor verzerren
                If MaxFaktor < CurrentColorMax Then CurrentColorMax = MaxFaktor
                ' A lightest level of 0 divides by zero here; the infinity is replaced by 100 on
                ' the next line.
                Fakt = MaxColorDifferent / CurrentColorMax
                'Wert zu groß? (Zu kleine Matrix Fehler!!!!!!!!!!!!!!?????????)
                If Single.IsInfinity(Fakt) Then Fakt = 100
                Fakt = Fakt * (MaximumWhiteIntensity / 255)

            Else
                Fakt = Fakt / (MaximumWhiteIntensity / 255)
            End If
        Else
            'überbelichtung ist großzügig
            '---------------------------------------------------------------------------------------------------------------------------------------
            'Diese sollten intervalle sein und dürfen nicht weiter kleiner werden
            MaxFaktor = CurrentColorMax

            ' In this branch, a lightest level of 0 or less also yields 100 instead of dividing by
            ' zero.
            If MaxFaktor <= 0 Then
                Fakt = 100
            Else
                Fakt = MaxColorDifferent / MaxFaktor
            End If

            'Wert zu groß? (Zu kleine Matrix Fehler!!!!!!!!!!!!!!?????????)
            If Single.IsInfinity(Fakt) Then Fakt = 100
            Fakt = Fakt * (MaximumWhiteIntensity / 255)

        End If


        ' Any remaining infinity or NaN falls back to 1, which means no correction.
        If Single.IsInfinity(Fakt) Then Fakt = 1
        If Single.IsNaN(Fakt) Then Fakt = 1

        Return Fakt
    End Function

    ''' <summary>
    ''' Reads the white balance ranges and the current gains from the camera. It does this only
    ''' while playing, and only when auto white balance is off or a value or range is still unknown
    ''' (-1).
    ''' </summary>
    Private Sub RefreshWhiteBalanceData()
        Dim OldRedValue As Single
        Dim OldGreenValue As Single
        Dim OldBlueValue As Single
        Dim ErrorCode As Integer
        Dim OriginalFeatureState As BGAPI.BGAPI_FeatureState

        'Darum werden die Daten einmal abgerufen und dann gespeichert
        OldRedValue = Baumer.WhiteBalance.Red.Value
        OldGreenValue = Baumer.WhiteBalance.Green.Value
        OldBlueValue = Baumer.WhiteBalance.Blue.Value
        ' Clearing the flag here lets the next frame start a balancing pass even if an earlier
        ' write never reported completion.
        Me.SetWhiteBalanceAsyncFlag = False

        If Me.Play = True AndAlso (Me.AutoWhiteBalance = False Or OldRedValue = -1 Or Baumer.WhiteBalance.Red.ValueMax < 0) Then
            ' The old values are stored back before the query, so they stay in place if
            ' getWhiteBalance fails.
            Baumer.WhiteBalance.Red.Value = OldRedValue
            Baumer.WhiteBalance.Green.Value = OldGreenValue
            Baumer.WhiteBalance.Blue.Value = OldBlueValue

            Dim FeatureWhiteBalance_Blue As New BGAPI.BGAPIX_TypeRangeFLOAT
            Dim FeatureWhiteBalance_Green As New BGAPI.BGAPIX_TypeRangeFLOAT
            Dim FeatureWhiteBalance_Red As New BGAPI.BGAPIX_TypeRangeFLOAT
            Dim DefaultROI As New BGAPI.BGAPIX_TypeROI

            ErrorCode = Baumer.Camera.getWhiteBalance(OriginalFeatureState, FeatureWhiteBalance_Red, FeatureWhiteBalance_Green, FeatureWhiteBalance_Blue, DefaultROI)
            If ErrorCode = NOERR Then
                'Bei einer passiven Kamera liefert die Abfrage bei der ersten Anfrage immer 0, 0, 0
                Baumer.WhiteBalance.Red.ValueMin = FeatureWhiteBalance_Red.minimum
                Baumer.WhiteBalance.Red.ValueMax = FeatureWhiteBalance_Red.maximum
                Baumer.WhiteBalance.Red.Value = FeatureWhiteBalance_Red.current
                Baumer.WhiteBalance.Green.ValueMin = FeatureWhiteBalance_Green.minimum
                Baumer.WhiteBalance.Green.ValueMax = FeatureWhiteBalance_Green.maximum
                Baumer.WhiteBalance.Green.Value = FeatureWhiteBalance_Green.current
                Baumer.WhiteBalance.Blue.ValueMin = FeatureWhiteBalance_Blue.minimum
                Baumer.WhiteBalance.Blue.ValueMax = FeatureWhiteBalance_Blue.maximum
                Baumer.WhiteBalance.Blue.Value = FeatureWhiteBalance_Blue.current

                ' If any channel reads 0, the camera gains are reset to 1, 1, 1 and read again;
                ' otherwise the WhiteBalance getters would treat 0 as unset and query again on
                ' every read.
                If Baumer.WhiteBalance.Red.Value = 0 Or Baumer.WhiteBalance.Green.Value = 0 Or Baumer.WhiteBalance.Blue.Value = 0 Then


                    Baumer.Camera.setWhiteBalance(True, 1, 1, 1)
                    ErrorCode = Baumer.Camera.getWhiteBalance(OriginalFeatureState, FeatureWhiteBalance_Red, FeatureWhiteBalance_Green, FeatureWhiteBalance_Blue, DefaultROI)
                    If ErrorCode = NOERR Then
                        Baumer.WhiteBalance.Red.Value = FeatureWhiteBalance_Red.current
                        Baumer.WhiteBalance.Green.Value = FeatureWhiteBalance_Green.current
                        Baumer.WhiteBalance.Blue.Value = FeatureWhiteBalance_Blue.current
                    End If
                End If
            End If

        End If
    End Sub

    'Berechnet die Niveaus der Rgb Farben
    Private Sub CalculateRgbLevels(ByVal PixelFormat As System.Drawing.Imaging.PixelFormat, ByVal ImageSize As System.Drawing.Size, ByVal PaletteLenght As Integer, Optional ByVal PrecisionPercent As Single = 90)
        ' Needs a frame in the buffer and running playback; otherwise the previous levels stay.
        If Me.m_ImageBufferArray Is Nothing Then Exit Sub
        If Me.Play = False Then Exit Sub

        Dim TheColor As RGB
        Dim RedCount() As Integer
        Dim GreenCount() As Integer
        Dim BlueCount() As Integer
        Dim LightestRed As Byte
        Dim LightestGreen As Byte
        Dim LightestBlue As Byte
        Dim DarkestRed As Byte
        Dim DarkestGreen As Byte
        Dim DarkestBlue As Byte

        Dim i As Integer
        Dim CurrentHeader As Integer
        Dim CurrentPosition As Integer
        Dim BytesPerPixel As Integer
        Dim EveryNPixel As Integer
        Dim RowLength As Integer
        Dim PaddingValue As Integer
        Dim CurrentColor As Byte

        CurrentHeader = 0
        ReDim RedCount(255)
        ReDim GreenCount(255)
        ReDim BlueCount(255)


        LightestRed = 0
        LightestGreen = 0
        LightestBlue = 0
        DarkestRed = 255
        DarkestGreen = 255
        DarkestBlue = 255
        ' Sampling step from the percentage: 10 gives every tenth pixel, and the default 90 gives
        ' CInt(1.11) = 1, every pixel.
        EveryNPixel = CInt(1 / (PrecisionPercent / 100))

        For i = 0 To 255
            ' Starting at -1 instead of 0 lets CalculateFaktorForColor skip levels that were never
            ' sampled.
            RedCount(i) = -1
            GreenCount(i) = -1
            BlueCount(i) = -1
        Next
        '-------------------------------------------
        'Grössenunterschiede  kompensieren
        BytesPerPixel = 3
        ' Formats not listed keep 3 bytes per pixel. For 8-bit data, a palette length above 0
        ' skips 54 bytes plus 4 bytes per entry; the callback passes 0, so reading starts at byte
        ' 0.
        If PixelFormat = Drawing.Imaging.PixelFormat.Format32bppArgb Then
            BytesPerPixel = 4
        End If
        If PixelFormat = Drawing.Imaging.PixelFormat.Format24bppRgb Then
            BytesPerPixel = 3
        End If
        If PixelFormat = Drawing.Imaging.PixelFormat.Format8bppIndexed Then
            BytesPerPixel = 1
            'Weil die Bitmaps zugrunde gegangen sind gibt es keine Palette mehr
            CurrentHeader = PaletteLenght
            If CurrentHeader > 0 Then CurrentHeader = 54 + (CurrentHeader * 4)
        End If
        PaddingValue = (ImageSize.Width + 3) And (Not 3)
        RowLength = PaddingValue * BytesPerPixel
        PaddingValue = (ImageSize.Width * BytesPerPixel) - RowLength


        '-------------------------------------------
        CurrentPosition = 0
        ' Steps by bytes per pixel times the sampling step, which is 30 bytes for 24-bit data at
        ' step 10, and stops before reading past the end of the buffer.
        For i = CurrentHeader To UBound(Me.m_ImageBufferArray) - (BytesPerPixel * EveryNPixel) Step (BytesPerPixel * EveryNPixel)
            CurrentPosition += BytesPerPixel
            If CurrentPosition > RowLength Then
                'RGB Quad verschieben
                i += PaddingValue
                CurrentPosition = 1
            End If
            If i > UBound(Me.m_ImageBufferArray) - BytesPerPixel Then Exit For

            'Pixel Farbe übernehmen 
            If BytesPerPixel = 1 Then
                TheColor.B = Me.m_ImageBufferArray(i)
                TheColor.G = Me.m_ImageBufferArray(i)
                TheColor.R = Me.m_ImageBufferArray(i)
            ElseIf BytesPerPixel = 3 OrElse BytesPerPixel = 4 Then
                ' Bytes are taken in blue, green, red order; for 8-bit data the same byte goes
                ' into all three channels.
                TheColor.B = Me.m_ImageBufferArray(i)
                TheColor.G = Me.m_ImageBufferArray(i + 1)
                TheColor.R = Me.m_ImageBufferArray(i + 2)
            End If

            'Grösste und kleinste ermitteln
            RedCount(TheColor.R) += 1 * EveryNPixel
            ' Each sample also counts for the pixels skipped, so the totals approximate the pixel
            ' count used in CalculateImageBalance.
            GreenCount(TheColor.G) += 1 * EveryNPixel
            BlueCount(TheColor.B) += 1 * EveryNPixel

            'Die Hellste Farbe suchen 
            If TheColor.R > LightestRed Then LightestRed = TheColor.R
            If TheColor.G > LightestGreen Then LightestGreen = TheColor.G
            If TheColor.B > LightestBlue Then LightestBlue = TheColor.B
            'Die dunkelste Farbe suchen 
            If TheColor.R < DarkestRed Then DarkestRed = TheColor.R
            If TheColor.G < DarkestGreen Then DarkestGreen = TheColor.G
            If TheColor.B < DarkestBlue Then DarkestBlue = TheColor.B

        Next

        ' New arrays replace the previous histograms on every call.
        Baumer.RgbLevels.Red = RedCount
        Baumer.RgbLevels.Green = GreenCount
        Baumer.RgbLevels.Blue = BlueCount
        Baumer.RgbLevels.LightestRed = LightestRed
        Baumer.RgbLevels.LightestGreen = LightestGreen
        Baumer.RgbLevels.LightestBlue = LightestBlue
        Baumer.RgbLevels.DarkestRed = DarkestRed
        Baumer.RgbLevels.DarkestGreen = DarkestGreen
        Baumer.RgbLevels.DarkestBlue = DarkestBlue

        'Den dunkelsten und hellsten Wert auch berechnen
        CurrentColor = Baumer.RgbLevels.DarkestRed
        ' DarkestGray is the minimum of the three darkest levels, and LightestGray the maximum of
        ' the three lightest.
        If Baumer.RgbLevels.DarkestGreen < CurrentColor Then CurrentColor = Baumer.RgbLevels.DarkestGreen
        If Baumer.RgbLevels.DarkestBlue < CurrentColor Then CurrentColor = Baumer.RgbLevels.DarkestBlue
        Baumer.RgbLevels.DarkestGray = CurrentColor

        CurrentColor = Baumer.RgbLevels.LightestRed
        If Baumer.RgbLevels.LightestGreen > CurrentColor Then CurrentColor = Baumer.RgbLevels.LightestGreen
        If Baumer.RgbLevels.LightestBlue > CurrentColor Then CurrentColor = Baumer.RgbLevels.LightestBlue
        Baumer.RgbLevels.LightestGray = CurrentColor

    End Sub
    ''' <summary>
    ''' Example: 2.5 ms gives 2500. Infinity becomes 0 and NaN becomes 100 ms before converting.
    ''' </summary>
    Private Function MsToUSeconds(ByVal MilliSeconds As Single) As Integer
        If Single.IsInfinity(MilliSeconds) Then MilliSeconds = 0
        If Single.IsNaN(MilliSeconds) Then MilliSeconds = 100

        Return CInt(MilliSeconds * 1000)
    End Function
    ''' <summary>
    ''' Example: 2500 gives 2.5; the division is done in floating point, so nothing is rounded.
    ''' </summary>
    Private Function uSecondsToMs(ByVal uSeconds As Integer) As Single
        Return uSeconds / 1000
    End Function

    ''' <summary>
    ''' Clamps to Min..Max; when Min exceeds Max, Min wins, so value 5 with limits 1 and -1 gives 1.
    ''' </summary>
    Public Function myTrim(ByVal Value As Integer, ByVal Min As Integer, ByVal Max As Integer) As Integer
        Return Math.Max(Math.Min(Max, Value), Min)
    End Function
    Public Function myTrim(ByVal Value As Single, ByVal Min As Single, ByVal Max As Single) As Single
        Return Math.Max(Math.Min(Max, Value), Min)
    End Function
    Public Function myTrim(ByVal Value As Double, ByVal Min As Double, ByVal Max As Double) As Double
        Return Math.Max(Math.Min(Max, Value), Min)
    End Function

    ''' <summary>
    ''' Fills the shared buffer from the delivered image and writes size, bit depth and stride
    ''' through its ByRef arguments, which the callback passes as the class fields. Each query runs
    ''' only if the previous one succeeded, and the result is True when the last status is NOERR.
    ''' </summary>
    Private Function CreateBitmapArray(ByVal BImg As BGAPI.Image, ByRef ImgSize As Size, ByRef Bpp As Integer, ByRef Stride As Integer) As Boolean
        Dim P As IntPtr
        Dim Len As Integer
        Dim PixelFormat As Integer

        Dim ErrorCode As Integer

        ErrorCode = NOERR
        If ErrorCode = NOERR Then ErrorCode = BImg.getPixelFormat(PixelFormat)
        If ErrorCode = NOERR Then ErrorCode = BImg.getSize(ImgSize.Width, ImgSize.Height)

        If ErrorCode = NOERR And ImgSize.Width > 0 And ImgSize.Height > 0 Then ErrorCode = BImg.getBpp(Bpp)
        If ErrorCode = NOERR Then ErrorCode = BImg.getImageLength(Len)
        If ErrorCode = NOERR Then ErrorCode = BImg.[get](P)

        SyncLock ImageSyncLockCurrentImage
            ' Reallocated only when the length changes, for example after a format change;
            ' otherwise the bytes are copied over the previous frame. A format not listed below
            ' copies nothing and keeps the old bytes, and the result then depends only on the
            ' earlier queries.
            If Me.m_ImageBufferArray Is Nothing OrElse Me.m_ImageBufferArray.Length <> Len Then ReDim Me.m_ImageBufferArray(Len - 1)

            Select Case PixelFormat
                Case 35127316 'bgapix_imageformat_bb_bgr_24
                    ' Rows are padded to a multiple of 4 pixels: a width of 642 gives 644 × 3 =
                    ' 1932 bytes per row.
                    Stride = (ImgSize.Width + 3) And (Not 3)
                    Stride = Stride * 3
                    Marshal.Copy(P, Me.m_ImageBufferArray, 0, Len)
                    ErrorCode = NOERR

                Case 17301505 'bgapix_imageformat_bw_y_8
                    ' Here the reported width itself is rounded up as well, so ImageSize shows 644
                    ' for a 642-pixel frame.
                    Stride = (ImgSize.Width + 3) And (Not 3)
                    ImgSize.Width = (ImgSize.Width + 3) And (Not 3)
                    Marshal.Copy(P, Me.m_ImageBufferArray, 0, Len)
                    ErrorCode = NOERR

                Case 36700186 'bgapix_imageformat_rgb_rgb_24
                    'Automatisch 4er Raster
                    Stride = ImgSize.Width * 3
                    Marshal.Copy(P, Me.m_ImageBufferArray, 0, Len)

                Case 36700195 'bgapix_imageformat_rgb_bayer_8
                    Stride = ImgSize.Width * 3
                    Marshal.Copy(P, Me.m_ImageBufferArray, 0, Len)
                    ErrorCode = NOERR
            End Select
        End SyncLock

        ' Counts every call, valid or not, and wraps from 32767 to 0.
        Me.ImageIdentifier += 1
        If Me.ImageIdentifier >= 32767 Then Me.ImageIdentifier = 0

        If ErrorCode = NOERR Then
            Return True
        Else
            Return False
        End If
    End Function

#Region " Sys Extractor "
    ''' <summary>
    ''' Writes an embedded resource next to the application when that file does not exist. The
    ''' resource is looked up by the full file name and then without its last four characters, so
    ''' bgapi.dll is also found as bgapi. CreateNew fails if the file appears in the meantime, and a
    ''' resource that is not found throws on B.Length; both end in a message box.
    ''' </summary>
    Private Sub ExtractFromResources(ByVal FileName As String)
        Dim FileInfo As New IO.FileInfo(IO.Path.Combine(My.Application.Info.DirectoryPath & "\", FileName))

        If FileInfo.Exists = False Then
            Try
                Dim B() As Byte

                'Den Jeweiligen Treiber aus dem Projekt extrahieren
                B = CType(My.Resources.ResourceManager.GetObject(FileName), Byte())
                If B Is Nothing Then
                    B = CType(My.Resources.ResourceManager.GetObject(FileName.Substring(0, FileName.Length - 4)), Byte())
                End If

                'In den Ordner ablegen
                With (New IO.FileStream(FileInfo.FullName, IO.FileMode.CreateNew, System.IO.FileAccess.Write))
                    .Write(B, 0, (B.Length))
                    .Flush()
                    .Close()
                End With
            Catch ex As Exception
                MsgBox("Error while creating file " & FileInfo.Name & _
                       " in the folder: " & vbCrLf & FileInfo.DirectoryName & vbCrLf & ex.Message)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same as ExtractFromResources for bgapi.dll, but through the typed resource property.
    ''' </summary>
    Private Sub CheckBaumerBgapiDll()
        Dim FileInfo As New IO.FileInfo(IO.Path.Combine(My.Application.Info.DirectoryPath & "\", "bgapi.dll"))
        Dim BArray() As Byte

        If FileInfo.Exists Then Exit Sub
        Try
            BArray = My.Resources.bgapi
            With (New IO.FileStream(FileInfo.FullName, IO.FileMode.CreateNew, System.IO.FileAccess.Write))
                .Write(BArray, 0, (BArray.Length))
                .Flush()
                .Close()
            End With
        Catch ex As Exception
            MsgBox("Error while creating file " & FileInfo.Name & _
                   " in the folder: " & vbCrLf & FileInfo.DirectoryName & vbCrLf & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Same as ExtractFromResources for img_proc.dll, but through the typed resource property.
    ''' </summary>
    Private Sub CheckBaumerImgProcDll()
        Dim FileInfo As New IO.FileInfo(IO.Path.Combine(My.Application.Info.DirectoryPath & "\", "img_proc.dll"))
        Dim BArray() As Byte

        If FileInfo.Exists Then Exit Sub
        Try

            BArray = My.Resources.img_proc
            With (New IO.FileStream(FileInfo.FullName, IO.FileMode.CreateNew, System.IO.FileAccess.Write))
                .Write(BArray, 0, (BArray.Length))
                .Flush()
                .Close()
            End With
        Catch ex As Exception
            MsgBox("Error while creating file " & FileInfo.Name & _
                   " in the folder: " & vbCrLf & FileInfo.DirectoryName & vbCrLf & ex.Message)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A plain flag for the host; the Play setter reads the separate public field ExitAktiv, not
    ''' this property.
    ''' </summary>
    Public Property ExitActive() As Boolean Implements VideoInputInterface.ExitActive
        Get
            Return Me.m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExitActive = value
        End Set
    End Property
    Public Property StartActive() As Boolean Implements VideoInputInterface.StartActive
        Get
            Return Me.m_StartActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_StartActive = value
        End Set
    End Property

#End Region

    Private m_ExitActive As Boolean
    Private m_StartActive As Boolean
    Private WithEvents fBaumerImageFormat As frmBaumerImageFormat


    ''' <summary>
    ''' Unpacks the native libraries into the application folder before any camera call can be made;
    ''' files already there are kept.
    ''' </summary>
    Public Sub New()
        ExtractFromResources("bgapi.dll")
        ExtractFromResources("img_proc.dll")
        ExtractFromResources("FxLib.dll")
        ExtractFromResources("SysInfo.dll")
        ExtractFromResources("sys_fxlib.dll")
    End Sub

    ''' <summary>
    ''' Sets the format number that ShowFormatDialog wrote into the text as "[NNN] ". A
    ''' text without "] " makes Substring throw, which the catch reports.
    ''' </summary>
    Private Sub fBaumerImageFormat_ImageFormatHasChanged(ByVal ListIndex As Integer, ByVal ListText As String) Handles fBaumerImageFormat.ImageFormatHasChanged
        Dim ErrorCode As Integer
        Dim FormatString As String

        If Me.IsConnected = False Then Exit Sub
        Try
            If ListIndex > -1 AndAlso ListText IsNot Nothing AndAlso ListText.Length > 0 Then
                ' Example: "[007] Full" gives "[007", then "007", then 7.
                FormatString = ListText.Substring(0, ListText.IndexOf("] "))
                FormatString = FormatString.Replace("[", "")

                ErrorCode = Baumer.Camera.setImageFormat(CInt(FormatString))
            End If
        Catch ex As Exception
            MessageBox.Show("Error in fBaumerImageFormat:ImageFormatHasChanged: " & ex.Message)
        End Try
    End Sub


#Region " VideoInputInterface Members "

    Private m_ClassKeyName As String = "BMR"
    Private m_ClassDescription As String = "Get the image from Baumer digital camera"
    Private m_ClassAboutInfo As String = "Northwind Devices Inc."
    Public Property ClassKeyName() As String Implements VideoInputInterface.ClassKeyName
        Get
            Return Me.m_ClassKeyName
        End Get
        Set(ByVal value As String)
            Me.m_ClassKeyName = value
        End Set
    End Property

    Public Property ClassDescription() As String Implements VideoInputInterface.ClassDescription
        Get
            Return Me.m_ClassDescription
        End Get
        Set(ByVal value As String)
            Me.m_ClassDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Returned as the live dictionary; this class adds no entries to it.
    ''' </summary>
    Private m_CommandDictionary As New Dictionary(Of String, Object)
    Public ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements VideoInputInterface.CommandDictionary
        Get
            Return Me.m_CommandDictionary
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 for every command.
    ''' </summary>
    Public Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer Implements VideoInputInterface.ReceiveCommand
        Dim Res As Integer
        Return Res
    End Function

    Private m_ClassOrdnerNumber As Integer
    Public Property ClassOrdnerNumber() As Integer Implements VideoInputInterface.ClassOrdnerNumber
        Get
            Return Me.m_ClassOrdnerNumber
        End Get
        Set(ByVal value As Integer)
            Me.m_ClassOrdnerNumber = value
        End Set
    End Property

    Public Event KeyboardKeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoInputInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements VideoInputInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoInputInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoInputInterface.MouseDownEvent
    Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoInputInterface.MouseMoveEvent
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoInputInterface.MouseUpEvent

    ''' <summary>
    ''' Filled through m_Stride by CreateBitmapArray for each frame.
    ''' </summary>
    Public Property Stride() As Integer Implements TB_Interface.clsInterfaces.VideoInputInterface.Stride
        Get
            Return Me.m_Stride
        End Get
        Set(ByVal value As Integer)
            Me.m_Stride = value
        End Set
    End Property
#End Region

#Region "Callbacks"
    '---- Callback Methods

    Public Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownExt

    End Sub

    Public Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressExt

    End Sub

    Public Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpExt

    End Sub

    Public Sub MouseDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownExt
    End Sub

    Public Sub MouseMoveExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveExt
    End Sub

    Public Sub MouseUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseUpExt
    End Sub
#End Region

#Region " IDisposable Support "
    Public Property LinkId As Integer Implements ModuleBaseDataInterface.LinkId
        Get
            Return Me.m_LinkId
        End Get
        Set(Value As Integer)
            Me.m_LinkId = Value
        End Set
    End Property
    Private m_LinkId As Integer
    Private disposedValue As Boolean = False      ' Kommt bei mehrfachem Aufruf hinzu.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            Me.Finalize()

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Member "
    ' Visual Basic fügte diesen Code hinzu, um den Kontrakt ordnungsgemäß zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region


#Region "Dongle"
    ''' <summary>
    ''' Dongle lookup keyed by the type's full name, read for each frame in MyFrameCallback and by
    ''' the Dongle property.
    ''' </summary>
    Private cDongle As New clsDongle
    Private m_StringCategory As String = ""

    ''' <summary>
    ''' Checked by the Play setter to skip waiting for a pending white balance write.
    ''' </summary>
    Public ExitAktiv As Boolean
    ''' <summary>
    ''' ColorPrecisionValue and ColorPrecisionLQ form the white balance tolerance in
    ''' CalculateImageBalance, which is 0.056 with the defaults.
    ''' </summary>
    Public ColorPrecisionValue As Single = 0.001F
    Public ColorPrecisionLQ As Single = 0.0551F
    ''' <summary>
    ''' Smoothed gray factor of the last pass, written by CalculateImageBalance.
    ''' </summary>
    Public ImageGrayFactor As Single
    ''' <summary>
    ''' Enables CalculateRgbToMinOrMax in each balancing pass.
    ''' </summary>
    Public DynamicRgbCalc As Boolean = True
    ''' <summary>
    ''' Lets CalcExposureTime set the gain from the exposure time.
    ''' </summary>
    Public AutoAmplify As Boolean = True
    ''' <summary>
    ''' Used by the frame callback both as the sampling percentage (10 means every tenth pixel) and
    ''' as the precision in the tolerance, and by CalcExposureTime to apply ImageAccelerationFactor
    ''' when below 50.
    ''' </summary>
    Public PrecisionPercent As Integer = 10
    ''' <summary>
    ''' Multiplier on the exposure-derived gain while PrecisionPercent is below 50.
    ''' </summary>
    Public ImageAccelerationFactor As Integer = 5
    ''' <summary>
    ''' Share of a channel's deviation that ChangeBaumerRgbColor applies per pass.
    ''' </summary>
    Public FaktorRgb As Single = 0.35F
    ''' <summary>
    ''' Scale for exposure steps when the image is too dark; the Single literal widened to Double is
    ''' about 0.3199999928, not exactly 0.32.
    ''' </summary>
    Public FaktorExposureIsToDark As Double = 0.32F
    ''' <summary>
    ''' Scale for exposure steps when the image is too bright, widened from Single in the same way.
    ''' </summary>
    Public FaktorExposureIsToBright As Double = 0.51F

#End Region

#Region "Dongle Functions"

    ''' <summary>
    ''' The getter asks cDongle by the type's full name. The setter ignores the assigned value,
    ''' requests a level through DongleRequest, and stores it only when it is not zero.
    ''' </summary>
    Public Property Dongle() As DongleEnum Implements ModuleBaseDataInterface.Dongle
        Get
            Return Me.cDongle.GetDongle(MyBase.ToString)
        End Get
        Set(ByVal value As DongleEnum)
            Dim NewDongle As DongleEnum = modFunctions.DongleRequest(MyBase.ToString)

            If NewDongle Then
                Me.cDongle.SetDongle(MyBase.ToString, NewDongle)
            End If
        End Set
    End Property

    Public ReadOnly Property HasOptionsDialog() As Boolean Implements GlobalInterface.HasOptionsDialog
        Get
            Return False        'Im Augenblick haben wir kein Konfigurationsdialog
        End Get
    End Property

    ''' <summary>
    ''' Returns False.
    ''' </summary>
    Public Function ShowOptionsDialog() As Boolean Implements GlobalInterface.ShowOptionsDialog
        Dim Cancel As Boolean
        Return Cancel
    End Function

    Public Property ClassAboutInfo() As String Implements ModuleBaseDataInterface.ClassAboutInfo
        Get
            Return Me.m_ClassAboutInfo
        End Get
        Set(ByVal value As String)
            Me.m_ClassAboutInfo = value
        End Set
    End Property

#End Region

End Class
