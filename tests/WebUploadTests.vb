Imports Xunit
Imports Out_WebUpload

'010 OutWebUpload. The uploads go to the FTP server that .ci/run starts (README: "010 OutWebUpload"); the variables
'WEBUPLOAD_FTP_URL, _USER, _PASS and _DIR (the server's folder) say where it is.
Public Class WebUploadTests

    Private Shared Function Env(ByVal Name As String) As String
        Dim Value As String = Environment.GetEnvironmentVariable(Name)
        ' A missing variable fails the test with this message instead of a later, less clear
        ' error.
        Assert.False(String.IsNullOrEmpty(Value), Name & " is not set: start the FTP server as the README says")
        Return Value
    End Function

    'Opens a dialog as the host does, through the part's command list, and takes the form that appeared.
    Private Shared Function Dialog(Of T As Form)(ByVal Part As clsWebUpload, ByVal Command As String) As T
        ' The command is sent with its value from CommandDictionary, and it must return 0. The
        ' newest form of type T is then taken as the dialog it opened.
        Assert.Equal(0, Part.ReceiveCommand(Command, Part.CommandDictionary(Command)))
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    Private Shared Function UploadTo(ByVal Part As clsWebUpload, ByVal Pattern As String) As frmUploadSettings
        Dim Upload = Dialog(Of frmUploadSettings)(Part, "[1]Show upload settings")
        Upload.Controls("txtUrl").Text = Env("WEBUPLOAD_FTP_URL")
        Upload.UserName = Env("WEBUPLOAD_FTP_USER")
        Upload.Password = Env("WEBUPLOAD_FTP_PASS")
        Dialog(Of frmFileNameConfigurator)(Part, "[1]Show filename settings").MultiFileNames = Pattern
        ' Old files are deleted by the text before the first "{", e.g. "job_{3:000}" gives
        ' "job_*", so a leftover job_001 can't pass Arrived.
        For Each Old In IO.Directory.GetFiles(Env("WEBUPLOAD_FTP_DIR"), Pattern.Split("{"c)(0) & "*")
            IO.File.Delete(Old)
        Next
        Return Upload
    End Function

    ''' <summary>
    ''' The server's folder is checked on disk right after CalcOutput, so the tests rely on the
    ''' upload having finished when CalcOutput returns.
    ''' </summary>
    Private Shared Function Arrived(ByVal Name As String) As Boolean
        Return IO.File.Exists(IO.Path.Combine(Env("WEBUPLOAD_FTP_DIR"), Name))
    End Function

    Private Shared Function WhiteFrame() As Bitmap
        Dim Frame As New Bitmap(800, 600)
        Using g As Graphics = Graphics.FromImage(Frame)
            g.Clear(Color.White)
        End Using
        Return Frame
    End Function

    <Fact>
    Public Sub FrameIsScaledStampedAndUploadedUnderTheConfiguredName()
        Using Part As New clsWebUpload
            UploadTo(Part, "job_{3:000}")
            Dim Image = Dialog(Of frmImageSettings)(Part, "[1]Show image settings")
            Image.Compressor = "PNG"
            CType(Image.Controls("cmbImageSize"), ComboBox).SelectedIndex = 3
            ' The first frame takes index 1, giving job_001, with the compressor name as its
            ' extension.
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)

            Assert.True(Arrived("job_001.PNG"))
            Using Picture As New Bitmap(IO.Path.Combine(Env("WEBUPLOAD_FTP_DIR"), "job_001.PNG"))
                Assert.Equal(New Size(160, 120), Picture.Size)
                'The time stamp is written in the bottom 16 rows only.
                Dim Dark = Function(y0 As Integer, y1 As Integer) Enumerable.Range(y0, y1 - y0).Any(Function(y) Enumerable.Range(8, 144).Any(Function(x) Picture.GetPixel(x, y).G < 200))
                ' Rows 104..119 are the last 16 of the 120, while rows 8..99 must stay white.
                Assert.True(Dark(104, 120))
                Assert.False(Dark(8, 100))
            End Using
            Assert.StartsWith("160x120, ", Image.Controls("lblImageSizeValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub UploadWaitsForTheIntervalAndBacksOffAfterAFailure()
        Using Part As New clsWebUpload
            Dim Upload = UploadTo(Part, "wait_{3:000}")
            Dim Image = Dialog(Of frmImageSettings)(Part, "[1]Show image settings")
            Image.Compressor = "BMP"
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)
            Assert.True(Arrived("wait_001.BMP"))
            'Within the 90 s interval the next frame is left out.
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)
            ' The second frame comes within the interval, so nothing is sent and index 2 is still
            ' free.
            Assert.False(Arrived("wait_002.BMP"))
            Image.UploadInterval = TimeSpan.Zero
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)
            ' With a zero interval the next frame goes out at once, taking the unused index 2.
            Assert.True(Arrived("wait_002.BMP"))
            'A refused upload uses up its name and holds the next try back by 10 s.
            Upload.Password = "wrong"
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)
            Upload.Password = Env("WEBUPLOAD_FTP_PASS")
            Part.CalcOutput(WhiteFrame, New Size(800, 600), False)
            ' The failed try took 003, and the retry falls inside the 10 s hold, so 004 is not
            ' sent either.
            Assert.False(Arrived("wait_003.BMP"))
            Assert.False(Arrived("wait_004.BMP"))
        End Using
    End Sub

    <Fact>
    Public Sub PresetsSetFormatQualitySizeIntervalAndFileNameMode()
        Dim Expected As New Dictionary(Of Integer, String) From {
            {1, "GIF 100 {Width=160, Height=120} 90 False"},
            {2, "JPG 15 {Width=320, Height=240} 15 True"},
            {3, "GIF 60 {Width=640, Height=480} 10 True"}}
        Using Part As New clsWebUpload
            Dim Image = Dialog(Of frmImageSettings)(Part, "[1]Show image settings")
            Dim Names = Dialog(Of frmFileNameConfigurator)(Part, "[1]Show filename settings")
            ' Each command whose key contains "Setting -" is a preset, and its value picks the
            ' expected line.
            For Each Preset In Part.CommandDictionary.Where(Function(c) c.Key.Contains("Setting -"))
                Part.ReceiveCommand(Preset.Key, Preset.Value)
                ' The joined string holds format, quality, Size.ToString, interval in seconds and
                ' the single-file flag, in that order.
                Assert.Equal(Expected(CInt(Preset.Value)), String.Join(" ", Image.Compressor, Image.Quality, Image.ImageSize, Image.UploadInterval.TotalSeconds, Names.UseSingleFileName))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FileNamePatternsFillInDateAndIndexWithinMinAndMax()
        Using Names As New frmFileNameConfigurator
            ' Slot 3 is the index with three digits and slot 1 the date as a year; the expected
            ' names show that the space and the slash are dropped.
            Names.MultiFileNames = "cam {3:000}/{1:yyyy}"
            Names.Controls.Find("txtMin", True)(0).Text = "8"
            Names.Controls.Find("txtMax", True)(0).Text = "9"
            Dim Year As String = Now.Year.ToString
            'Below the minimum the index jumps to it, past the maximum it wraps; characters a file name can't hold go.
            For Each Want In {"cam008", "cam009", "cam008"}
                Names.NextFileName()
                Assert.Equal(Want & Year, Names.FileName)
            Next
            Names.Controls.Find("txtMin", True)(0).Text = "x"
            Names.NextFileName()
            ' A minimum that is not a number restarts the index at 1.
            Assert.Equal("cam001" & Year, Names.FileName)
            'A mistyped placeholder (no slot 6) is left out instead of stopping the name.
            Names.MultiFileNames = "cam {3:000}{6:}"
            Names.NextFileName()
            Assert.Equal("cam001", Names.FileName)
        End Using
    End Sub

    <Fact>
    Public Sub UserNameAndPasswordWithReservedCharactersStayTheUserInfo()
        ' The user name and password hold @, :, / and %, which must be escaped so that the host
        ' still parses as localhost.
        Dim Url As New Uri(AsynchronousFtpUpLoader.UrlWithUserNameAndPassword("ftp://localhost/a.png", "cam@home", "p:w/d%1"))
        Assert.Equal("localhost", Url.Host)
        ' Unescaped, the user info gives back "user:password" exactly as passed in.
        Assert.Equal("cam@home:p:w/d%1", Uri.UnescapeDataString(Url.UserInfo))
    End Sub

    <Fact>
    Public Sub SaveFileWritesEveryByteOfAnArrayAndReportsIt()
        Dim File As String = IO.Path.GetTempFileName
        ' The data is passed as Object, and SaveFile must still write the bytes of the array
        ' inside it.
        Dim Data As Object = New Byte() {1, 2, 3}
        Assert.True(Out_WebUpload.TB.FileSystem.modFileSystem.SaveFile(File, Data))
        Assert.Equal(New Byte() {1, 2, 3}, IO.File.ReadAllBytes(File))
        IO.File.Delete(File)
    End Sub

    <Fact>
    Public Sub APictureThatAnotherReaderHoldsOpenLoads()
        Dim File As String = IO.Path.GetTempFileName
        WhiteFrame.Save(File, Imaging.ImageFormat.Png)
        ' The file stays open with read sharing while LoadBitmapWithoutLock reads it.
        Using Reader As New IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Assert.Equal(New Size(800, 600), Out_WebUpload.TB.Imaging.modImaging.LoadBitmapWithoutLock(File).Size)
        End Using
        IO.File.Delete(File)
    End Sub

    <Fact>
    Public Sub GifQualityChoosesColourBitsAndPaletteSize()
        Dim Frame As New Bitmap(256, 256)
        For x As Integer = 0 To 255
            For y As Integer = 0 To 255
                ' Blue mixes x and y, so the frame holds far more colours than any GIF palette.
                Frame.SetPixel(x, y, Color.FromArgb(x, y, (x * 7 + y * 13) Mod 256))
            Next
        Next
        Dim File As String = IO.Path.GetTempFileName
        Using Part As New clsWebUpload
            'Quality 5: 1 bit a channel, 8 colours; 35: 26 colours; 100: 255 colours.
            For Each Range In {(5, 8, 8), (35, 9, 26), (100, 27, 255)}
                Part.SaveGif(File, Frame, Range.Item1)
                Using Gif As New Bitmap(File)
                    Dim Colours As New HashSet(Of Integer)
                    For x As Integer = 0 To 255
                        For y As Integer = 0 To 255
                            Colours.Add(Gif.GetPixel(x, y).ToArgb)
                        Next
                    Next
                    Assert.InRange(Colours.Count, Range.Item2, Range.Item3)
                End Using
            Next
        End Using
        IO.File.Delete(File)
    End Sub

End Class
