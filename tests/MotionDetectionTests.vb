Imports TB_Interface.clsInterfaces
Imports Xunit

Public Class MotionDetectionTests

    Private ReadOnly Block As New Rectangle(100, 60, 40, 40)
    Private ReadOnly Whole As New Rectangle(0, 0, 320, 240)
    Private Rects As New List(Of Rectangle)
    Private ResultWidths As New List(Of Integer)

    'The part as the host joins it: commands from its CommandDictionary, frames through CalcDsp.
    Private Function NewPart(ParamArray Commands() As String) As VideoDspInterface
        Dim Part As VideoDspInterface = New Dsp_Motion.clsMotionDetection
        AddHandler Part.SendCommand, AddressOf Part_SendCommand
        Part.ImageNeeded = True
        For Each Cmd As String In Commands
            Part.ReceiveCommand(Cmd, Part.CommandDictionary(Cmd))
        Next
        Return Part
    End Function

    Private Sub Part_SendCommand(Sender As Object, Cmd As String, ByRef Value As Object)
        If Cmd = "[SET_VALUE]MotionDetectionRectangle" Then Rects.Add(CType(Value, Rectangle))
        If Cmd = "[SET_VALUE]MotionDetectionResultBitmap" Then ResultWidths.Add(CType(Value, Bitmap).Width)
    End Sub

    'A grey frame, with a square of the given brightness where asked.
    Private Shared Function Frame(Optional Square As Rectangle = Nothing, Optional Brightness As Integer = 255) As Bitmap
        Dim bm As New Bitmap(320, 240, Imaging.PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(bm)
            g.Clear(Color.FromArgb(100, 100, 100))
            If Not Square.IsEmpty Then g.FillRectangle(New SolidBrush(Color.FromArgb(Brightness, Brightness, Brightness)), Square)
        End Using
        Return bm
    End Function

    'Runs each frame through CalcDsp on a Graphics of itself, as the host shows it; returns the last.
    Private Shared Function Run(Part As VideoDspInterface, ParamArray Frames() As Bitmap) As Bitmap
        For Each bm As Bitmap In Frames
            Using g As Graphics = Graphics.FromImage(bm)
                Assert.Equal(0, Part.CalcDsp(bm, g))
            End Using
        Next
        Return Frames(Frames.Length - 1)
    End Function

    Private Shared Function IsRed(c As Color) As Boolean
        Return c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0
    End Function

    'Answers every message box shown while Action runs and returns how many there were.
    Private Shared Function Answering(Answer As DialogResult, Action As Action) As Integer
        Dim Count As Integer = 0
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If f.Modal Then
                                           Count += 1
                                           f.DialogResult = Answer
                                       End If
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
        Return Count
    End Function

    <Fact>
    Public Sub MarksAndZoomsOntoAMovingSquareAndSendsItsRectangle()
        Dim Marked As VideoDspInterface = NewPart("[1]Mode: Marked", "[3]Motion speed: Quick")
        'Identical frames: nothing moves, nothing is drawn and the whole frame is sent.
        Dim Shown As Bitmap = Run(Marked, Frame, Frame, Frame)
        Assert.False(IsRed(Shown.GetPixel(Block.X, Block.Y + 20)))
        Assert.Equal(Whole, Rects.Last)
        'A square appears: its rectangle is sent and outlined with the red pen.
        Shown = Run(Marked, Frame(Block))
        Dim Found As Rectangle = Rects.Last
        Assert.True(Found.Contains(Block), Found.ToString)
        Assert.True(Rectangle.Inflate(Block, 4, 4).Contains(Found), Found.ToString)
        Assert.True(IsRed(Shown.GetPixel(Block.X, Block.Y + 20)))
        Assert.Equal(160, ResultWidths.Last)

        'Zoomed shows the part of the frame around the square over the whole frame.
        Dim Zoomed As VideoDspInterface = NewPart("[3]Motion speed: Quick")
        Assert.Equal(Color.FromArgb(100, 100, 100).ToArgb, Run(Zoomed, Frame, Frame).GetPixel(160, 120).ToArgb)
        Shown = Run(Zoomed, Frame(Block))
        Assert.Equal(Color.White.ToArgb, Shown.GetPixel(160, 120).ToArgb)
        Assert.Equal(Color.White.ToArgb, Shown.GetPixel(100, 120).ToArgb)
    End Sub

    'The rectangle sent for a grey frame followed by one with the square, by a new part with these commands.
    Private Function Moved(Square As Rectangle, Brightness As Integer, ParamArray Commands() As String) As Rectangle
        Run(NewPart(Commands), Frame, Frame(Square, Brightness))
        Return Rects.Last
    End Function

    <Fact>
    Public Sub SmallChangesAndSmallObjectsAreNoise()
        'A brightness step below the auto noise threshold (30) is noise, a larger one moves.
        Assert.Equal(Whole, Moved(Block, 120, "[3]Motion speed: Quick"))
        Assert.True(Moved(Block, 140, "[3]Motion speed: Quick").Contains(Block))
        'A square of 0.13 % of the frame is below the auto object size (2 %), unless that is switched off.
        Dim Small As New Rectangle(50, 50, 10, 10)
        Assert.Equal(Whole, Moved(Small, 255, "[3]Motion speed: Quick"))
        Dim Found As Rectangle = Moved(Small, 255, "[3]Motion speed: Quick", "[4]Object size noise reduction: none")
        Assert.True(Found.Contains(Small) AndAlso Found.Width < 20, Found.ToString)
    End Sub

    <Fact>
    Public Sub MaskDrawnWithTheMouseIsIgnoredUntilEscapeClearsIt()
        Dim Part As VideoDspInterface = NewPart("[1]Mode: Marked", "[3]Motion speed: Slow", "[5]Hot Spot: none")
        Run(Part, Frame, Frame, Frame, Frame)
        For y As Integer = Block.Top To Block.Bottom Step 8
            Part.MouseDownExt(Nothing, New MouseEventArgs(MouseButtons.Left, 1, Block.Left, y, 0))
            Part.MouseMoveExt(Nothing, New MouseEventArgs(MouseButtons.Left, 0, Block.Left + 20, y, 0))
            Part.MouseUpExt(Nothing, New MouseEventArgs(MouseButtons.Left, 1, Block.Right, y, 0))
        Next
        Run(Part, Frame(Block))
        Assert.Equal(Whole, Rects.Last)
        Dim Esc As New KeyEventArgs(Keys.Escape)
        Assert.Equal(1, Answering(DialogResult.Yes, Sub() Part.KeyboardKeyDownExt(Nothing, Esc)))
        Run(Part, Frame(Block))
        Assert.True(Rects.Last.Contains(Block))
    End Sub

    <Fact>
    Public Sub DebugModesAndHigherQualitiesNeedTheLicenceKey()
        Dim Part As VideoDspInterface = Nothing
        'No key: Best falls back to Quick (half the width analysed), Debug to Marked, each with its messages.
        Assert.Equal(1, Answering(DialogResult.OK, Sub() Part = NewPart("[3]Motion speed: Quick", "[2]Quality: Best")))
        Assert.Equal(2, Answering(DialogResult.OK, Sub() Part.ReceiveCommand("[1]Mode: Debug", Part.CommandDictionary("[1]Mode: Debug"))))
        Dim Shown As Bitmap = Run(Part, Frame, Frame(Block))
        Assert.Equal(160, ResultWidths.Last)
        Assert.True(IsRed(Shown.GetPixel(Block.X, Block.Y + 20)))
        Assert.Equal(Color.FromArgb(100, 100, 100).ToArgb, Shown.GetPixel(10, 10).ToArgb)

        'With a key both are granted: the whole width is analysed and the result image is shown.
        Dim Key As String = Part.ToString
        Dim Store As New clsDongle
        Store.SetDongle(Key, DongleEnum.HightLightRed)
        Try
            Assert.Equal(0, Answering(DialogResult.OK, Sub() Part = NewPart("[3]Motion speed: Quick", "[2]Quality: Best", "[1]Mode: Debug")))
            Shown = Run(Part, Frame, Frame(Block))
            Assert.Equal(320, ResultWidths.Last)
            Assert.Equal(Color.Black.ToArgb, Shown.GetPixel(10, 10).ToArgb)
            Assert.Equal(Color.White.ToArgb, Shown.GetPixel(120, 80).ToArgb)
        Finally
            Store.SetDongle(Key, DongleEnum.None)
        End Try
    End Sub

End Class
