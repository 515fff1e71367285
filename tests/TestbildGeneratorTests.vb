Imports Xunit
Imports TB_Interface.clsInterfaces
Imports In_TestbildGenerator.TB.Imaging.modImaging

'The test-image input as a host drives it: through VideoInputInterface, its dialogs and the mouse.
Public Class TestbildGeneratorTests

    <Fact>
    Public Sub EachPatternGivesFramesOfTheSetSize()
        Dim Gen As VideoInputInterface = Connect()
        ' Patterns are chosen by combo index, and each frame is expected at 640x480 with 24 bits,
        ' the format a fresh connection gives, so only the pattern changes between passes.
        For Pattern As Integer = 0 To 2
            Gen.ShowInputDialog()
            ' Find takes the newest open form of that name, so the index is set on the dialog that
            ' ShowInputDialog has just shown.
            CType(Find("frmTestbildInput", "cmbTestBild"), ComboBox).SelectedIndex = Pattern
            Dim Frame As Bitmap = NextFrame(Gen, New Size(640, 480), 24)
            Dim Colors As New List(Of Color)
            ' Sampling every 8th pixel both ways gives 640/8 × 480/8 = 80 × 60 = 4800 samples,
            ' enough to tell the patterns apart.
            For X As Integer = 0 To Frame.Width - 1 Step 8
                For Y As Integer = 0 To Frame.Height - 1 Step 8
                    Colors.Add(Frame.GetPixel(X, Y))
                Next
            Next
            Select Case Pattern
                Case 0 'grey grid under the test circle
                    ' Pattern 0 passes when more than a quarter of the samples (over 1200 of 4800)
                    ' are exactly RGB 162,162,162.
                    Assert.True(Colors.FindAll(Function(C) C.R = 162 AndAlso C.G = 162 AndAlso C.B = 162).Count > Colors.Count \ 4)
                Case 1 'random coloured squares
                    ' With random squares, more than 50 distinct colours must turn up among the
                    ' samples.
                    Assert.True(Colors.Distinct.Count > 50)
                Case 2 'a pen on black
                    ' Multiplying before the integer division keeps the limit exact: 4800 * 9 \ 10
                    ' = 4320 black samples must be exceeded.
                    Assert.True(Colors.FindAll(Function(C) C.ToArgb = Color.Black.ToArgb).Count > Colors.Count * 9 \ 10)
            End Select
        Next
        Gen.DisconnectFromCamera()
    End Sub

    <Fact>
    Public Sub FormatDialogSetsSizeBitsPerPixelAndFrameRate()
        Dim Gen As VideoInputInterface = Connect()
        Gen.ShowFormatDialog()
        Find("frmTestBildFormat", "txtWidth").Text = "320"
        Find("frmTestBildFormat", "txtHeight").Text = "200"
        CType(Find("frmTestBildFormat", "rb32Bpp"), RadioButton).Checked = True
        Find("frmTestBildFormat", "txtFps").Text = "25"
        ' 1000 ms / 25 fps = 40 ms. No button is pressed, so the typed text takes effect as soon
        ' as it is set.
        Assert.Equal(40, Gen.FrameRateTime)
        ' The very next frame must already be 320x200 at 32 bits, with the stride matching 4-byte
        ' pixels.
        NextFrame(Gen, New Size(320, 200), 32)
        'A width outside 100..10000 is not taken.
        Find("frmTestBildFormat", "txtWidth").Text = "50"
        ' After 50 is typed, frames stay at 320x200, so the rejected width leaves the last
        ' accepted one in force.
        NextFrame(Gen, New Size(320, 200), 32)
        Gen.DisconnectFromCamera()
    End Sub

    <Fact>
    Public Sub PointListIsSavedAndLoadedBack()
        Dim Gen As VideoInputInterface = Connect()
        ' The tick count gives each run its own folder under the temp path, so files from an
        ' earlier run can't be read back.
        Dim Dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "ptl" & Now.Ticks)).FullName
        Dim Clicked As New List(Of Point) From {New Point(10, 20), New Point(300, 40)}
        For Each P As Point In Clicked
            ' Left clicks add points to the generator's list in click order, and the later Equal
            ' on the saved file depends on that order.
            Gen.MouseDownExt(Nothing, New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))
        Next
        ' The answers go to the option box ("2", saving) and then to the file name field.
        RightClickOption(Gen, "2", IO.Path.Combine(Dir, "a.ptl"))
        ' ReadPoints deserialises the file with BinaryFormatter, so the file must hold a List(Of
        ' Point).
        Assert.Equal(Clicked, ReadPoints(IO.Path.Combine(Dir, "a.ptl")))
        ' Option 3 empties the list, so the save that follows writes an empty list.
        RightClickOption(Gen, "3")
        RightClickOption(Gen, "2", IO.Path.Combine(Dir, "empty.ptl"))
        Assert.Empty(ReadPoints(IO.Path.Combine(Dir, "empty.ptl")))
        'Loading reaches the moving pens, which exist once the moving-pen pattern has drawn a frame.
        Gen.ShowInputDialog()
        CType(Find("frmTestbildInput", "cmbTestBild"), ComboBox).SelectedIndex = 2
        ' Waiting for a frame of pattern 2 makes sure the moving pens exist before the load.
        NextFrame(Gen, New Size(640, 480), 24)
        ' Loading a.ptl and saving straight away as b.ptl shows that the loaded points became the
        ' list that gets saved.
        RightClickOption(Gen, "1", IO.Path.Combine(Dir, "a.ptl"))
        RightClickOption(Gen, "2", IO.Path.Combine(Dir, "b.ptl"))
        Assert.Equal(Clicked, ReadPoints(IO.Path.Combine(Dir, "b.ptl")))
        Gen.DisconnectFromCamera()
        IO.Directory.Delete(Dir, True)
    End Sub

    <Fact>
    Public Sub LoadedListStaysAndTheAutoFileLoaderTakesOneFileAfterTheOther()
        Dim Gen As VideoInputInterface = Connect()
        ' Old .ptl files are cleared from this folder, so only the two lists written here are
        ' there for the auto file loader.
        Dim Dir As String = IO.Path.Combine(Application.StartupPath, "MovingPen")
        Dim Lists As New Dictionary(Of String, List(Of Point)) From {{"a.ptl", New List(Of Point) From {New Point(10, 10), New Point(12, 10)}},
                                                                      {"b.ptl", New List(Of Point) From {New Point(30, 30), New Point(32, 30)}}}
        For Each Old As String In IO.Directory.GetFiles(Dir, "*.ptl")
            IO.File.Delete(Old)
        Next
        ' Each file gets a cleared list, its own two clicks and then a save, so a.ptl and b.ptl
        ' hold different points.
        For Each List In Lists
            RightClickOption(Gen, "3")
            For Each P As Point In List.Value
                Gen.MouseDownExt(Nothing, New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))
            Next
            RightClickOption(Gen, "2", IO.Path.Combine(Dir, List.Key))
        Next
        'A small, quick picture, so that the pen passes through a list many times a second.
        Gen.ShowFormatDialog()
        Find("frmTestBildFormat", "txtWidth").Text = "100"
        Find("frmTestBildFormat", "txtHeight").Text = "100"
        Find("frmTestBildFormat", "txtFps").Text = "50"
        Gen.ShowInputDialog()
        CType(Find("frmTestbildInput", "cmbTestBild"), ComboBox).SelectedIndex = 2
        NextFrame(Gen, New Size(100, 100), 24)
        Dim Hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The private field is read anew on each call, so each Pump check sees the live list, not
        ' a snapshot.
        Dim Points = Function() CType(GetType(In_TestbildGenerator.clsTestBildGenerator).GetField("TextList", Hidden).GetValue(Gen), List(Of Point))
        Dim Passes As Integer
        ' The first moving pen raises SelectNextFile after each pass, and that event is counted
        ' here.
        Dim Pen = CType(GetType(In_TestbildGenerator.clsTestBildGenerator).GetField("Movings", Hidden).GetValue(Gen), List(Of In_TestbildGenerator.clsMovingPen))(0)
        AddHandler Pen.SelectNextFile, Sub() Passes += 1
        'Loaded by hand, a list is drawn pass after pass.
        RightClickOption(Gen, "1", IO.Path.Combine(Dir, "a.ptl"))
        ' Pump returns whether the condition came true in time, and three passes show that the
        ' list is run again and again.
        Assert.True(Pump(Function() Passes >= 3))
        ' After those passes the list still equals a.ptl, so a hand-loaded file is not swapped
        ' out.
        Assert.Equal(Lists("a.ptl"), Points())
        'The auto file loader takes the other file after a pass, and then the first again.
        RightClickOption(Gen, "4", "Yes")
        ' ToList takes a copy, so the comparisons that follow are against the list as it was at
        ' this moment.
        Dim First As List(Of Point) = Points().ToList
        ' First the list must change to the other file's points, then come back to the first,
        ' which shows that the loader cycles.
        Assert.True(Pump(Function() Not Points().SequenceEqual(First)))
        Assert.True(Pump(Function() Points().SequenceEqual(First)))
        Gen.DisconnectFromCamera()
    End Sub

    <Fact>
    Public Sub DisposeStopsTheFramesAndReleasesTheDialogs()
        Dim Gen As VideoInputInterface = Connect()
        Gen.ShowFormatDialog()
        Dim Dialog As Form = Application.OpenForms.Cast(Of Form).Last(Function(F) F.Name = "frmTestBildFormat")
        NextFrame(Gen, New Size(640, 480), 24)
        Gen.Dispose()
        Dim Frames As Integer = 0
        ' The handler is added after Dispose, so any frame raised from now on would be counted.
        AddHandler Gen.ImageArrayIsReady, Sub(Id, S, Bits, Stride) Frames += 1
        ' This only waits up to 1000 ms; the Equal that follows is the check.
        Pump(Function() Frames > 0, 1000)
        Assert.Equal(0, Frames)
        ' The format dialog opened before Dispose must have been disposed along with the
        ' generator.
        Assert.True(Dialog.IsDisposed)
    End Sub

    Private Shared Function Connect() As VideoInputInterface
        Dim Gen As VideoInputInterface = New In_TestbildGenerator.clsTestBildGenerator
        Dim Cameras As New List(Of String)
        Gen.GetCameras(Cameras)
        ' The first camera GetCameras lists is used, and ConnectToCamera answers "OK" when it
        ' succeeds.
        Assert.Equal("OK", Gen.ConnectToCamera(Cameras(0)))
        Gen.Play = True
        Return Gen
    End Function

    'Waits for the next frame, checks its format and gives it as a bitmap.
    Private Shared Function NextFrame(Gen As VideoInputInterface, ExpectedSize As Size, ExpectedBits As Integer) As Bitmap
        Dim Got As Boolean = False
        ' The handler is kept in a variable so that exactly this delegate can be removed again
        ' afterwards.
        Dim Handler As VideoInputInterface.ImageArrayIsReadyEventHandler = Sub(Id, S, Bits, Stride) Got = True
        AddHandler Gen.ImageArrayIsReady, Handler
        Pump(Function() Got, 10000)
        RemoveHandler Gen.ImageArrayIsReady, Handler
        Assert.True(Got, "no frame")
        Assert.Equal(ExpectedSize, Gen.ImageSize)
        Assert.Equal(ExpectedBits, Gen.BitsPerPixel)
        ' The bits become bytes per pixel before the stride is compared, e.g. 24 \ 8 = 3 for a
        ' 640-wide frame.
        Assert.Equal(GetScanline(ExpectedSize, PixelFormatInBytes(ExpectedBits \ 8)), Gen.Stride)
        Return ArrayToBitmapData(Gen.ImageByteArray, Gen.ImageSize, PixelFormatInBytes(ExpectedBits \ 8))
    End Function

    'A control of the newest open dialog of that name (earlier tests leave theirs open).
    Private Shared Function Find(FormName As String, ControlName As String) As Control
        ' Searching all children finds fields nested in panels, and (0) takes the first match.
        Return Application.OpenForms.Cast(Of Form).Last(Function(F) F.Name = FormName).Controls.Find(ControlName, True)(0)
    End Function

    'A right click on the picture, answering the option box and then the file dialog as a user would.
    Private Shared Sub RightClickOption(Gen As VideoInputInterface, ParamArray Answers As String())
        Dim Pending As New Queue(Of String)(Answers)
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing inside the modal loop
        ' that the right click opens.
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               Dim Dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Modal)
                               ' A tick does nothing while no modal form is up or when all answers
                               ' have been used.
                               If Dialog Is Nothing OrElse Pending.Count = 0 Then Exit Sub
                               Dim Controls As List(Of Control) = Dialog.Controls.Cast(Of Control).ToList
                               ' A text box or an editable combo is taken as the field to type
                               ' into; a drop-down list combo is not.
                               Dim Field As Control = Controls.FirstOrDefault(Function(C) TypeOf C Is TextBox OrElse (TypeOf C Is ComboBox AndAlso CType(C, ComboBox).DropDownStyle = ComboBoxStyle.DropDown))
                               'A message box has no field: its button of that name is clicked.
                               Dim Answer As String = Pending.Dequeue
                               If Field IsNot Nothing Then Field.Text = Answer : Answer = "OK"
                               ' Ampersands are stripped so that mnemonic markers don't stop a
                               ' button text from matching.
                               CType(Controls.First(Function(C) TypeOf C Is Button AndAlso {Answer, "Save", "Open"}.Contains(C.Text.Replace("&", ""))), Button).PerformClick()
                           End Sub
        T.Start()
        ' This call returns only once the dialogs it opened are closed, which is why the timer has
        ' to answer them.
        Gen.MouseDownExt(Nothing, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        T.Dispose()
        ' Every queued answer must have been used, or the dialogs did not appear as expected.
        Assert.Empty(Pending)
    End Sub

    Private Shared Function ReadPoints(File As String) As List(Of Point)
        Using S As IO.FileStream = IO.File.OpenRead(File)
            Return CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(S), List(Of Point))
        End Using
    End Function

End Class
