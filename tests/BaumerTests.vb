Imports System.Drawing
Imports System.Windows.Forms
Imports In_Baumer
Imports TB_Interface.clsInterfaces
Imports Xunit

'002 InBaumer driven as a host drives it, through the simulated camera of the BGAPI stand-in.
Public Class BaumerTests

    ''' <summary>
    ''' One frame as ImageArrayIsReady described it; Bytes is cloned from ImageByteArray inside the
    ''' handler, so the test keeps its own copy.
    ''' </summary>
    Private Class Frame
        Public Size As Size
        Public BitsPerPixel, Stride As Integer
        Public Bytes() As Byte
    End Class

    'The second frame raised after the call, so a frame taken before a change is not counted.
    Private Shared Function NextFrame(ByVal Cam As VideoInputInterface) As Frame
        Dim Got As Frame = Nothing
        Dim Count As Integer
        Dim Arrived As New Threading.ManualResetEventSlim
        Dim Handler As VideoInputInterface.ImageArrayIsReadyEventHandler =
            Sub(Id, Size, Bpp, Stride)
                Count += 1
                ' Later calls return at once, so frames after the second cannot overwrite Got
                ' before the handler is removed.
                If Count <> 2 Then Return
                Got = New Frame With {.Size = Size, .BitsPerPixel = Bpp, .Stride = Stride, .Bytes = CType(Cam.ImageByteArray.Clone, Byte())}
                Arrived.Set()
            End Sub
        AddHandler Cam.ImageArrayIsReady, Handler
        ' Waits at most 15 seconds; the handler is removed either way, and the assert then fails
        ' the test rather than return Nothing.
        Dim InTime As Boolean = Arrived.Wait(15000)
        RemoveHandler Cam.ImageArrayIsReady, Handler
        Assert.True(InTime, "no frame from the camera")
        Return Got
    End Function

    ''' <summary>
    ''' Expects the simulated camera as the only one listed and "OK" from connecting; Manual turns
    ''' auto exposure and auto white balance off before streaming.
    ''' </summary>
    Private Shared Function Connected(ByVal Manual As Boolean) As clsBaumer
        Dim Cam As New clsBaumer
        Dim Names As New List(Of String)
        Cam.GetCameras(Names)
        Assert.Equal(New String() {"Simulated camera"}, Names.ToArray)
        Assert.Equal("OK", Cam.ConnectToCamera(Names(0)))
        Cam.AutoExposure = Not Manual
        Cam.AutoWhiteBalance = Not Manual
        Cam.Play = True
        Return Cam
    End Function

    <Fact>
    Public Sub ListedCameraStreamsFramesOfTheSetFormatWithTheDemoCaption()
        Dim Cam As VideoInputInterface = Connected(False)
        Try
            Assert.True(Cam.IsConnected)
            Dim F As Frame = NextFrame(Cam)
            'The second image format the camera lists, in BGR with 24 bits.
            Assert.Equal(New Size(640, 480), F.Size)
            Assert.Equal(24, F.BitsPerPixel)
            ' 640 pixels times 3 bytes gives 1920, so rows carry no padding.
            Assert.Equal(1920, F.Stride)
            Assert.True(F.Bytes.Length >= 1920 * 480)
            'No licence key: the caption is drawn into the top rows, which the scene paints like row 100.
            Dim Row100 = F.Bytes.Skip(100 * 1920).Take(1920)
            Assert.Contains(Enumerable.Range(0, 20), Function(y) Not F.Bytes.Skip(y * 1920).Take(1920).SequenceEqual(Row100))
            'Stopped, then played again: the frames go on.
            Cam.Play = False
            Threading.Thread.Sleep(100)
            Cam.Play = True
            ' Its frame is not checked: the call only fails the test if no second frame arrives
            ' within 15 seconds.
            NextFrame(Cam)
        Finally
            Cam.Play = False
            Cam.DisconnectFromCamera()
        End Try
        Assert.False(Cam.IsConnected)
    End Sub

    <Fact>
    Public Sub FormatChosenInTheFormatDialogChangesTheFrames()
        Dim Cam As VideoInputInterface = Connected(False)
        Try
            Cam.ShowFormatDialog()
            ' Single throws unless exactly one format dialog is open once ShowFormatDialog
            ' returns.
            Dim Dialog As frmBaumerImageFormat = Application.OpenForms.OfType(Of frmBaumerImageFormat).Single
            Dim List = CType(Dialog.Controls("lstFormat"), ListBox)
            Assert.Equal(3, List.Items.Count)
            ' Format 001 at 640x480, the one streaming after connect, is preselected.
            Assert.Equal("[001] Binning 2x2 640x480", List.SelectedItem)
            List.SelectedIndex = 0
            CType(Dialog.Controls("btnOk"), Button).PerformClick()
            Assert.False(Dialog.Visible)
            Dim F As Frame = NextFrame(Cam)
            Assert.Equal(New Size(1280, 960), F.Size)
            Assert.Equal(3840, F.Stride)
            'The format number in the chosen text is set, not its place in the list.
            Cam.ShowFormatDialog()
            ' Dialog is still the first instance, so ShowFormatDialog must show that same form
            ' again; OK then applies format 002, giving 320x240, not the 1280x960 that index 0
            ' gave before.
            Dialog.RefresImageFormatList(New List(Of String) From {"[002] Binning 4x4 320x240"}, 0)
            CType(Dialog.Controls("btnOk"), Button).PerformClick()
            Assert.Equal(New Size(320, 240), NextFrame(Cam).Size)
        Finally
            Cam.Play = False
            Cam.DisconnectFromCamera()
        End Try
    End Sub

    <Fact>
    Public Sub DemoWindowShowsFramesAndNeedsInitFirst()
        Dim Demo As New frmDemo
        Demo.Show()
        Try
            'Start and stop before Init: nothing happens; then Init and Start.
            For Each Name As String In {"Button2", "Button3", "Button1", "Button2"}
                CType(Demo.Controls(Name), Button).PerformClick()
            Next
            Dim Picture = CType(Demo.Controls("PictureBox1"), PictureBox)
            ' Pump processes this thread's window messages while it waits, up to its default 5
            ' seconds.
            Assert.True(TestPump.Pump(Function() Picture.Image IsNot Nothing), "no frame in the demo window")
        Finally
            Demo.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GainAndExposureAreKeptInTheCamerasRange()
        Dim Cam As clsBaumer = Connected(True)
        Try
            Dim Before As Double = NextFrame(Cam).Bytes.Average(Function(b) CInt(b))
            Cam.Amplify = 1000
            ' 1000 is asked, 10 is read back: the gain is held at the camera's top value.
            Assert.Equal(10.0F, Cam.Amplify)
            ' The mean must rise by more than 50 of 255 in the next frame.
            Assert.True(NextFrame(Cam).Bytes.Average(Function(b) CInt(b)) > Before + 50, "the higher gain does not reach the frames")
            ' Exposure is held at both ends: far too long gives 5000, a negative time gives 0.02.
            Cam.ExposureTime = 10000000
            Assert.Equal(5000.0F, Cam.ExposureTime)
            Cam.ExposureTime = -5
            Assert.Equal(0.02F, Cam.ExposureTime)
        Finally
            Cam.Play = False
            Cam.DisconnectFromCamera()
        End Try
    End Sub

End Class
