Imports TB_Interface.clsInterfaces
Imports Xunit

'The program's start: test images through the switched-on DSP parts to the output, and the commands the parts send.
Public Class HostTests

    'Every 8th pixel above the output's time stamp has equal red, green and blue.
    Private Shared Function IsGray(ByVal Picture As Bitmap) As Boolean
        ' The last row read is Height - 24: for 480 rows y runs 0, 8, ... 456, and one coloured
        ' sample returns False.
        For y As Integer = 0 To Picture.Height - 24 Step 8
            For x As Integer = 0 To Picture.Width - 1 Step 8
                Dim c As Color = Picture.GetPixel(x, y)
                If c.R <> c.G OrElse c.G <> c.B Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sends Command with the value from the part's CommandDictionary and returns the last open
    ''' form of type T, so the form must be open when ReceiveCommand returns.
    ''' </summary>
    Private Shared Function OpenedBy(Of T As Form)(ByVal Part As GlobalInterface, ByVal Command As String) As T
        Part.ReceiveCommand(Command, Part.CommandDictionary(Command))
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    <Fact>
    Public Sub TestImagesGoThroughTheSwitchedOnEffectToTheUpload()
        Dim FtpDir As String = Environment.GetEnvironmentVariable("WEBUPLOAD_FTP_DIR")
        ' Directory, URL, user and password of the FTP server all come from WEBUPLOAD_FTP_
        ' environment variables.
        Assert.False(String.IsNullOrEmpty(FtpDir), "start the FTP server as the README says")
        Using Main As New Host.frmHost
            Main.Show()
            Dim Effect As VideoDspInterface = Main.Dsps.OfType(Of Dsp_ImageManipulation.clsImageManipulation).Single
            Effect.ReceiveCommand("[2]Gray", Effect.CommandDictionary("[2]Gray"))
            Main.SwitchPart(Effect, True)
            Dim Upload As VideoOutputInterface = Main.Outputs.Single
            Dim Settings = OpenedBy(Of Out_WebUpload.frmUploadSettings)(Upload, "[1]Show upload settings")
            Settings.Controls("txtUrl").Text = Environment.GetEnvironmentVariable("WEBUPLOAD_FTP_URL")
            Settings.UserName = Environment.GetEnvironmentVariable("WEBUPLOAD_FTP_USER")
            Settings.Password = Environment.GetEnvironmentVariable("WEBUPLOAD_FTP_PASS")
            ' {3:000} writes the fourth format argument with at least three digits; the file
            ' awaited below, host_001.PNG, is this pattern with 1 there and the PNG extension.
            OpenedBy(Of Out_WebUpload.frmFileNameConfigurator)(Upload, "[1]Show filename settings").MultiFileNames = "host_{3:000}"
            OpenedBy(Of Out_WebUpload.frmImageSettings)(Upload, "[1]Show image settings").Compressor = "PNG"
            ' Earlier uploads are deleted, else a file left from a former run could end the wait.
            For Each Old In IO.Directory.GetFiles(FtpDir, "host_*")
                IO.File.Delete(Old)
            Next
            Main.SwitchPart(Upload, True)

            Main.SelectInput("Test images")
            Main.ConnectInput("Test image")
            Dim Uploaded As String = IO.Path.Combine(FtpDir, "host_001.PNG")
            ' Both the uploaded file and a frame in the host's picture box are awaited, up to 15
            ' seconds.
            Assert.True(Pump(Function() IO.File.Exists(Uploaded) AndAlso Main.pic.Image IsNot Nothing, 15000))
            Main.Input.Play = False
            Threading.Thread.Sleep(500)
            Using Picture As New Bitmap(Uploaded)
                Assert.True(IsGray(Picture))
            End Using
            ' The shown frame must be gray too, so the effect reaches display and upload alike.
            Assert.True(IsGray(Main.pic.Image))
        End Using
    End Sub

    <Fact>
    Public Sub LargeFrameIsShownWholeAndAClickOnItClicksTheNetworkCameraPage()
        Using Main As New Host.frmHost
            Main.Show()
            Main.SelectInput("Mobotix network camera")
            Dim Mob As In_Mobotix.clsMobotix = DirectCast(Main.Input, In_Mobotix.clsMobotix)
            Try
                'Larger than the 1000x700 window: shown 1:1, its top left corner on screen.
                Using Red As New Bitmap(1280, 960), gr As Graphics = Graphics.FromImage(Red)
                    gr.Clear(Color.Red)
                    ' Red is disposed when the Using ends, so ShowFrame gets a separate clone.
                    Main.ShowFrame(CType(Red.Clone, Bitmap))
                End Using
                Assert.Equal(New Size(1280, 960), Main.pic.Size)
                Using Screen As New Bitmap(1, 1), gr As Graphics = Graphics.FromImage(Screen)
                    ' Reads the screen pixel at 5,5 inside the picture box while Pump runs
                    ' messages, until it is pure red or 3 seconds pass.
                    Assert.True(Pump(Function()
                                         gr.CopyFromScreen(Main.pic.PointToScreen(New Point(5, 5)), Point.Empty, Screen.Size)
                                         Return Screen.GetPixel(0, 0).ToArgb = Color.Red.ToArgb
                                     End Function, 3000), "the frame is not drawn")
                End Using
                'A click in frame pixels reaches the page's picture, which lies at (10, 20) on the screen.
                MobotixTests.SetPicture(MobotixTests.FormatOf(Mob), New Rectangle(10, 20, 1280, 960))
                ' OnMouseClick is protected in Control, so it is invoked by reflection, as a left
                ' click at frame pixel (1200, 900) would raise it.
                GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(Main.pic, {New MouseEventArgs(MouseButtons.Left, 1, 1200, 900, 0)})
                Assert.Equal(New PointF(1200, 900), Mob.ImageMousePosition)
                ' Page picture at (10, 20) plus frame point (1200, 900) gives (1210, 920); the
                ' page picture is 1280x960 like the frame, so nothing is scaled.
                Assert.Equal(New Point(1210, 920), Cursor.Position)
            Finally
                Mob.ExitActive = True
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SnapshotIsSavedAndStopStopsTheInput()
        Using Main As New Host.frmHost
            ' A new folder each run; N writes the Guid as 32 hex digits without hyphens.
            Main.SnapshotFolder = IO.Path.Combine(IO.Path.GetTempPath, "host_snapshots_" & Guid.NewGuid.ToString("N"))
            Main.Show()
            Dim Photo As VideoDspInterface = Main.Dsps.OfType(Of Dsp_Photo.clsPhoto).Single
            ' With T as Form the form taken is simply the last one opened, here the delay options.
            Dim Delay As Form = OpenedBy(Of Form)(Photo, "Show delay options")
            Delay.Controls("txtSeconds").Text = "0"
            Delay.Controls("txtMilliSeconds").Text = "300"
            ' In this stop mode the photo part stops the input after its photo, which the wait
            ' below needs.
            Photo.ReceiveCommand("[1]Stopmode - Stop after taking a photo", Photo.CommandDictionary("[1]Stopmode - Stop after taking a photo"))
            Main.SwitchPart(Photo, True)
            Main.SelectInput("Test images")
            Main.ConnectInput("Test image")
            ' The input must stop itself within 15 seconds; the delay set above is 300 ms.
            Assert.True(Pump(Function() Not Main.Input.Play, 15000))
            Assert.Single(IO.Directory.GetFiles(Main.SnapshotFolder, "*.png"))
            Assert.Equal("Input stopped", Main.lblStatus.Text)
            Photo.ExitActive = True
            IO.Directory.Delete(Main.SnapshotFolder, True)
        End Using
    End Sub

End Class
