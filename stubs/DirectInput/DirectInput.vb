' Stand-in for Managed DirectX DirectInput (Microsoft.DirectX.DirectInput), which exists on Windows only.
' It offers one virtual joystick. Each Poll reads its state from the text file named by the environment
' variable DXINPUT_JOYSTICK_FILE, one "name=value" a line:
'   X, Y, Z, Rx, Ry, Rz   axes, 0..65535 (32767 is centred)
'   Slider                one or two values, 0..65535, comma separated
'   POV                   point of view in hundredths of a degree clockwise from north, -1 centred
'   Buttons               the numbers of the pressed buttons, counting from 1, comma separated
' Without the file, or for a name the file leaves out, the stick is centred and no button is pressed.
' As a real stick reports nothing else, a value that is not a number and a button the stick lacks are passed
' over, and axes and sliders are kept within 0..65535.
' Only the members that clsDxInput calls are here.
Imports System.IO

Namespace Microsoft.DirectX.DirectInput

    Public Enum DeviceType As Integer
        Joystick = 20
    End Enum

    Public Enum EnumDevicesFlags As Integer
        AllDevices = 0
    End Enum

    <Flags()>
    Public Enum ForceFeedbackStates As Integer
        ActuatorsOn = 16
        ActuatorsOff = 32
    End Enum

    Public Enum ForceFeedbackCommand As Integer
        SetActuatorsOn = 16
        SetActuatorsOff = 32
    End Enum

    Public Enum DeviceDataFormat As Integer
        Joystick
    End Enum

    ''' <summary>
    ''' Describes the one virtual joystick.
    ''' </summary>
    Public Class DeviceInstance
        Friend Shared ReadOnly Joystick As New DeviceInstance

        Public ReadOnly Property InstanceName As String = "Virtual Joystick"
        Public ReadOnly Property ProductName As String = "Virtual Joystick (file " & Device.StateFileVariable & ")"
        Public ReadOnly Property InstanceGuid As New Guid("5d3e6c2a-0d5b-4a43-9b4e-3c1f4b0a7a01")
        Public ReadOnly Property ProductGuid As New Guid("5d3e6c2a-0d5b-4a43-9b4e-3c1f4b0a7a02")
        Public ReadOnly Property FFDriverGuid As Guid = Guid.Empty
        ' HID generic desktop page, joystick usage.
        Public ReadOnly Property Usage As Integer = 4
        Public ReadOnly Property UsagePage As Integer = 1
    End Class

    ''' <summary>
    ''' The devices found, read with MoveNext and Current.
    ''' </summary>
    Public Class DeviceList
        Private ReadOnly Items As List(Of DeviceInstance)
        Private Position As Integer = -1

        Friend Sub New(ByVal Items As List(Of DeviceInstance))
            Me.Items = Items
        End Sub

        Public Function MoveNext() As Boolean
            If Position < Items.Count Then Position += 1
            Return Position < Items.Count
        End Function

        Public ReadOnly Property Current As DeviceInstance
            Get
                If Position < 0 OrElse Position >= Items.Count Then Return Nothing
                Return Items(Position)
            End Get
        End Property
    End Class

    Public NotInheritable Class Manager
        Private Sub New()
        End Sub

        Public Shared Function GetDevices(ByVal Type As DeviceType, ByVal Flags As EnumDevicesFlags) As DeviceList
            Dim Found As New List(Of DeviceInstance)
            If Type = DeviceType.Joystick Then Found.Add(DeviceInstance.Joystick)
            Return New DeviceList(Found)
        End Function
    End Class

    Public Structure DeviceCaps
        Public DeviceType As Integer
        Public ForceFeedback As Boolean
        Public FFDriverVersion As Integer
        Public FFMinTimeResolution As Integer
        Public FFSamplePeriod As Integer
        Public FirmwareRevision As Integer
        Public HardwareRevision As Integer
        Public NumberAxes As Integer
        Public NumberButtons As Integer
        Public NumberPointOfViews As Integer
    End Structure

    ''' <summary>
    ''' A reading of the stick. Velocity, acceleration and force values stay 0: the virtual stick has none.
    ''' </summary>
    Public Structure JoystickState
        Friend Const Centre As Integer = 32767
        Friend Axes() As Integer
        Friend Sliders() As Integer
        Friend Povs() As Integer
        Friend Buttons() As Byte

        Friend Shared Function Resting() As JoystickState
            Dim State As JoystickState
            State.Axes = New Integer() {Centre, Centre, Centre, Centre, Centre, Centre}
            State.Sliders = New Integer() {Centre, Centre}
            State.Povs = New Integer() {-1, -1, -1, -1}
            State.Buttons = New Byte(127) {}
            Return State
        End Function

        Private Function Axis(ByVal Index As Integer) As Integer
            If Axes Is Nothing Then Return 0
            Return Axes(Index)
        End Function

        Public ReadOnly Property X As Integer
            Get
                Return Axis(0)
            End Get
        End Property
        Public ReadOnly Property Y As Integer
            Get
                Return Axis(1)
            End Get
        End Property
        Public ReadOnly Property Z As Integer
            Get
                Return Axis(2)
            End Get
        End Property
        Public ReadOnly Property Rx As Integer
            Get
                Return Axis(3)
            End Get
        End Property
        Public ReadOnly Property Ry As Integer
            Get
                Return Axis(4)
            End Get
        End Property
        Public ReadOnly Property Rz As Integer
            Get
                Return Axis(5)
            End Get
        End Property
        Public ReadOnly Property VX As Integer
        Public ReadOnly Property VY As Integer
        Public ReadOnly Property VZ As Integer
        Public ReadOnly Property VRx As Integer
        Public ReadOnly Property VRy As Integer
        Public ReadOnly Property VRz As Integer
        Public ReadOnly Property AX As Integer
        Public ReadOnly Property AY As Integer
        Public ReadOnly Property AZ As Integer
        Public ReadOnly Property ARx As Integer
        Public ReadOnly Property ARy As Integer
        Public ReadOnly Property ARz As Integer
        Public ReadOnly Property FX As Integer
        Public ReadOnly Property FY As Integer
        Public ReadOnly Property FZ As Integer
        Public ReadOnly Property FRx As Integer
        Public ReadOnly Property FRy As Integer
        Public ReadOnly Property FRz As Integer

        Public Function GetSlider() As Integer()
            Return If(Sliders, New Integer(1) {})
        End Function
        Public Function GetVSlider() As Integer()
            Return New Integer(1) {}
        End Function
        Public Function GetASlider() As Integer()
            Return New Integer(1) {}
        End Function
        Public Function GetFSlider() As Integer()
            Return New Integer(1) {}
        End Function
        Public Function GetPointOfView() As Integer()
            Return If(Povs, New Integer() {-1, -1, -1, -1})
        End Function
        Public Function GetButtons() As Byte()
            Return If(Buttons, New Byte(127) {})
        End Function
    End Structure

    ''' <summary>
    ''' The opened virtual joystick.
    ''' </summary>
    Public Class Device
        Implements IDisposable

        Public Const StateFileVariable As String = "DXINPUT_JOYSTICK_FILE"
        Private Shared ReadOnly AxisNames As String() = {"X", "Y", "Z", "RX", "RY", "RZ"}
        Private Acquired As Boolean
        Private State As JoystickState = JoystickState.Resting()
        Private FFState As ForceFeedbackStates = ForceFeedbackStates.ActuatorsOn

        Public Sub New(ByVal DeviceGuid As Guid)
            If DeviceGuid <> DeviceInstance.Joystick.ProductGuid AndAlso DeviceGuid <> DeviceInstance.Joystick.InstanceGuid Then
                Throw New ArgumentException("No device with this GUID: " & DeviceGuid.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Fixed values in this stub: eight axes (the six named ones plus two sliders), twelve
        ''' buttons, one point of view and force feedback reported as present, whereas DirectInput
        ''' fills the caps from the device's driver. Poll drops any button number above
        ''' NumberButtons, so a button 13 in the state file never reads as pressed.
        ''' </summary>
        Public ReadOnly Property Caps As DeviceCaps
            Get
                Dim C As DeviceCaps
                C.DeviceType = DeviceType.Joystick
                C.ForceFeedback = True
                C.FFDriverVersion = 1
                C.FirmwareRevision = 1
                C.HardwareRevision = 1
                C.NumberAxes = AxisNames.Length + 2
                C.NumberButtons = 12
                C.NumberPointOfViews = 1
                Return C
            End Get
        End Property

        ''' <summary>
        ''' The virtual stick always reports in the joystick format.
        ''' </summary>
        Public Sub SetDataFormat(ByVal Format As DeviceDataFormat)
        End Sub

        Public Sub Acquire()
            Acquired = True
        End Sub

        Public Sub Unacquire()
            Acquired = False
        End Sub

        ''' <summary>
        ''' Reads the state file. Lines without "=" and unknown names are passed over.
        ''' </summary>
        Public Sub Poll()
            If Not Acquired Then Throw New InvalidOperationException("The device is not acquired.")
            Dim NewState As JoystickState = JoystickState.Resting()
            Dim FileName As String = Environment.GetEnvironmentVariable(StateFileVariable)
            If Not String.IsNullOrEmpty(FileName) AndAlso File.Exists(FileName) Then
                For Each Line As String In File.ReadAllLines(FileName)
                    Dim Parts As String() = Line.Split("="c)
                    If Parts.Length <> 2 Then Continue For
                    Dim Name As String = Parts(0).Trim.ToUpperInvariant
                    Dim Values As String() = Parts(1).Split(","c)
                    Dim Value As Integer
                    Select Case Name
                        Case "SLIDER"
                            For i As Integer = 0 To Math.Min(Values.Length, NewState.Sliders.Length) - 1
                                If Integer.TryParse(Values(i), Value) Then NewState.Sliders(i) = Math.Max(0, Math.Min(65535, Value))
                            Next
                        Case "POV"
                            If Integer.TryParse(Values(0), Value) Then NewState.Povs(0) = Value
                        Case "BUTTONS"
                            For Each Number As String In Values
                                If Integer.TryParse(Number, Value) AndAlso Value >= 1 AndAlso Value <= Caps.NumberButtons Then NewState.Buttons(Value - 1) = 128
                            Next
                        Case Else
                            Dim Index As Integer = Array.IndexOf(AxisNames, Name)
                            If Index >= 0 AndAlso Integer.TryParse(Values(0), Value) Then NewState.Axes(Index) = Math.Max(0, Math.Min(65535, Value))
                    End Select
                Next
            End If
            State = NewState
        End Sub

        Public ReadOnly Property CurrentJoystickState As JoystickState
            Get
                Return State
            End Get
        End Property

        Public ReadOnly Property ForceFeedbackState As ForceFeedbackStates
            Get
                Return FFState
            End Get
        End Property

        ''' <summary>
        ''' Only records the command, which ForceFeedbackState then returns, while DirectInput hands
        ''' it to the device's force-feedback driver; no actuator exists here. Any other command
        ''' value is passed over and the state kept.
        ''' </summary>
        Public Sub SendForceFeedbackCommand(ByVal Command As ForceFeedbackCommand)
            Select Case Command
                Case ForceFeedbackCommand.SetActuatorsOn
                    FFState = ForceFeedbackStates.ActuatorsOn
                Case ForceFeedbackCommand.SetActuatorsOff
                    FFState = ForceFeedbackStates.ActuatorsOff
            End Select
        End Sub

        ''' <summary>
        ''' Only marks the stick unacquired, so a later Poll throws; DirectInput's Dispose also
        ''' releases the underlying device.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Acquired = False
        End Sub
    End Class

End Namespace
