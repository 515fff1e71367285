' Tests of the image-manipulation DSP part. Each test fills plain 32x40 frames with Frame, picks
' an effect with ReceiveCommand, by its "[2]" key or its plain name, and sets the strength with
' "CalcValue". It then reads one pixel of the result through Shown, which passes a new destination
' Graphics to CalcDsp. The effect and value are sent before a frame is shown. DifferenceGray keeps
' state from one CalcDsp call to the next, so the order of its frames matters.
Imports System.Drawing.Imaging
Imports Dsp_ImageManipulation
Imports Xunit

Public Class ImageManipulationTests

    ''' <summary>
    ''' Every pixel has the same colour, so any single sampled pixel stands for the whole frame,
    ''' except where an edge is drawn on purpose.
    ''' </summary>
    Private Shared Function Frame(ByVal Col As Color) As Bitmap
        Dim Bm As New Bitmap(32, 40, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(Bm)
            g.Clear(Col)
        End Using
        Return Bm
    End Function

    'Runs one frame as the host does: CalcDsp draws on the Graphics of the shown frame.
    Private Shared Function Shown(ByVal Part As clsImageManipulation, ByVal Src As Bitmap) As Color
        Dim Dst As New Bitmap(Src.Width, Src.Height, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(Dst)
            Part.CalcDsp(Src, g)
        End Using
        ' Row 35 lies below rows 0 to 15, where the demo caption shows up, so the sample reads the
        ' effect and not the caption.
        Return Dst.GetPixel(16, 35)
    End Function

    <Fact>
    Public Sub GrayCommandTurnsEveryFrameGrayUnderTheDemoCaption()
        Dim Part As New clsImageManipulation
        Assert.True(Part.CommandDictionary.ContainsKey("[2]Gray"))
        Part.ReceiveCommand("[2]Gray", Part.CommandDictionary("[2]Gray"))
        'The shown frame is wider than the source, so the moving caption always lies on it.
        Dim Src As Bitmap = Frame(Color.FromArgb(200, 50, 100))
        Dim Dst As New Bitmap(Src.Width + 300, Src.Height, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(Dst)
            g.Clear(Color.White)
            Part.CalcDsp(Src, g)
        End Using
        For y As Integer = 20 To Src.Height - 1
            For x As Integer = 0 To Src.Width - 1
                ' 117 is the rounded channel mean: (200+50+100)/3 ≈ 116.7.
                Assert.Equal(Color.FromArgb(117, 117, 117).ToArgb, Dst.GetPixel(x, y).ToArgb)
            Next
        Next
        'No licence key is present, so the demo caption is drawn in the top rows.
        Dim Caption As Boolean = False
        For y As Integer = 0 To 15
            For x As Integer = 0 To Dst.Width - 1
                Dim c As Color = Dst.GetPixel(x, y)
                ' A caption pixel is any pixel that is neither the white background nor the grey
                ' of the frame.
                If c.ToArgb <> Color.White.ToArgb AndAlso c.ToArgb <> Color.FromArgb(117, 117, 117).ToArgb Then Caption = True
            Next
        Next
        Assert.True(Caption)
        'The plain name selects the same effect.
        Dim Other As New clsImageManipulation
        Other.ReceiveCommand("Gray", Nothing)
        Assert.Equal(Color.FromArgb(117, 117, 117), Shown(Other, Frame(Color.FromArgb(200, 50, 100))))
    End Sub

    <Fact>
    Public Sub OptionsSliderSetsTheStrength()
        Dim Part As New clsImageManipulation
        Part.ReceiveCommand("[2]Brightness", Nothing)
        Assert.True(Part.HasOptionsDialog)
        Part.ShowOptionsDialog()
        ' Last takes the most recently opened options window, in case an earlier test left one
        ' open.
        Dim Options As Form = Application.OpenForms.OfType(Of frmOptions)().Last()
        Options.Controls.OfType(Of TrackBar)().Single().Value = 150
        ' A slider value of 150 means 150 percent: 100 × 1.5 = 150 on each channel.
        Assert.Equal(Color.FromArgb(150, 150, 150), Shown(Part, Frame(Color.FromArgb(100, 100, 100))))
        'Closed by the user, the window is only hidden and can be shown again.
        Options.Close()
        Part.ShowOptionsDialog()
        Assert.True(Options.Visible)
        ' Disposing the window keeps it out of the OpenForms lookups of later tests.
        Options.Dispose()
    End Sub

    <Fact>
    Public Sub BrightnessAndContrastWorkInPercent()
        Dim Part As New clsImageManipulation
        Dim Col As Color = Color.FromArgb(200, 50, 100)
        Part.ReceiveCommand("CalcValue", 150)
        Part.ReceiveCommand("Brightness", Nothing)
        ' 150 percent brightness scales each channel and clips it: 200→300→255, 50→75, 100→150.
        Assert.Equal(Color.FromArgb(255, 75, 150), Shown(Part, Frame(Col)))
        Part.ReceiveCommand("Contrast", Nothing)
        ' Contrast spreads the channels around 128, for example (200−128)×1.5+128 = 236 and
        ' (50−128)×1.5+128 = 11. At 50 percent the same formula gives 164, 89 and 114.
        Assert.Equal(Color.FromArgb(236, 11, 86), Shown(Part, Frame(Col)))
        Part.ReceiveCommand("CalcValue", 50)
        Assert.Equal(Color.FromArgb(164, 89, 114), Shown(Part, Frame(Col)))
    End Sub

    <Fact>
    Public Sub BlurActsOnlyAboveOneHundred()
        Dim Part As New clsImageManipulation
        Dim Src As Bitmap = Frame(Color.Black)
        Using g As Graphics = Graphics.FromImage(Src)
            ' The white right half begins at column 16, so the sampled pixel sits on the black and
            ' white edge, where any blur changes it.
            g.FillRectangle(Brushes.White, 16, 0, 16, 40)
        End Using
        Part.ReceiveCommand("Blur", Nothing)
        Part.ReceiveCommand("CalcValue", 100)
        Assert.Equal(Color.FromArgb(255, 255, 255), Shown(Part, Src))
        Part.ReceiveCommand("CalcValue", 400)
        Assert.NotEqual(Color.FromArgb(255, 255, 255), Shown(Part, Src))
    End Sub

    <Fact>
    Public Sub NoiseReductionTakesTheWholeSlider()
        Dim Part As New clsImageManipulation
        Dim Col As Color = Color.FromArgb(200, 50, 100)
        Part.ReceiveCommand("NoiseReduction", Nothing)
        Part.ReceiveCommand("CalcValue", 1000)
        ' A uniform frame has no noise to remove, so the check is that the full slider value
        ' leaves it unchanged.
        Assert.Equal(Col, Shown(Part, Frame(Col)))
    End Sub

    <Fact>
    Public Sub DifferenceGrayComparesWithThePreviousFrame()
        Dim Part As New clsImageManipulation
        Part.ReceiveCommand("DifferenceGray", Nothing)
        Part.ReceiveCommand("CalcValue", 100)
        'The first frame has nothing to compare with and is shown unchanged.
        Assert.Equal(Color.FromArgb(200, 200, 200), Shown(Part, Frame(Color.FromArgb(200, 200, 200))))
        ' The two expected values fit mid-grey 128 plus half the change: a step from 200 to 100
        ' gives 178, and no change gives 128.
        Assert.Equal(Color.FromArgb(178, 178, 178), Shown(Part, Frame(Color.FromArgb(100, 100, 100))))
        Assert.Equal(Color.FromArgb(128, 128, 128), Shown(Part, Frame(Color.FromArgb(100, 100, 100))))
        'A bitmap sent with CalcBitmap takes the place of the previous frame.
        Part.ReceiveCommand("CalcBitmap", Frame(Color.FromArgb(200, 200, 200)))
        Assert.Equal(Color.FromArgb(178, 178, 178), Shown(Part, Frame(Color.FromArgb(100, 100, 100))))
    End Sub

    <Fact>
    Public Sub CalcIpiIsFreeAgainAfterAFailedRun()
        ' Calc is typed as Object, so the calls to CalcIpi and IsBusy below are late-bound on the
        ' private cCalc field.
        Dim Calc As Object = GetType(clsImageManipulation).GetField("cCalc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(New clsImageManipulation)
        'An Adjust array shorter than 12 entries fails the run.
        Assert.ThrowsAny(Of Exception)(Sub() Calc.CalcIpi(Frame(Color.Gray), 1.0F, 0.0F, 0, False, New Integer(4) {}))
        Assert.False(Calc.IsBusy)
        ' Passing Nothing as the Adjust array is expected to give a result.
        Assert.NotNull(Calc.CalcIpi(Frame(Color.Gray), 1.0F, 0.0F, 0, False, Nothing))
    End Sub

    <Fact>
    Public Sub UnknownCommandKeepsTheEffectAndBadValueSwitchesItOff()
        Dim Part As New clsImageManipulation
        Dim Col As Color = Color.FromArgb(200, 50, 100)
        Part.ReceiveCommand("Gray", Nothing)
        Part.ReceiveCommand("[2]NoSuchEffect", Nothing)
        Assert.Equal(Color.FromArgb(117, 117, 117), Shown(Part, Frame(Col)))
        Part.ReceiveCommand("CalcValue", "strong")
        ' The value "strong" is not a number, and the frame comes out unchanged.
        Assert.Equal(Col, Shown(Part, Frame(Col)))
    End Sub

End Class
