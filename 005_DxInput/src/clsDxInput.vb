' Wraps the first DirectInput joystick found on the system and samples it on a Windows Forms
' timer, so readings and events arrive on the thread that runs that timer's message loop.
' AllocateDevice opens and acquires the device and starts TimerUpdate. Each tick polls the device,
' stores the state in m_JoystickData and raises OnJoystickEvent, and the axis properties and Get
' functions then read that stored state. Movement keeps polling at 60 ms and restarts
' TimerNoSignal, whose 30 s tick drops polling to once a second. UnAllocateDevice, called by the
' user of the class or by a failed poll, stops both timers and releases the device.
Imports System.Threading
Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectInput


Public Class clsDxInput
    Dim DevInfoJoystick As DeviceInstance
    WithEvents TimerUpdate As System.Windows.Forms.Timer
    Dim m_PropertyList As List(Of String)
    Dim DevJoystick As Device
    WithEvents TimerNoSignal As System.Windows.Forms.Timer
    ''' <summary>
    ''' Snapshot from the last successful poll. Every axis property and Get function returns from
    ''' it, so values change only on ticks and keep the last reading after the device is released.
    ''' </summary>
    Dim m_JoystickData As JoystickState
    ''' <summary>
    ''' Set to 65535 (UShort.MaxValue) each time a device opens successfully, and 0 before that.
    ''' </summary>
    Public MaxValue As Long
    ''' <summary>
    ''' Raised once per TimerUpdate tick after m_JoystickData is refreshed, so handlers can read the
    ''' properties directly. It carries no arguments.
    ''' </summary>
    Event OnJoystickEvent()

    ''' <summary>
    ''' Axis values from the previous tick, starting at 0, so a first reading with any nonzero X, Y
    ''' or Z counts as movement.
    ''' </summary>
    Dim OldX As Integer
    Dim OldY As Integer
    Dim OldZ As Integer
    ''' <summary>
    ''' Point-of-view array from the previous comparison. It starts as Nothing, so the first tick
    ''' that reads it only stores it.
    ''' </summary>
    Dim OldPointOfView() As Integer


    ''' <summary>
    ''' These return the arrays of the last stored state. Call them from the OnJoystickEvent handler
    ''' to see that tick's values.
    ''' </summary>
    Public Function GetASlider() As Integer()
        Return Me.m_JoystickData.GetASlider
    End Function
    Public Function GetButtons() As Byte()
        Return Me.m_JoystickData.GetButtons
    End Function
    Public Function GetFSlider() As Integer()
        Return Me.m_JoystickData.GetFSlider
    End Function
    Public Function GetPointOfView() As Integer()
        Return Me.m_JoystickData.GetPointOfView
    End Function
    Public Function GetSlider() As Integer()
        Return Me.m_JoystickData.GetSlider
    End Function
    Public Function GetVSlider() As Integer()
        Return Me.m_JoystickData.GetVSlider
    End Function

    ''' <summary>
    ''' Each axis property reads the matching field of the last stored state and never polls the
    ''' device itself.
    ''' </summary>
    Public ReadOnly Property ARx() As Integer
        Get
            Return m_JoystickData.ARx
        End Get
    End Property
    Public ReadOnly Property ARy() As Integer
        Get
            Return m_JoystickData.ARy
        End Get
    End Property
    Public ReadOnly Property ARz() As Integer
        Get
            Return m_JoystickData.ARz
        End Get
    End Property
    Public ReadOnly Property AX() As Integer
        Get
            Return m_JoystickData.AX
        End Get
    End Property
    Public ReadOnly Property AY() As Integer
        Get
            Return m_JoystickData.AY
        End Get
    End Property
    Public ReadOnly Property AZ() As Integer
        Get
            Return m_JoystickData.AZ
        End Get
    End Property
    Public ReadOnly Property FRx() As Integer
        Get
            Return m_JoystickData.FRx
        End Get
    End Property
    Public ReadOnly Property FRy() As Integer
        Get
            Return m_JoystickData.FRy
        End Get
    End Property
    Public ReadOnly Property FRz() As Integer
        Get
            Return m_JoystickData.FRz
        End Get
    End Property
    Public ReadOnly Property FX() As Integer
        Get
            Return m_JoystickData.FX
        End Get
    End Property
    Public ReadOnly Property FY() As Integer
        Get
            Return m_JoystickData.FY
        End Get
    End Property
    Public ReadOnly Property FZ() As Integer
        Get
            Return m_JoystickData.FZ
        End Get
    End Property
    Public ReadOnly Property Rx() As Integer
        Get
            Return m_JoystickData.Rx
        End Get
    End Property
    Public ReadOnly Property Ry() As Integer
        Get
            Return m_JoystickData.Ry
        End Get
    End Property
    Public ReadOnly Property Rz() As Integer
        Get
            Return m_JoystickData.Rz
        End Get
    End Property
    Public ReadOnly Property VRx() As Integer
        Get
            Return m_JoystickData.VRx
        End Get
    End Property
    Public ReadOnly Property VRy() As Integer
        Get
            Return m_JoystickData.VRy
        End Get
    End Property
    Public ReadOnly Property VRz() As Integer
        Get
            Return m_JoystickData.VRz
        End Get
    End Property
    Public ReadOnly Property VX() As Integer
        Get
            Return m_JoystickData.VX
        End Get
    End Property
    Public ReadOnly Property VY() As Integer
        Get
            Return m_JoystickData.VY
        End Get
    End Property
    Public ReadOnly Property VZ() As Integer
        Get
            Return m_JoystickData.VZ
        End Get
    End Property
    Public ReadOnly Property X() As Integer
        Get
            Return m_JoystickData.X
        End Get
    End Property
    Public ReadOnly Property Y() As Integer
        Get
            Return m_JoystickData.Y
        End Get
    End Property
    Public ReadOnly Property Z() As Integer
        Get
            Return m_JoystickData.Z
        End Get
    End Property

    ''' <summary>
    ''' This follows the update timer, so it is False before allocation, after a failed open, once
    ''' the stick can no longer be read, and after UnAllocateDevice.
    ''' </summary>
    Public ReadOnly Property IsAllocated() As Boolean
        Get
            Return TimerUpdate.Enabled
        End Get
    End Property


    ''' <summary>
    ''' AllocateDevice replaces this list on each call, with an empty list when no joystick is
    ''' found, so a list taken earlier keeps describing the earlier device.
    ''' </summary>
    Public Property PropertyList() As List(Of String)
        Get
            Return Me.m_PropertyList
        End Get
        Set(ByVal value As List(Of String))
            Me.m_PropertyList = value
        End Set
    End Property


    Public Sub UnAllocateDevice()
        ' The timers are stopped first so no tick polls the device while it is being disposed. The
        ' Nothing check below also makes a second call harmless.
        Me.TimerNoSignal.Enabled = False
        Me.TimerUpdate.Enabled = False
        If Not Me.DevJoystick Is Nothing Then
            ' Unacquire failures are swallowed so that Dispose and the reset to Nothing still run.
            ' TimerUpdate_Tick and ForceFeedback rely on Nothing to do nothing.
            Try
                Me.DevJoystick.Unacquire()
            Catch ex As Exception
            End Try
            Me.DevJoystick.Dispose()
            Me.DevJoystick = Nothing
        End If
    End Sub
    Public Sub AllocateDevice()
        Dim deviceList As DeviceList = Manager.GetDevices(DeviceType.Joystick, EnumDevicesFlags.AllDevices)
        Dim ok As Boolean

        ' A device opened before is released first.
        UnAllocateDevice()
        ' Only the first enumerated joystick is used. Without one the object stays unallocated.
        If Not deviceList.MoveNext() Then
            Me.m_PropertyList = New List(Of String)
            Exit Sub
        End If
        DevInfoJoystick = deviceList.Current

        ' These seven lines come from the enumeration entry, so they are present even if the
        ' device cannot be opened below.
        Me.m_PropertyList = New List(Of String)
        Me.m_PropertyList.Add("Instance Name: " & DevInfoJoystick.InstanceName)
        Me.m_PropertyList.Add("Instance GUID: " & DevInfoJoystick.InstanceGuid.ToString)
        Me.m_PropertyList.Add("Product name: " & DevInfoJoystick.ProductName)
        Me.m_PropertyList.Add("Product GUID: " & DevInfoJoystick.ProductGuid.ToString)
        Me.m_PropertyList.Add("Force Driver GUID: " & DevInfoJoystick.FFDriverGuid.ToString)
        Me.m_PropertyList.Add("Usage: " & DevInfoJoystick.Usage)
        Me.m_PropertyList.Add("Usage page: " & DevInfoJoystick.UsagePage)


        ' ok stays False when both constructors throw. The capability lines are then skipped, the
        ' timer stays off and IsAllocated reports False.
        Try
            '  Try with the Product GUID
            DevJoystick = New Device(DevInfoJoystick.ProductGuid)
            ok = True
        Catch ex As Exception
            Try
                '  Try with the Instance GUID
                DevJoystick = New Device(DevInfoJoystick.InstanceGuid)
                ok = True
            Catch ex2 As Exception
            End Try
        End Try
        If ok Then
            Me.m_PropertyList.Add("device type: " & Me.DevJoystick.Caps.DeviceType)
            Me.m_PropertyList.Add("ForceFeedback: " & Me.DevJoystick.Caps.ForceFeedback)
            Me.m_PropertyList.Add("DriverVersion: " & Me.DevJoystick.Caps.FFDriverVersion)
            Me.m_PropertyList.Add("TimeResolution: " & Me.DevJoystick.Caps.FFMinTimeResolution)
            Me.m_PropertyList.Add("SamplePeriod: " & Me.DevJoystick.Caps.FFSamplePeriod)
            Me.m_PropertyList.Add("FirmwareRevision: " & Me.DevJoystick.Caps.FirmwareRevision)
            Me.m_PropertyList.Add("HardwareRevision: " & Me.DevJoystick.Caps.HardwareRevision)
            Me.m_PropertyList.Add("NumberAxes: " & Me.DevJoystick.Caps.NumberAxes)
            Me.m_PropertyList.Add("NumberButtons: " & Me.DevJoystick.Caps.NumberButtons)
            Me.m_PropertyList.Add("NumberPointOfViews: " & Me.DevJoystick.Caps.NumberPointOfViews)

            ' The device is acquired before the timer starts, because every tick polls it. It
            ' reports in the joystick format, which must be set before it is acquired.
            Me.DevJoystick.SetDataFormat(DeviceDataFormat.Joystick)
            ' Exceptions from SetDataFormat or Acquire are not caught here and reach the caller
            ' before the timer is enabled.
            Me.DevJoystick.Acquire()
            Me.MaxValue = UShort.MaxValue
            ' The interval is not reset here, so after a reallocation, polling keeps the rate the
            ' last session ended with (60 or 1000 ms) until the stick moves.
            Me.TimerUpdate.Enabled = True
        End If
    End Sub
    Private Sub TimerUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUpdate.Tick
        If Me.DevJoystick Is Nothing Then
            Exit Sub
        End If
        Dim JoystickState As JoystickState
        Dim Moved As Boolean
        Dim positionNow As Integer
        Dim ArrPoV() As Integer = Nothing


        Try
            Me.DevJoystick.Poll()
            JoystickState = Me.DevJoystick.CurrentJoystickState
        Catch ex As Exception
            ' The stick was unplugged or can no longer be read: it is released.
            UnAllocateDevice()
            Exit Sub
        End Try

        Moved = False

        ' Moved is False here, so this block always runs. The point-of-view block below runs only
        ' when X, Y and Z were unchanged, so OldPointOfView is refreshed only on those ticks.
        If Not Moved Then
            '   This is the most often changed entries
            If Me.OldX <> JoystickState.X Or Me.OldY <> JoystickState.Y Or OldZ <> JoystickState.Z Then
                Moved = True
            End If
            Me.OldX = JoystickState.X
            Me.OldY = JoystickState.Y
            Me.OldZ = JoystickState.Z

        End If

        If Not Moved Then
            ' Failures while reading or comparing are swallowed, leaving Moved False for this
            ' tick. ArrPoV is stored below only if it was read.
            Try
                ArrPoV = JoystickState.GetPointOfView
                ' The arrays are compared only when both exist and have the same length. On the
                ' first read, or after a length change, no movement is reported and the new array
                ' is just stored. Example: old {0} and new {9000} set Moved.
                If Not ArrPoV Is Nothing AndAlso Not Me.OldPointOfView Is Nothing AndAlso ArrPoV.Length = Me.OldPointOfView.Length Then
                    For positionNow = 0 To ArrPoV.Length - 1
                        If Me.OldPointOfView.Length >= positionNow Then
                            If ArrPoV(positionNow) <> Me.OldPointOfView(positionNow) Then
                                Moved = True
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            If Not ArrPoV Is Nothing Then
                ' OldPointOfView keeps the last point-of-view array for the next comparison.
                Me.OldPointOfView = ArrPoV
            End If

        End If


        If Moved Then
            ' Any movement returns polling to 60 ms, the rate set in New.
            If Me.TimerUpdate.Interval <> 60 Then
                Me.TimerUpdate.Interval = 60
            End If
            ' Disabling then enabling restarts TimerNoSignal's 30000 ms countdown, so the slowdown
            ' happens only after 30 s without any movement.
            Me.TimerNoSignal.Enabled = False
            Me.TimerNoSignal.Enabled = True
        End If
        ' The state is stored on every successful poll, moved or not. A failed poll left the
        ' method above, so the previous state stays.
        Me.m_JoystickData = JoystickState
        ' This is raised on every tick, changed or not. Moved only chooses the poll rate.
        RaiseEvent OnJoystickEvent()
    End Sub
    ''' <summary>
    ''' Active sends SetActuatorsOn, otherwise SetActuatorsOff. It does nothing without an open
    ''' device, and errors from the command are not caught here.
    ''' </summary>
    Public Sub ForceFeedback(ByVal Active As Boolean)
        If Me.DevJoystick Is Nothing Then
            Exit Sub
        End If
        Dim ForceFeedBackState As ForceFeedbackStates
        ForceFeedBackState = Me.DevJoystick.ForceFeedbackState

        If Active Then
            Me.DevJoystick.SendForceFeedbackCommand(ForceFeedbackCommand.SetActuatorsOn)
        Else
            Me.DevJoystick.SendForceFeedbackCommand(ForceFeedbackCommand.SetActuatorsOff)
        End If

    End Sub


    ''' <summary>
    ''' TimerNoSignal keeps running after it fires, so it sets 1000 again every 30 s until movement
    ''' restarts it or UnAllocateDevice stops it.
    ''' </summary>
    Private Sub TimerNoSignal_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerNoSignal.Tick

        '   After a period of no movement, we will slow down the updates
        Me.TimerUpdate.Interval = 1000
    End Sub

    ''' <summary>
    ''' Both timers are created disabled. Polling starts only through AllocateDevice, at 60 ms, and
    ''' the no-movement window is 30000 ms.
    ''' </summary>
    Public Sub New()
        Me.TimerUpdate = New System.Windows.Forms.Timer
        Me.TimerNoSignal = New System.Windows.Forms.Timer
        Me.TimerUpdate.Interval = 60
        Me.TimerNoSignal.Interval = 30000
    End Sub
End Class
