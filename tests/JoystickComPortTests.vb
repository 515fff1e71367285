Imports Xunit
Imports ComPort

Public Class JoystickComPortTests

    Private Const StateFileVariable As String = "DXINPUT_JOYSTICK_FILE"

    'Runs Body while the joystick reads its state from a file that starts with Lines.
    Private Shared Sub WithStickFile(ByVal Lines As String(), ByVal Body As Action(Of String))
        Dim StateFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(StateFile, Lines)
        Environment.SetEnvironmentVariable(StateFileVariable, StateFile)
        Try
            Body(StateFile)
        Finally
            Environment.SetEnvironmentVariable(StateFileVariable, Nothing)
            IO.File.Delete(StateFile)
        End Try
    End Sub

    <Fact>
    Public Sub JoystickEventsCarryTheStickFilesAxesButtonsAndPointOfView()
        WithStickFile({"X=1000", "Y=2000", "Z=3000", "Rz=4000", "Slider=5000", "POV=9000", "Buttons=2,12"},
            Sub(StateFile)
                Dim Dx As New DxInput.clsDxInput
                Dim Events As Integer = 0
                AddHandler Dx.OnJoystickEvent, Sub() Events += 1
                Dx.AllocateDevice()
                Assert.True(Dx.IsAllocated)
                Assert.Contains("NumberButtons: 12", Dx.PropertyList)
                Assert.True(Pump(Function() Events > 0))
                Assert.Equal({1000, 2000, 3000, 4000, 5000, 9000}, {Dx.X, Dx.Y, Dx.Z, Dx.Rz, Dx.GetSlider()(0), Dx.GetPointOfView()(0)})
                Assert.Equal({0, 128, 0, 128}, {Dx.GetButtons()(0), Dx.GetButtons()(1), Dx.GetButtons()(10), Dx.GetButtons()(11)})
                'A changed file is read on the next poll; what it leaves out is centred and released.
                IO.File.WriteAllLines(StateFile, {"X=65535"})
                Assert.True(Pump(Function() Dx.X = 65535))
                Assert.Equal({32767, -1}, {Dx.Y, Dx.GetPointOfView()(0)})
                Assert.DoesNotContain(Dx.GetButtons(), Function(b) b <> 0)
                'What a real stick cannot report is passed over: a value that is no number, a button it lacks; axes
                'and sliders stay within 0..65535.
                IO.File.WriteAllLines(StateFile, {"X=abc", "Y=70000", "Z=", "Slider=-5", "Buttons=0,3,13"})
                Assert.True(Pump(Function() Dx.Y = 65535))
                Assert.Equal({32767, 32767, 0}, {Dx.X, Dx.Z, Dx.GetSlider()(0)})
                Assert.Equal({128, 128}, {Dx.GetButtons()(2), Dx.GetButtons().Sum(Function(b) CInt(b))})
                Dx.UnAllocateDevice()
                Assert.False(Dx.IsAllocated)
                'A stick that can no longer be read (its file held by another) is released, not a fault on every poll.
                Dx.AllocateDevice()
                Using Held As New IO.FileStream(StateFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                    Assert.True(Pump(Function() Not Dx.IsAllocated))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub RequestsQueueTheTmcCommandsAndKeepTheNewestValue()
        Dim Com As New clsComPort
        'No send thread runs while ExitActive is set, so the queue stays as built.
        Com.ExitActive = True
        Dim Sent As New List(Of String)
        AddHandler Com.SendDataEvent, Sub(Text) Sent.Add(Text)
        Dim Motor As New clsComPort.TmcStructure(clsComPort.TmcTypeEnum.Motor, 1, 0)
        Motor.ValCurrent = 1600
        Com.ComRequest(Motor, clsComPort.DataRequestEnum.SetCurrentValue)
        Assert.True(Motor.IsInitialized)
        Assert.Equal({"[ID=0]T1V1" & vbCr & "[PAUSE=20][/ID=0]", "[ID=0]T1P[PAUSE=80][/ID=0]", "[ID=0]T1G1600" & vbCr & "[PAUSE=20][/ID=0]"}, Sent)
        Dim Lamp As New clsComPort.TmcStructure(clsComPort.TmcTypeEnum.Lamp, 1, 1)
        Lamp.ValCurrent = 50
        Com.ComRequest(Lamp, clsComPort.DataRequestEnum.SetCurrentValue)
        Com.ComRequest(New clsComPort.TmcStructure(), clsComPort.DataRequestEnum.GetVersion)
        Com.ComRequest(New clsComPort.TmcStructure(), clsComPort.DataRequestEnum.GetState)
        'A lamp gets no speed or lock command: a T command would reach the motor of the same index.
        Assert.Equal({"[ID=1]L150" & vbCr & "[PAUSE=20][/ID=1]", "Q", "S[PAUSE=100]"}, Sent.Skip(3))
        Sent.Clear()
        For Each Value As Integer In {100, 200}
            Motor.ValCurrent = Value
            Com.ComRequest(Motor, clsComPort.DataRequestEnum.SetCurrentValue)
        Next
        Lamp.ValCurrent = 60
        Com.ComRequest(Lamp, clsComPort.DataRequestEnum.SetCurrentValue)
        Assert.Equal({"[ID=0]T1G100" & vbCr & "[PAUSE=20][/ID=0]", "[ID=0]T1G200" & vbCr & "[PAUSE=20][/ID=0]", "[ID=1]L160" & vbCr & "[PAUSE=20][/ID=1]"}, Sent)

        'The send thread reports the whole queue first: only the two newest copies of a device's command are left.
        Dim Buffer As String = Nothing
        AddHandler Com.SendBufferDataEvent, Sub(Text) If Buffer Is Nothing Then Buffer = Text
        Com.ExitActive = False
        Com.SendData("")
        Assert.True(Pump(Function() Buffer IsNot Nothing))
        Com.ExitActive = True
        Assert.Equal("[ID=0]T1V1" & vbCr & "[PAUSE=20][/ID=0][ID=0]T1P[PAUSE=80][/ID=0][ID=1]L150" & vbCr & "[PAUSE=20][/ID=1]QS[PAUSE=100]" &
                     "[ID=0]T1G100" & vbCr & "[PAUSE=20][/ID=0][ID=0]T1G200" & vbCr & "[PAUSE=20][/ID=0][ID=1]L160" & vbCr & "[PAUSE=20][/ID=1]", Buffer)
    End Sub

    <Fact>
    Public Sub CommandsQueuedWhileTheSendThreadTrimsTheBufferAreKept()
        Dim Com As New clsComPort
        'The send thread reports the whole queue first, then what is left after each character it takes:
        'what is left and what was taken make up all that was queued.
        Dim Reports As Integer = 0, Total As Integer = 0
        AddHandler Com.SendBufferDataEvent, Sub(Text)
                                                Total = Text.Length + Reports
                                                Reports += 1
                                            End Sub
        Com.SendData(New String("A"c, 20000))
        Dim Queued As Integer = 0
        Dim Until As DateTime = Now.AddMilliseconds(300)
        Do While Now < Until
            Com.SendData("Q")
            Queued += 1
        Loop
        Dim Seen As Integer = Reports
        Assert.True(Pump(Function() Reports > Seen + 1))
        Com.ExitActive = True
        Assert.Equal(20000 + Queued, Total)
    End Sub

    <Fact>
    Public Sub SearchWithoutAdapterEndsWithoutConnection()
        Dim Com As New clsComPort
        Com.Connect = True
        Assert.Equal(clsComPort.ConnectionStateEnum.Connecting, Com.Connection)
        Assert.True(Pump(Function() Com.Connection <> clsComPort.ConnectionStateEnum.Connecting, 10000))
        Assert.Contains(Com.Connection, {clsComPort.ConnectionStateEnum.Disabled, clsComPort.ConnectionStateEnum.Disconnected})
        Assert.False(Com.Connect)
    End Sub

    <Fact>
    Public Sub DemoSlidersByHandAndByStickQueueTheirCommands()
        WithStickFile({"Y=49151", "Z=65535"},
            Sub(StateFile)
                Dim Demo As New ComPort.frmDemo
                Try
                    Demo.Show()
                    Dim Find = Function(Name As String) Demo.Controls.Find(Name, True)(0)
                    DirectCast(Find("chkHistory"), CheckBox).Checked = True
                    DirectCast(Find("btnInit"), Button).PerformClick()
                    Dim Sliders = Find("gbTmcs").Controls.OfType(Of TrackBar)().ToList
                    Assert.Equal(3, Sliders.Count)
                    Dim History As Control = Find("rtbSendHistory")
                    Sliders(1).Value = 1000
                    Assert.Contains("[ID=1]T3G1000", History.Text)
                    'Stick Y drives the first motor: 49151 of 65535 is three quarters of 3200.
                    DirectCast(Find("chkJoyStick"), CheckBox).Checked = True
                    Assert.True(Pump(Function() History.Text.Contains("[ID=0]T1G2400")), History.Text)
                Finally
                    Demo.Close()
                End Try
            End Sub)
    End Sub

End Class
