Imports System.Reflection
Imports TB_Interface.clsInterfaces
Imports In_Mobotix
Imports Xunit

Public Class MobotixTests

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    'Mono's WebBrowser loads no page, so the camera picture is placed by hand: at Region on the screen.
    Friend Shared Sub SetPicture(ByVal Format As frmFormat, ByVal Region As Rectangle)
        DirectCast(GetType(frmFormat).GetProperty("TimerResize", Hidden).GetValue(Format), Timer).Enabled = False
        GetType(frmFormat).GetField("ImageRectangle", Hidden).SetValue(Format, Region)
        GetType(frmFormat).GetField("m_IsReady", Hidden).SetValue(Format, True)
    End Sub

    Friend Shared Function FormatOf(ByVal Mob As clsMobotix) As frmFormat
        Return DirectCast(GetType(clsMobotix).GetField("_fFormat", Hidden).GetValue(Mob), frmFormat)
    End Function

    <Fact>
    Public Sub TypedAddressIsConnectedAndThePictureIsGrabbedAsFrames()
        Dim Mob As New clsMobotix
        Dim Input As VideoInputInterface = Mob
        Dim Red As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                                  .Location = New Point(1150, 900), .Size = New Size(60, 40), .BackColor = Color.Red, .ShowInTaskbar = False}
        Try
            'As a user: the input dialog takes an address of this machine, the format dialog opens.
            Input.ShowInputDialog()
            Dim fInput As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) TypeOf f Is frmInput)
            fInput.Controls.Find("txtUrl", True)(0).Text = "http://127.0.0.1:9/cam"
            DirectCast(fInput.Controls.Find("btnApply", True)(0), Button).PerformClick()
            Dim Cameras As New List(Of String)
            Input.GetCameras(Cameras)
            Assert.Equal({"http://127.0.0.1:9/cam"}, Cameras)
            Assert.Equal("OK", Input.ConnectToCamera(Cameras(0)))
            Input.ShowFormatDialog()
            Assert.True(FormatOf(Mob).Visible AndAlso FormatOf(Mob).Left >= 0)
            Red.Show()
            Dim Painted As Date = Now.AddMilliseconds(300)
            Pump(Function() Now > Painted)

            SetPicture(FormatOf(Mob), New Rectangle(1160, 910, 30, 20))
            Dim Frames As New List(Of Object())
            AddHandler Input.ImageArrayIsReady, Sub(Id, Size, Bits, Stride) Frames.Add({Id, Size, Bits, Stride})
            Input.FrameRateTime = 100
            Input.Play = True
            Assert.True(Input.IsConnected)
            Pump(Function() Frames.Count > 0)
            Input.Play = False

            Assert.Equal(New Object() {1, New Size(30, 20), 24, 92}, Frames(0))
            Assert.Equal(92 * 20, Input.ImageByteArray.Length)
            Assert.Equal(New Byte() {0, 0, 255}, Input.ImageByteArray.Take(3).ToArray)
            Input.DisconnectFromCamera()
            Assert.False(FormatOf(Mob).IsReady)
        Finally
            Red.Close()
            Input.ExitActive = True
            FormatOf(Mob).Close()
            Input.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CameraUrlPutsTheCredentialsIntoTheAddress()
        Assert.Equal("http://user:secret@127.0.0.1:9/cam", frmFormat.CameraUrl("http://127.0.0.1:9/cam", "user", "secret"))
        Assert.Equal("http://user:secret@127.0.0.1:9/live", frmFormat.CameraUrl("127.0.0.1:9/live", "user", "secret"))
        Assert.Equal("http://127.0.0.1:9/cam", frmFormat.CameraUrl("http://127.0.0.1:9/cam", "", "secret"))
        Assert.Equal("http://127.0.0.1:9/live", frmFormat.CameraUrl("127.0.0.1:9/live", "", ""))
    End Sub

    <Fact>
    Public Sub IsReadyOnlyWithAPictureAndNeitherGrabbingNorExiting()
        Using Format As New frmFormat
            Assert.False(Format.IsReady)
            Assert.Null(Format.GrabImage())
            SetPicture(Format, New Rectangle(0, 0, 8, 8))
            Assert.True(Format.IsReady)
            GetType(frmFormat).GetField("m_GrabIsActive", Hidden).SetValue(Format, True)
            Assert.False(Format.IsReady)
            GetType(frmFormat).GetField("m_GrabIsActive", Hidden).SetValue(Format, False)
            Format.ExitActive = True
            Assert.False(Format.IsReady)
            Format.ExitActive = False
            'An empty address ends the link.
            Format.SetUrl("", "", "")
            Assert.False(Format.IsReady)
        End Using
    End Sub

    <Fact>
    Public Sub AdditionalModulFunctionSetsThePositionAndClicksThere()
        Dim Mob As New clsMobotix
        Try
            Assert.Equal(False, Mob.AdditionalModulFunction("ImageMousePosition|12.5;40"))
            Assert.Equal(New PointF(12.5, 40), Mob.ImageMousePosition)
            'A value without ";" ends the list; the entry before it is kept.
            Mob.AdditionalModulFunction(New List(Of String) From {"Other|1", "ImageMousePosition|3;4", "ImageMousePosition|7", "ImageMousePosition|5;5"})
            Assert.Equal(New PointF(3, 4), Mob.ImageMousePosition)

            'A click is sent only where a picture was found, at the position inside it.
            Cursor.Position = New Point(1, 1)
            Mob.AdditionalModulFunction("ImageMouseClick|1")
            Assert.Equal(New Point(1, 1), Cursor.Position)
            SetPicture(FormatOf(Mob), New Rectangle(100, 200, 50, 50))
            Mob.AdditionalModulFunction("ImageMouseClick|1")
            Assert.Equal(New Point(103, 204), Cursor.Position)
        Finally
            Mob.ExitActive = True
            Mob.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DisposeStopsTheGrabAndClosesTheWindows()
        Dim Mob As New clsMobotix
        Mob.ShowInputDialog()
        Mob.ShowFormatDialog()
        Mob.Play = True
        Mob.Dispose()
        Assert.False(Mob.Play)
        Assert.True(FormatOf(Mob).IsDisposed)
        Assert.True(DirectCast(GetType(clsMobotix).GetField("_fInput", Hidden).GetValue(Mob), Form).IsDisposed)
    End Sub

    <Fact>
    Public Sub DemoTest2AndGrabWithoutAPageDoNothing()
        Using Demo As New frmDemo
            Demo.Show()
            For Each Name As String In {"Button2", "btnGrab"}
                DirectCast(Demo.Controls.Find(Name, True)(0), Button).PerformClick()
            Next
            Assert.Null(DirectCast(Demo.Controls.Find("pic", True)(0), PictureBox).Image)
        End Using
    End Sub

    <Fact>
    Public Sub FrameRateTimeIsAtLeast100()
        Dim Input As VideoInputInterface = New clsMobotix
        Input.FrameRateTime = 20
        Assert.Equal(100, Input.FrameRateTime)
        Input.FrameRateTime = 250
        Assert.Equal(250, Input.FrameRateTime)
    End Sub

End Class
