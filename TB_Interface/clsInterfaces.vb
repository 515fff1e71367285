'The interfaces that the host and the plug-in parts share.
Public Class clsInterfaces

    'Licence level of a part; 0 is no answer, 1 and lower is the demo level.
    Public Enum DongleEnum
        None = 0
        FalseOrNoAnswer = 0
        Demo = 1
        HightLightRed = 2
        TestbildGenerator = 3
    End Enum

    'Base data of every part.
    Public Interface ModuleBaseDataInterface
        Inherits IDisposable
        Property ClassKeyName() As String
        Property ClassDescription() As String
        Property ClassOrdnerNumber() As Integer
        Property ClassAboutInfo() As String
        Property ExitActive() As Boolean
        Property StartActive() As Boolean
        Property LinkId() As Integer
        Property Dongle() As DongleEnum
    End Interface

    'Commands, icon and dialogs of every part.
    Public Interface GlobalInterface
        Inherits ModuleBaseDataInterface
        Event SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object)
        ReadOnly Property CommandDictionary() As Dictionary(Of String, Object)
        Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer
        ReadOnly Property ClassIcon48x48() As Bitmap
        Function AdditionalModulFunction(ByRef VariantData As Object) As Object
        ReadOnly Property HasOptionsDialog() As Boolean
        Function ShowOptionsDialog() As Boolean
        Property ImageNeeded() As Boolean
    End Interface

    'Mouse and keys on the picture: the host calls the *Ext methods, the part may raise the events.
    Public Interface MouseKeyOutInterface
        Event KeyboardKeyDownEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
        Event KeyboardKeyPressEvent(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Event KeyboardKeyUpEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
        Event MouseDownEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
        Event MouseMoveEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
        Event MouseUpEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
        Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As KeyEventArgs)
        Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As KeyEventArgs)
        Sub MouseDownExt(ByVal sender As Object, ByVal e As MouseEventArgs)
        Sub MouseMoveExt(ByVal sender As Object, ByVal e As MouseEventArgs)
        Sub MouseUpExt(ByVal sender As Object, ByVal e As MouseEventArgs)
    End Interface

    'A part that works on every frame and draws on its Graphics.
    Public Interface VideoDspInterface
        Inherits GlobalInterface, MouseKeyOutInterface
        Function CalcDsp(ByVal SrcBitmap As Bitmap, ByRef gr As Graphics) As Integer
    End Interface

    'A part that delivers frames as a byte array.
    Public Interface VideoInputInterface
        Inherits GlobalInterface, MouseKeyOutInterface
        Event ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer)
        Event PlayStateHasChanged(ByVal NewPlayState As Boolean)
        ReadOnly Property HasInputDialog() As Boolean
        ReadOnly Property HasFormatDialog() As Boolean
        ReadOnly Property IsConnected() As Boolean
        ReadOnly Property GrabTime() As Integer
        Property ImageSize() As Size
        Property BitsPerPixel() As Integer
        Property FrameRateTime() As Integer
        Property Stride() As Integer
        Property ImageByteArray() As Byte()
        Property Play() As Boolean
        Sub GetCameras(ByRef L As List(Of String))
        Function DisconnectFromCamera() As Integer
        Function ConnectToCamera(ByVal CameraName As String) As String
        Function ShowInputDialog() As Boolean
        Function ShowFormatDialog() As Boolean
    End Interface

    'A part that takes every shown frame.
    Public Interface VideoOutputInterface
        Inherits GlobalInterface, MouseKeyOutInterface
        Function CalcOutput(ByRef DstBitmap As Bitmap, ByVal ImageClientSize As Size, ByRef PaintOnExternalObject As Boolean) As Integer
        ReadOnly Property DisplayTime() As Integer
    End Interface

    'A part that is input and output at once.
    Public Interface ComplexInOutInterface
        Property Dongle() As DongleEnum
    End Interface

    'The licence levels that the parts were given, by the parts' class names.
    Public Class clsDongle
        Private Shared ReadOnly Levels As New Dictionary(Of String, DongleEnum)

        Public Function GetDongle(ByVal Key As String) As DongleEnum
            SyncLock Levels
                If Levels.ContainsKey(Key) Then Return Levels(Key)
            End SyncLock
            Return DongleEnum.None
        End Function

        Public Sub SetDongle(ByVal Key As String, ByVal Value As DongleEnum)
            SyncLock Levels
                Levels(Key) = Value
            End SyncLock
        End Sub
    End Class

End Class
