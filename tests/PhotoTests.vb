Imports TB_Interface.clsInterfaces
Imports Xunit

Public Class PhotoTests

    'Types a delay into the part's time dialog, as a user does after "Show delay options".
    Private Shared Sub TypeDelay(ByVal Part As VideoDspInterface, ByVal Seconds As String, ByVal MilliSeconds As String)
        Part.ReceiveCommand("Show delay options", Part.CommandDictionary("Show delay options"))
        Dim Dlg As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Name = "frmTimeMenu" AndAlso f.Visible)
        Dlg.Controls("txtMilliSeconds").Text = MilliSeconds
        Dlg.Controls("txtSeconds").Text = Seconds
    End Sub

    Private Shared Function Frame(ByVal Fill As Color) As Bitmap
        Dim Bmp As New Bitmap(200, 160, Imaging.PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(Bmp)
            g.Clear(Fill)
        End Using
        Return Bmp
    End Function

    Private Shared Function Calc(ByVal Part As VideoDspInterface, ByVal Bmp As Bitmap) As Bitmap
        Dim g As Graphics = Graphics.FromImage(Bmp)
        Part.CalcDsp(Bmp, g)
        g.Dispose()
        Return Bmp
    End Function

    Private Shared Function IsBand(ByVal c As Color) As Boolean
        Return c.R > 200 AndAlso c.G > 200 AndAlso c.B > 200
    End Function

    <Fact>
    Public Sub SnapshotIsSentAfterTheDialogsDelayAndStopModeStopsTheInput()
        Dim Part As VideoDspInterface = New Dsp_Photo.clsPhoto
        Dim Sent As New List(Of KeyValuePair(Of String, Object))
        AddHandler Part.SendCommand, Sub(s As Object, Cmd As String, ByRef Value As Object) Sent.Add(New KeyValuePair(Of String, Object)(Cmd, Value))
        TypeDelay(Part, "0", "300")
        Part.ImageNeeded = True
        Dim Src As Bitmap = Calc(Part, Frame(Color.Navy))
        Assert.Empty(Sent)
        Threading.Thread.Sleep(350)
        Src = Calc(Part, Frame(Color.Navy))
        Assert.Equal({"[CMD]SAVE_IMAGE"}, Sent.Select(Function(kv) kv.Key))
        'The snapshot is a copy taken before the final-second band was drawn on the frame.
        Dim Photo As Bitmap = Sent(0).Value
        Assert.NotSame(Src, Photo)
        Assert.True(IsBand(Src.GetPixel(5, 80)))
        Assert.Equal(Color.Navy.ToArgb, Photo.GetPixel(5, 80).ToArgb)
        'The countdown restarts; in stop mode the next snapshot is followed by a stop and nothing more.
        Dim StopKey As String = "[1]Stopmode - Stop after taking a photo"
        Part.ReceiveCommand(StopKey, Part.CommandDictionary(StopKey))
        Threading.Thread.Sleep(350)
        Calc(Part, Frame(Color.Navy))
        Assert.Equal({"[CMD]SAVE_IMAGE", "[CMD]SAVE_IMAGE", "[CMD]STOP"}, Sent.Select(Function(kv) kv.Key))
        Assert.Null(Sent(2).Value)
        Threading.Thread.Sleep(350)
        Calc(Part, Frame(Color.Navy))
        Assert.Equal(3, Sent.Count)
        Part.ExitActive = True
        Application.OpenForms.Cast(Of Form).Last(Function(f) f.Name = "frmTimeMenu").Close()
    End Sub

    'Height of the light green countdown digits and whether the final-second band is on the frame.
    Private Shared Function Countdown(ByVal Part As VideoDspInterface, ByVal Seconds As String, ByVal MilliSeconds As String, ByRef Band As Boolean) As Integer
        TypeDelay(Part, Seconds, MilliSeconds)
        Part.ImageNeeded = True
        Dim Bmp As Bitmap = Calc(Part, Frame(Color.Black))
        Dim Top As Integer = Bmp.Height, Bottom As Integer = -1, BandPixels As Integer = 0
        For y As Integer = 0 To Bmp.Height - 1
            If IsBand(Bmp.GetPixel(5, y)) Then BandPixels += 1
            For x As Integer = 0 To Bmp.Width - 1
                Dim c As Color = Bmp.GetPixel(x, y)
                If c.G > 100 AndAlso c.G > c.R + 30 Then Top = Math.Min(Top, y) : Bottom = Math.Max(Bottom, y)
            Next
        Next
        Band = BandPixels > Bmp.Height * 0.8
        Return Bottom - Top + 1
    End Function

    <Fact>
    Public Sub CountdownDigitsGrowAsTimeRunsOutAndTheLastSecondIsFramed()
        Dim Part As VideoDspInterface = New Dsp_Photo.clsPhoto
        'No licence key can be had: the part stays at its demo level.
        Part.Dongle = DongleEnum.HightLightRed
        Assert.Equal(DongleEnum.None, Part.Dongle)
        Dim Band As Boolean
        Dim Four As Integer = Countdown(Part, "4", "0", Band)
        Assert.False(Band)
        Dim One As Integer = Countdown(Part, "1", "0", Band)
        Assert.False(Band)
        'The digits are 100 px divided by the seconds left: 25 px at 4 s, 100 px at 1 s.
        Assert.InRange(One, 3 * Four, 5 * Four)
        Dim Zero As Integer = Countdown(Part, "0", "300", Band)
        Assert.True(Band)
        Assert.InRange(Zero, One * 0.8, One * 1.2)
        Part.ExitActive = True
        Application.OpenForms.Cast(Of Form).Last(Function(f) f.Name = "frmTimeMenu").Close()
    End Sub

End Class
