Imports TB_Interface
Imports TB_Interface.clsInterfaces
Imports In_TestbildGenerator.TB.Imaging.modImaging

Partial Public Class clsTestBildGenerator
    Implements VideoInputInterface
    Implements IDisposable
    Implements MouseKeyOutInterface
    Implements ComplexInOutInterface

    ''' <summary>
    ''' Guards m_ImageBufferArray: the tick holds it only while swapping in a new array, and the
    ''' ImageByteArray accessors take only this lock, so readers wait for that swap and not for the
    ''' drawing.
    ''' </summary>
    Private ImageSyncLockCurrentImage As New Object
    ''' <summary>
    ''' Outer lock held by the tick for the whole draw-and-copy step; ImageSyncLockCurrentImage is
    ''' always taken inside it, never the other way round, which keeps the two-lock order fixed.
    ''' </summary>
    Private ImageSyncLockForGraphics As New Object
    Private WithEvents fTestbildFormat As New frmTestBildFormat
    Private WithEvents fTestbildInput As New frmTestbildInput
    Private m_ImageBufferArray() As Byte
    Private m_Play As Boolean
    Private m_BitsPerPixel As Integer
    Private m_ImageSize As Size
    Private m_Stride As Integer
    ''' <summary>
    ''' Raised once per drawn frame, after the buffer has been replaced and size, stride and bits
    ''' per pixel have been updated, so handlers can read ImageByteArray with values that match.
    ''' </summary>
    Public Event ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As System.Drawing.Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer) Implements VideoInputInterface.ImageArrayIsReady
    Public Event PlayStateHasChanged(ByVal NewPlayState As Boolean) Implements TB_Interface.clsInterfaces.VideoInputInterface.PlayStateHasChanged
    Public Event SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object) Implements GlobalInterface.SendCommand
    Public Property ImageNeeded As Boolean Implements GlobalInterface.ImageNeeded
    ''' <summary>
    ''' Value drawn as an eight-bit column by TestBildDefault; it runs 1..255 and then wraps to 0.
    ''' </summary>
    Private BinaryCounter As Integer
    ''' <summary>
    ''' Index of the black cell in the bottom row of TestBildDefault; it advances one cell per
    ''' frame.
    ''' </summary>
    Private BottomCounter As Integer
    ''' <summary>
    ''' Its Tick drives all frame generation; it is enabled only by ConnectToCamera and stopped by
    ''' DisconnectFromCamera and Dispose.
    ''' </summary>
    Private WithEvents TimerGenerate As New Timer

    ''' <summary>
    ''' Returns whatever array the last tick stored; the setter replaces it under the same lock, and
    ''' the next tick overwrites it again.
    ''' </summary>
    Public Property ImageByteArray() As Byte() Implements VideoInputInterface.ImageByteArray
        Get
            SyncLock (ImageSyncLockCurrentImage)
                Return m_ImageBufferArray
            End SyncLock
        End Get
        Set(value As Byte())
            SyncLock (ImageSyncLockCurrentImage)
                m_ImageBufferArray = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Time of the last frame drawn by TestBildSimple or TestBildDefault; the difference to it is
    ''' the milliseconds value printed in the image.
    ''' </summary>
    Private m_FpsOldDate As Date
    Private m_GrabTime As Integer
    ''' <summary>
    ''' Updated only by TestBildSimple and TestBildDefault, so in moving-pen mode it keeps the last
    ''' value from another mode.
    ''' </summary>
    Public ReadOnly Property GrabTime() As Integer Implements VideoInputInterface.GrabTime
        Get
            Return m_GrabTime
        End Get
    End Property
    ''' <summary>
    ''' When True, the tick disposes and reallocates the bitmap and its Graphics on every frame
    ''' instead of reusing them.
    ''' </summary>
    Private m_MemoryOption As Boolean

    ''' <summary>
    ''' The camera name is ignored; connecting only starts the generator timer, and IsConnected
    ''' reports that timer's Enabled state.
    ''' </summary>
    Public Function ConnectToCamera(ByVal CameraName As String) As String Implements VideoInputInterface.ConnectToCamera
        TimerGenerate.Enabled = True
        Return "OK"
    End Function
    Public Function DisconnectFromCamera() As Integer Implements VideoInputInterface.DisconnectFromCamera
        TimerGenerate.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Reads back the timer interval in milliseconds; the setter clamps to 1..9999, for example 0
    ''' becomes 1 and 15000 becomes 9999, and mirrors the result into the format dialog.
    ''' </summary>
    Public Property FrameRateTime() As Integer Implements VideoInputInterface.FrameRateTime
        Get
            Return TimerGenerate.Interval
        End Get
        Set(value As Integer)
            Dim time As Integer = value
            time = Math.Max(1, time)
            time = Math.Min(9999, time)
            TimerGenerate.Interval = time
            fTestbildFormat.FrameRateTime = TimerGenerate.Interval
        End Set
    End Property
    Private m_LocalBitmap As Bitmap
    ''' <summary>
    ''' Selected pattern: 0 default, 1 simple, 2 moving pen; any other value draws nothing new, but
    ''' the tick still copies and publishes the bitmap.
    ''' </summary>
    Private m_TestbildIndex As Integer
    ''' <summary>
    ''' Frame number sent with ImageArrayIsReady; it counts 1..32766, and the increment that reaches
    ''' Int16.MaxValue resets it to 0.
    ''' </summary>
    Private m_ImageIdentifier As Integer
    ''' <summary>
    ''' L is ByRef, so a Nothing list is replaced by a new one the caller receives; each call
    ''' appends one entry, so calling twice on the same list adds it twice.
    ''' </summary>
    Public Sub GetCameras(ByRef L As System.Collections.Generic.List(Of String)) Implements VideoInputInterface.GetCameras
        If L Is Nothing Then
            L = New List(Of String)
        End If
        L.Add("Test image")
    End Sub
    Public ReadOnly Property HasFormatDialog() As Boolean Implements VideoInputInterface.HasFormatDialog
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property HasInputDialog() As Boolean Implements VideoInputInterface.HasInputDialog
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsConnected() As Boolean Implements VideoInputInterface.IsConnected
        Get
            Return TimerGenerate.Enabled
        End Get
    End Property

    ''' <summary>
    ''' When False the generator is not stopped; the tick only limits itself to about one frame per
    ''' 200 ms.
    ''' </summary>
    Public Property Play() As Boolean Implements VideoInputInterface.Play
        Get
            Return m_Play
        End Get
        Set(value As Boolean)
            m_Play = value
            ' Raised on every assignment, even when the value is unchanged.
            RaiseEvent PlayStateHasChanged(m_Play)
        End Set
    End Property

    Public Function ShowFormatDialog() As Boolean Implements VideoInputInterface.ShowFormatDialog
        fTestbildFormat.Show()
        Return True
    End Function
    Public Function ShowInputDialog() As Boolean Implements VideoInputInterface.ShowInputDialog
        fTestbildInput.Show()
        Return True
    End Function
    Private m_ExitActive As Boolean
    Private m_StartActive As Boolean

    Private m_LinkId As Integer
    Private m_ClassKeyName As String = "TST"
    Private m_ClassDescription As String = "Generates a test image with motion and changing colors"
    Private m_ClassAboutInfo As String = "Sample Devices Ltd"
    Private m_gr As Graphics
    ''' <summary>
    ''' Created lazily by the first pattern that draws text, sized by the Gridsize of that call in
    ''' pixels, then reused for later frames and disposed in Dispose.
    ''' </summary>
    Private Fnt As Font

    Private PixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
    Private m_CommandDictionary As New Dictionary(Of String, Object)
    Private m_ClassOrdnerNumber As Integer
    ''' <summary>
    ''' Time of the last tick that went on to draw; used only for the 200 ms throttle while not
    ''' playing.
    ''' </summary>
    Private OldGrabDate As Date = Now
    ''' <summary>
    ''' Points added by left clicks, passed to each moving pen by TrimToMovings, emptied by
    ''' ClearTextPoints or ClearTextList, and written to disk by SaveTextList.
    ''' </summary>
    Private TextList As New List(Of Point)
    Private m_Dongle As DongleEnum
    ''' <summary>
    ''' One frame: throttle, make sure a bitmap of the current size and format exists, draw the
    ''' selected pattern, copy the pixels into the shared buffer, update size, stride and bits per
    ''' pixel, then raise ImageArrayIsReady.
    ''' </summary>
    Private Sub TimerGenerate_Tick(sender As Object, e As System.EventArgs) Handles TimerGenerate.Tick
        Dim FontSize As Integer = 10
        ' Example while paused: ticks every 100 ms draw only every second tick, because a tick 100
        ' ms after the last drawn one leaves before OldGrabDate is updated.
        If Me.Play = False Then
            Dim DiffDate As TimeSpan = Now.Subtract(OldGrabDate)
            If DiffDate.TotalMilliseconds < 200 Then Exit Sub
        End If
        OldGrabDate = Now


        If Now.Year > 2008 Then
            Debug.WriteLine(Now.Ticks.ToString)
            ' Each tick writes the tick count to the debug output; when its decimal text ends in
            ' 0000 a modal message box is shown, and this tick waits until it is closed.
            If Now.Ticks.ToString.EndsWith("0000") Then
                MsgBox("Software is out of date. please download the current version at www.testpattern-vendor.example or www.devices-vendor.example", MsgBoxStyle.Exclamation, "ERROR DEMO")
            End If
        End If


        ' Nothing is drawn until ImageSize has a nonzero width and height, because a Bitmap cannot
        ' be created with a zero dimension.
        If m_ImageSize.Width = 0 Or m_ImageSize.Height = 0 Then Exit Sub
        ' A new bitmap is needed when the memory option is on, when BppHasChaged has dropped the
        ' old one, or when ImageSize no longer matches it.
        If m_MemoryOption = True OrElse (m_LocalBitmap Is Nothing OrElse m_LocalBitmap.Size <> m_ImageSize) Then
            ' The Graphics draws onto the bitmap, so it goes first; setting m_gr to Nothing makes
            ' the locked block below create one for the new bitmap.
            If m_gr IsNot Nothing Then m_gr.Dispose()
            If m_LocalBitmap IsNot Nothing Then m_LocalBitmap.Dispose()
            m_LocalBitmap = New Bitmap(m_ImageSize.Width, m_ImageSize.Height, PixelFormat)
            m_gr = Nothing
        End If

        ' Drawing and copying happen under the outer lock, so a frame is copied only after its
        ' pattern is complete.
        SyncLock ImageSyncLockForGraphics
            m_ImageIdentifier += 1
            If m_ImageIdentifier >= Int16.MaxValue Then m_ImageIdentifier = 0
            If m_gr Is Nothing Then m_gr = Graphics.FromImage(m_LocalBitmap)

            ' Each pattern draws into the same m_gr; TestBildSimple never clears it, so unless the
            ' bitmap was just recreated, cells from earlier frames stay until painted over.
            Select Case m_TestbildIndex
                Case 0
                    TestBildDefault(m_gr, m_ImageSize, FontSize)
                Case 1
                    TestBildSimple(m_gr, m_ImageSize, FontSize)
                Case 2
                    TestBildMovingPen(m_gr, m_ImageSize, FontSize)
            End Select

            SyncLock ImageSyncLockCurrentImage
                m_ImageBufferArray = BitmapDataToArray(m_LocalBitmap, m_LocalBitmap.PixelFormat)
            End SyncLock
        End SyncLock
        ' The size is read back from the bitmap, which equals m_ImageSize here; the stride comes
        ' from GetScanline with the current pixel format, matching the format the bitmap was
        ' created with.
        m_ImageSize = m_LocalBitmap.Size
        Stride = GetScanline(m_ImageSize, Me.PixelFormat)
        ' Converts bytes per pixel to bits, so a result of 3 gives 24.
        m_BitsPerPixel = BytesInPixelFormat(m_LocalBitmap.PixelFormat) * 8
        RaiseEvent ImageArrayIsReady(m_ImageIdentifier, m_ImageSize, m_BitsPerPixel, Stride)
    End Sub

    ''' <summary>
    ''' Seed is the tick count modulo 256, so only 256 different random sequences are possible.
    ''' </summary>
    Dim Rand As New Random(CInt(Now.Ticks Mod 256))
    Dim Movings As New List(Of clsMovingPen)

    ''' <summary>
    ''' Creates one pen if none exist, lets each pen draw, then marks each click since the last
    ''' frame with a 6x6 red dot whose top edge is at the click and which is centred on its X.
    ''' </summary>
    Private Sub TestBildMovingPen(ByRef gr As Graphics, S As Size, Gridsize As Integer)
        If Movings Is Nothing OrElse Movings.Count = 0 Then
            TrimToMovings(1)
        End If
        For Each Moving As clsMovingPen In Movings
            Moving.TestBildMovingPen(gr, S, Gridsize)
        Next
        For Each Pu As Point In MousePointList
            gr.FillEllipse(Brushes.Red, New Rectangle(Pu.X - 3, Pu.Y, 6, 6))
        Next
        ' Clicks are therefore shown in a single frame only; in the other two patterns the list is
        ' not emptied here and keeps growing.
        MousePointList.Clear()
    End Sub

    ''' <summary>
    ''' Paints random coloured cells of 2*Gridsize pixels, white grid lines through the centre, then
    ''' the grey label box with the frame time and the current tick count.
    ''' </summary>
    Private Sub TestBildSimple(ByRef gr As Graphics, S As Size, Gridsize As Integer)
        If Fnt Is Nothing Then
            Fnt = New Font("ARIAL", Gridsize, FontStyle.Regular, GraphicsUnit.Pixel)
        End If
        Dim RightGrayColor As Color = Color.FromArgb(162, 162, 162)
        Dim SLeft, [STop] As Integer
        ' Offsets align the cells to the centre grid lines; for width 650 and Gridsize 10, 325/20
        ' = 16.25, the fraction .25 gives SLeft = 0.75*20 = 15, so cells start at -15, 5, ...,
        ' with one edge at 325.
        Dim Rest As Single = CSng(S.Width / 2 / (Gridsize * 2)) Mod 1
        SLeft = (1 - Rest) * (Gridsize * 2)
        Rest = CSng(S.Height / 2 / (Gridsize * 2)) Mod 1
        [STop] = (1 - Rest) * (Gridsize * 2)
        For SBreit As Integer = 0 To S.Width + Gridsize * 2 Step Gridsize * 2
            For SHoeh As Integer = 0 To S.Height + Gridsize * 2 Step Gridsize * 2
                ' Each cell has a one-in-five chance per frame to be repainted; Random.Next(255)
                ' yields 0..254 per channel.
                If Rand.Next(5) = 0 Then
                    Using B As New SolidBrush(Color.FromArgb(Rand.Next(255), Rand.Next(255), Rand.Next(255)))
                        gr.FillRectangle(B, New Rectangle(SBreit - SLeft, SHoeh - [STop], Gridsize * 2, Gridsize * 2))
                    End Using
                End If
            Next
        Next

        ' Lines are stepped from the centre outwards in both directions, so a line always passes
        ' through the centre and the centre line is drawn twice.
        Dim P As New Pen(Color.FromArgb(255, 255, 255), 2)
        'Gridlinien
        For W As Integer = CInt(S.Width / 2) To 0 Step -Gridsize * 2
            gr.DrawLine(P, W, 0, W, S.Height)
        Next
        For W As Integer = CInt(S.Width / 2) To S.Width - 1 Step Gridsize * 2
            gr.DrawLine(P, W, 0, W, S.Height)
        Next
        For H As Integer = CInt(S.Height / 2) To 0 Step -Gridsize * 2
            gr.DrawLine(P, 0, H, S.Width, H)
        Next
        For H As Integer = CInt(S.Height / 2) To S.Height - 1 Step Gridsize * 2
            gr.DrawLine(P, 0, H, S.Width, H)
        Next
        P.Dispose()

        Dim SolidBrush As New SolidBrush(RightGrayColor)
        ' Background for the two text lines: for width 640 and Gridsize 10 it spans x 241..399 and
        ' y 1..39, just below 16 by 4 grid units.
        gr.FillRectangle(SolidBrush, Rectangle.FromLTRB(CInt(m_LocalBitmap.Width / 2 - Gridsize * 8 + 1), 1, CInt(m_LocalBitmap.Width / 2 + Gridsize * 8 - 1), Gridsize * 4 - 1))
        SolidBrush.Dispose()


        ' Milliseconds since the previous frame drawn by TestBildSimple or TestBildDefault,
        ' centred in the top box.
        Dim s1 As String = (Now.Subtract(m_FpsOldDate).TotalMilliseconds) & "ms"
        Dim StrBreit As Single = gr.MeasureString(s1, Fnt).Width
        gr.DrawString(s1, Fnt, Brushes.Black, (m_LocalBitmap.Width - StrBreit) / 2, 4)
        ' A second Now is read here, so GrabTime can differ slightly from the printed value.
        m_GrabTime = Now.Subtract(m_FpsOldDate).TotalMilliseconds
        m_FpsOldDate = Now
        s1 = Now.Ticks
        StrBreit = gr.MeasureString(s1, Fnt).Width
        ' The tick count is drawn one text height plus 4 pixels lower, below the milliseconds
        ' line.
        gr.DrawString(s1, Fnt, Brushes.Black, (m_LocalBitmap.Width - StrBreit) / 2, gr.MeasureString(s1, Fnt).Height + 4)
    End Sub

    ''' <summary>
    ''' Clears to grey and draws the binary counter columns, the moving bottom marker, the centre
    ''' grid, a centred square colour chart, and the grey box with the frame time and tick count.
    ''' </summary>
    Private Sub TestBildDefault(ByRef gr As Graphics, S As Size, Gridsize As Integer)
        Dim RightGrayColor As Color = Color.FromArgb(162, 162, 162)
        gr.Clear(RightGrayColor)
        If Fnt Is Nothing Then
            Fnt = New Font("ARIAL", Gridsize, FontStyle.Regular, GraphicsUnit.Pixel)
        End If

        Dim NewRect As Rectangle

        Dim SLeft, [STop] As Integer

        ' Unlike TestBildSimple the fraction itself is used: width 650, Gridsize 10 gives 325/20 =
        ' 16.25, so SLeft = 5, which lies on the grid line at 325 - 16*20.
        Dim Rest = S.Width / 2 / (Gridsize * 2) Mod 1

        SLeft = (Rest * (Gridsize * 2))

        Rest = S.Height / 2 / (Gridsize * 2) Mod 1
        [STop] = (Rest * (Gridsize * 2))

        ' The Integer is narrowed to Byte when passed to ByteToBitsString; the wrap at 256 keeps
        ' it in range.
        BinaryCounter += 1
        If BinaryCounter >= 256 Then BinaryCounter = 0
        'Binärer Balken oben und unten
        Dim bs As String = ByteToBitsString(BinaryCounter)
        For I As Single = 0 To bs.Length - 1 Step 1
            If bs.Substring(I, 1) = "1" Then

                gr.FillRectangle(Brushes.Black, New Rectangle(SLeft, (bs.Length - I - 1) * (Gridsize * 2) + [STop], Gridsize * 2, Gridsize * 2))
            Else

                gr.FillRectangle(Brushes.LightGray, New Rectangle(SLeft, (bs.Length - I - 1) * (Gridsize * 2) + [STop], Gridsize * 2, Gridsize * 2))
            End If
        Next I
        ' Same column mirrored at the right edge, width - cell - SLeft.
        For I As Single = 0 To bs.Length - 1 Step 1
            If bs.Substring(I, 1) = "1" Then


                gr.FillRectangle(Brushes.Black, New Rectangle(m_LocalBitmap.Width - (Gridsize * 2) - SLeft, (bs.Length - I - 1) * (Gridsize * 2) + [STop], Gridsize * 2, Gridsize * 2))
            Else

                gr.FillRectangle(Brushes.LightGray, New Rectangle(m_LocalBitmap.Width - (Gridsize * 2) - SLeft, (bs.Length - I - 1) * (Gridsize * 2) + [STop], Gridsize * 2, Gridsize * 2))
            End If
        Next I

        ' Loops 0 through (width-cell)/cell cells; for width 640 and 20-pixel cells that is 0..31,
        ' and only the cell whose index equals BottomCounter is black.
        For I As Single = 0 To (m_LocalBitmap.Width - (Gridsize * 2)) / (Gridsize * 2) Step 1
            If Fix(I) = BottomCounter Then

                gr.FillRectangle(Brushes.Black, New Rectangle(SLeft + (Gridsize * I * 2), m_LocalBitmap.Height - (Gridsize * 2) - [STop], Gridsize * 2, Gridsize * 2))
            Else

                gr.FillRectangle(Brushes.LightGray, New Rectangle(SLeft + (Gridsize * I * 2), m_LocalBitmap.Height - (Gridsize * 2) - [STop], Gridsize * 2, Gridsize * 2))
            End If
        Next I
        BottomCounter += 1
        ' BottomCounter wraps once it passes the last index, so for width 640 it cycles 0..31.
        If BottomCounter > ((m_LocalBitmap.Width - (Gridsize * 2)) / (Gridsize * 2)) Then BottomCounter = 0

        Dim P As New Pen(Color.FromArgb(255, 255, 255), 2)
        'Gridlinien
        For W As Integer = CInt(S.Width / 2) To 0 Step -Gridsize * 2
            gr.DrawLine(P, W, 0, W, S.Height)
        Next
        For W As Integer = CInt(S.Width / 2) To S.Width - 1 Step Gridsize * 2
            gr.DrawLine(P, W, 0, W, S.Height)
        Next
        For H As Integer = CInt(S.Height / 2) To 0 Step -Gridsize * 2
            gr.DrawLine(P, 0, H, S.Width, H)
        Next
        For H As Integer = CInt(S.Height / 2) To S.Height - 1 Step Gridsize * 2
            gr.DrawLine(P, 0, H, S.Width, H)
        Next
        P.Dispose()
        '90%K/R
        NewRect = New Rectangle(0, 0, S.Width / 10 * 9, S.Height / 10 * 9)
        ' For 640x480 the 90 percent box is 576x432 centred at (32,24); the chart uses the square
        ' of its shorter side, 432x432 at (104,24).
        NewRect = New Rectangle((S.Width - NewRect.Width) / 2, (S.Height - NewRect.Height) / 2, NewRect.Width, NewRect.Height)
        Dim urect As Rectangle
        If NewRect.Width > NewRect.Height Then
            urect = New Rectangle((S.Width - NewRect.Height) / 2, (S.Height - NewRect.Height) / 2, NewRect.Height, NewRect.Height)
        Else
            urect = New Rectangle((S.Width - NewRect.Width) / 2, (S.Height - NewRect.Width) / 2, NewRect.Width, NewRect.Width)
        End If
        NewRect = urect
        ' urect keeps only the square's size, for drawing the chart into its own bitmap at the
        ' origin.
        urect = New Rectangle(0, 0, urect.Width, urect.Height)

        ' The chart is built in Bm and then copied at the same size into NewRect, so its shapes
        ' can be placed relative to the square.
        Dim Bm As New Bitmap(urect.Width, urect.Height)
        Using bg As Graphics = Graphics.FromImage(Bm)
            FillRainbowCircle(bg, Bm.Size)
            ' Large red, lime and blue squares of 6*Gridsize sit at one and two thirds across the
            ' upper part and centred in the lower quarter; the row below uses 4*Gridsize squares
            ' at each seventh of the width.
            bg.FillRectangle(Brushes.Red, New Rectangle(Bm.Width / 3 * 1 - (Gridsize * 3), Bm.Height / 3 * 1 - (Gridsize * 7), Gridsize * 6, Gridsize * 6))
            bg.FillRectangle(Brushes.Lime, New Rectangle(Bm.Width / 3 * 2 - (Gridsize * 3), Bm.Height / 3 * 1 - (Gridsize * 7), Gridsize * 6, Gridsize * 6))
            bg.FillRectangle(Brushes.Blue, New Rectangle(Bm.Width / 6 * 3 - (Gridsize * 3), Bm.Height / 4 * 3 - (Gridsize * 0), Gridsize * 6, Gridsize * 6))

            bg.FillRectangle(Brushes.Yellow, New Rectangle(Bm.Width / 7 * 1 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))
            bg.FillRectangle(Brushes.Cyan, New Rectangle(Bm.Width / 7 * 2 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))
            bg.FillRectangle(Brushes.Lime, New Rectangle(Bm.Width / 7 * 3 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))
            bg.FillRectangle(Brushes.Magenta, New Rectangle(Bm.Width / 7 * 4 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))
            bg.FillRectangle(Brushes.Red, New Rectangle(Bm.Width / 7 * 5 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))
            bg.FillRectangle(Brushes.Blue, New Rectangle(Bm.Width / 7 * 6 - (Gridsize * 2), Bm.Height / 6 * 2, Gridsize * 4, Gridsize * 4))

            ' Each one-pixel-high bitmap is half black, half white; the TextureBrush tiles it,
            ' giving vertical stripes 6, 5, 4, 3, 2 and 1 pixels wide across the six squares.
            Using bm1 As New Bitmap(12, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using

                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 1 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using
            Using bm1 As New Bitmap(10, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using
                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 2 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using

            Using bm1 As New Bitmap(8, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using
                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 3 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using


            Using bm1 As New Bitmap(6, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using
                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 4 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using

            Using bm1 As New Bitmap(4, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using
                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 5 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using

            Using bm1 As New Bitmap(2, 1)
                Using gr1 As Graphics = Graphics.FromImage(bm1)
                    gr1.FillRectangle(Brushes.Black, New Rectangle(0, 0, bm1.Width / 2, bm1.Height))
                    gr1.FillRectangle(Brushes.White, New Rectangle(bm1.Width / 2, 0, bm1.Width / 2, bm1.Height))
                End Using
                Using Tb As New TextureBrush(bm1)
                    bg.FillRectangle(Tb, New Rectangle(Bm.Width / 7 * 6 - (Gridsize * 2), Bm.Height / 9 * 5, Gridsize * 4, Gridsize * 4))
                End Using
            End Using

            ' Anti-aliasing is enabled only for the white ring inset 5 percent, and reset
            ' afterwards so later fills keep hard edges.
            bg.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using Pw As New Pen(Color.White, 3)
                bg.DrawEllipse(Pw, New Rectangle(Bm.Width * 0.05 - 0, Bm.Height * 0.05 - 0, Bm.Width * 0.9, Bm.Height * 0.9))
            End Using
            bg.SmoothingMode = Drawing2D.SmoothingMode.None
        End Using
        ' Bm is a fresh bitmap per frame and is disposed right after being copied.
        gr.DrawImage(Bm, NewRect)
        Bm.Dispose()
        Dim SolidBrush As New SolidBrush(RightGrayColor)
        gr.FillRectangle(SolidBrush, Rectangle.FromLTRB(CInt(m_LocalBitmap.Width / 2 - Gridsize * 8 + 1), 1, CInt(m_LocalBitmap.Width / 2 + Gridsize * 8 - 1), Gridsize * 4 - 1))
        SolidBrush.Dispose()

        'Fpsberechnung
        Dim s1 As String = (Now.Subtract(m_FpsOldDate).TotalMilliseconds) & "ms"
        Dim StrBreit As Double = gr.MeasureString(s1, Fnt).Width
        gr.DrawString(s1, Fnt, Brushes.Black, (m_LocalBitmap.Width - StrBreit) / 2, 4)
        m_GrabTime = Now.Subtract(m_FpsOldDate).TotalMilliseconds
        m_FpsOldDate = Now
        s1 = Now.Ticks
        StrBreit = gr.MeasureString(s1, Fnt).Width
        gr.DrawString(s1, Fnt, Brushes.Black, (m_LocalBitmap.Width - StrBreit) / 2, gr.MeasureString(s1, Fnt).Height + 4)

    End Sub

    ''' <summary>
    ''' Builds eight characters from the most significant bit down by shifting a mask from &amp;H80;
    ''' for example 5 gives "00000101".
    ''' </summary>
    Public Function ByteToBitsString(inByte As Byte) As String
        Dim mask As Byte = &H80 '10000000
        Dim bit As String = ""
        For s As Integer = 1 To 8
            If (inByte And mask) = mask Then
                bit &= "1"
            Else
                bit &= "0"
            End If
            mask >>= 1
        Next
        Return bit
    End Function

    ''' <summary>
    ''' Fills a rainbow disc of 0.9 of the radius, rotated by an angle that swings with the system
    ''' tick count, using a path gradient from a white centre.
    ''' </summary>
    Private Sub FillRainbowCircle(ByRef gr As Graphics, CircleSize As Size)
        Dim cx As Integer = CircleSize.Width \ 2
        Dim cy As Integer = CircleSize.Height \ 2
        Dim r As Integer = Math.Min(cx, cy)

        Const degreesPerColor As Double = 360 / 7

        ' Seven points on the circle starting at the top and 360/7, about 51.4 degrees, apart form
        ' the heptagon path; each gets one surround colour, in order.
        Dim pts(6) As Point
        Dim theta As Double = -Math.PI / 2  ' Start at the top.
        Dim rad_per_color As Double = degreesPerColor * Math.PI / 180.0
        For a As Integer = 0 To 6
            pts(a).X = cx + CInt(r * Math.Cos(theta))
            pts(a).Y = cy + CInt(r * Math.Sin(theta))
            theta += rad_per_color
        Next
        ' TickCount/5000 is used as radians, so the rotation angle (sin+1)*180 swings through
        ' 0..360 degrees with a period of about 31.4 seconds.
        Dim deg As Single = System.Environment.TickCount / 5000
        ' Make the path gradient brush.
        Using brush As New Drawing2D.PathGradientBrush(pts)
            brush.CenterColor = Color.White
            brush.SurroundColors = New Color() { _
                Color.Red, _
                Color.Orange, _
                Color.Yellow, _
                Color.Lime, _
                Color.Blue, _
                Color.Indigo, _
                Color.Purple _
            }

            ' Translating to the centre, rotating and translating back turns the fill around the
            ' disc's centre instead of the bitmap's corner.
            gr.TranslateTransform(cx, cy)

            ' Rotate.
            gr.RotateTransform(CSng((Math.Sin(deg) + 1) * 180))

            ' Translate back.
            gr.TranslateTransform(-cx, -cy)
            gr.FillEllipse(brush, New Rectangle(CInt(cx - r * 0.9), CInt(cy - r * 0.9), CInt(1.8 * r), CInt(1.8 * r)))
            ' The caller keeps drawing with the same Graphics, so the rotation must be removed
            ' here.
            gr.ResetTransform()
        End Using
    End Sub
    Public Property BitsPerPixel() As Integer Implements VideoInputInterface.BitsPerPixel
        Get
            Return m_BitsPerPixel
        End Get
        Set(value As Integer)
            m_BitsPerPixel = value
        End Set
    End Property
    ''' <summary>
    ''' Also pushes the new size to every existing moving pen; pens created later get it in
    ''' TrimToMovings.
    ''' </summary>
    Public Property ImageSize() As Size Implements VideoInputInterface.ImageSize
        Get
            Return m_ImageSize
        End Get
        Set(value As Size)
            m_ImageSize = value
            For Each Moving As clsMovingPen In Movings
                Moving.ImageSize = m_ImageSize
            Next
        End Set
    End Property

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub

    ReadOnly Property ClassIcon48x48() As Bitmap Implements GlobalInterface.ClassIcon48x48
        Get
            Return My.Resources.testbild_generator
        End Get
    End Property
    ''' <summary>
    ''' Sets up a 640x480 default, a 100 ms interval and the MovingPen folder next to the
    ''' executable; the timer stays off until ConnectToCamera.
    ''' </summary>
    Public Sub New()
        ' Attached before TestBildSize is assigned, so a FormatHasChanged raised by that
        ' assignment reaches ImageSize; until ImageSize is nonzero every tick returns early.
        AddHandler fTestbildFormat.FormatHasChanged, AddressOf fTestbildFormat_FormatHasChanged
        fTestbildFormat.TestBildSize = New Size(640, 480)
        m_FpsOldDate = Now
        FrameRateTime = 100

        fTestbildFormat.MemoryOption = False
        Try
            ' This folder is the start folder of the list dialogs and the folder the auto file
            ' loader scans for .ptl files.
            AutoFileLoaderDirectory = New IO.DirectoryInfo(Application.StartupPath & "\MovingPen")
            If AutoFileLoaderDirectory.Exists = False Then
                AutoFileLoaderDirectory.Create()
            End If
        Catch ex As Exception
            Stop
        End Try
    End Sub

    Private Sub fTestbildFormat_FormatHasChanged()
        Me.ImageSize = fTestbildFormat.TestBildSize
    End Sub

    ''' <summary>
    ''' Only drops the bitmap; the next tick sees it missing and recreates bitmap and Graphics in
    ''' the new format.
    ''' </summary>
    Private Sub fTestbildFormat_BppHasChaged(ByVal NewFormat As System.Drawing.Imaging.PixelFormat) Handles fTestbildFormat.BppHasChaged
        Me.PixelFormat = NewFormat
        If m_gr IsNot Nothing Then m_gr.Dispose()
        If m_LocalBitmap IsNot Nothing Then m_LocalBitmap.Dispose()
        Me.m_LocalBitmap = Nothing
    End Sub


    ''' <summary>
    ''' Unlike the FrameRateTime setter, no clamping happens on this path.
    ''' </summary>
    Private Sub fTestbildFormat_FrameRateHasChanged() Handles fTestbildFormat.FrameRateHasChanged
        TimerGenerate.Interval = fTestbildFormat.FrameRateTime
    End Sub

    Private Sub fTestbildFormat_MemoryOptionHasChanged(ByVal NewValue As Boolean) Handles fTestbildFormat.MemoryOptionHasChanged
        Me.m_MemoryOption = NewValue
    End Sub
    Private Sub fTestbildInput_TestBildSelectionHasChanged(ByVal NewIndex As Integer) Handles fTestbildInput.TestBildSelectionHasChanged
        m_TestbildIndex = NewIndex
    End Sub
    ''' <summary>
    ''' Accepts a string or a List(Of String); a lone string without "|" gets one appended so it
    ''' splits into a mode and an empty value, and any exception is swallowed, so False is always
    ''' returned.
    ''' </summary>
    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements GlobalInterface.AdditionalModulFunction
        Dim back As Boolean = False
        Dim actstr As String
        Dim mode As String
        Dim value As String
        Dim oListe As List(Of String)

        Try
            If VariantData.GetType Is GetType(String) Then
                oListe = New List(Of String)
                actstr = CStr(VariantData)
                If actstr.Contains("|") = False Then actstr = actstr & "|"
                oListe.Add(actstr)
            Else
                oListe = CType(VariantData, List(Of String))
            End If

            For Each actstr In oListe
                If actstr IsNot Nothing Then
                    If actstr.Contains("|") Then
                        mode = actstr.Split("|"c)(0)
                        value = actstr.Split("|"c)(1)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return back
    End Function
    Public Property ExitActive() As Boolean Implements GlobalInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            m_ExitActive = value
        End Set
    End Property

    Public Property StartActive() As Boolean Implements GlobalInterface.StartActive
        Get
            Return m_StartActive
        End Get
        Set(ByVal value As Boolean)
            m_StartActive = value
        End Set
    End Property
#Region "CommandInterface"
    Public Property ClassKeyName() As String Implements GlobalInterface.ClassKeyName
        Get
            Return m_ClassKeyName
        End Get
        Set(ByVal value As String)
            m_ClassKeyName = value
        End Set
    End Property

    Public Property ClassDescription() As String Implements GlobalInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(ByVal value As String)
            m_ClassDescription = value
        End Set
    End Property

    Public ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements GlobalInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, which as an Integer is 0, for every command.
    ''' </summary>
    Public Function ReceiveCommand(Cmd As String, Value As Object) As Integer Implements GlobalInterface.ReceiveCommand
        Return Nothing
    End Function
    Public Property ClassOrdnerNumber() As Integer Implements GlobalInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(value As Integer)
            m_ClassOrdnerNumber = value
        End Set
    End Property
#End Region

#Region "MouseKeyOutInterface.IMouseKeyOutInterface"
    Public Event KeyboardKeyDownEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Implements MouseKeyOutInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseDownEvent
    Public Event MouseMoveEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseMoveEvent
    Public Event MouseUpEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseUpEvent

    ''' <summary>
    ''' Overwritten by each tick with the value from GetScanline.
    ''' </summary>
    Public Property Stride As Integer Implements VideoInputInterface.Stride
        Get
            Return m_Stride
        End Get
        Set(value As Integer)
            m_Stride = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the pen list from scratch: the event handler is detached from every old pen, then
    ''' Count new pens get the current size, the text list and the current auto file, which may be
    ''' Nothing.
    ''' </summary>
    Private Sub TrimToMovings(Count As Integer)

        While Movings.Count > 0
            RemoveHandler Movings(0).SelectNextFile, AddressOf SelectNextFile
            Movings(0) = Nothing
            Movings.RemoveAt(0)
        End While
        For I As Integer = 1 To Count
            Dim n As New clsMovingPen
            ' Only the last pen created is subscribed, so a single pen drives SelectNextFile.
            If I = Count Then AddHandler n.SelectNextFile, AddressOf SelectNextFile
            n.ImageSize = ImageSize
            n.TextList = TextList
            n.LoadTextList(AutoFileLoaderFile)
            Movings.Add(n)

        Next
    End Sub
    ''' <summary>
    ''' Besides emptying the points, asks every pen to clear its background at the minute one minute
    ''' from now; at 14:59 that is minute 0.
    ''' </summary>
    Public Sub ClearTextPoints()
        TextList.Clear()
        For Each Moving As clsMovingPen In Movings
            Moving.MovingPenClearBackgroundMinute = (Now.Add(New TimeSpan(0, 1, 0))).Minute
        Next
    End Sub
    Public Sub AddTextPoint(Position As Point)
        TextList.Add(Position)
    End Sub
    Public Sub KeyboardKeyDownExt(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownExt
    End Sub

    Public Sub KeyboardKeyPressExt(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressExt
    End Sub

    Public Sub KeyboardKeyUpExt(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpExt
    End Sub

    ''' <summary>
    ''' Turns the auto file loader off; cancelling the dialog passes Nothing to every pen.
    ''' </summary>
    Public Sub LoadTextList()
        Dim opdia As New OpenFileDialog
        opdia.Filter = "PointList (*.ptl)|*.ptl"
        opdia.InitialDirectory = AutoFileLoaderDirectory.FullName
        AutoFileLoaderOn = False
        If opdia.ShowDialog = Windows.Forms.DialogResult.OK Then
            AutoFileLoaderFile = New IO.FileInfo(opdia.FileName)
        Else
            AutoFileLoaderFile = Nothing
        End If
        For Each Moving As clsMovingPen In Movings
            Moving.LoadTextList(AutoFileLoaderFile)
        Next

    End Sub
    Private AutoFileLoaderFile As IO.FileInfo
    Private AutoFileLoaderDirectory As IO.DirectoryInfo
    Private AutoFileLoaderOn As Boolean

    ''' <summary>
    ''' Left click records the point for the pens and for the red click dots; right click opens a
    ''' numbered text menu.
    ''' </summary>
    Public Sub MouseDownExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownExt
        Dim Aufl As String
        If e.Button = Windows.Forms.MouseButtons.Left Then
            AddTextPoint(New Point(e.X, e.Y))
            MousePointList.Add(New Point(e.X, e.Y))
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Any answer other than 1..5, including the empty string from Cancel, does nothing.
            Aufl = InputBox("Select any option: " & vbCrLf & _
                            "1: Load a list" & vbCrLf & _
                            "2: Save a list" & vbCrLf & _
                            "3: Clear points" & vbCrLf & _
                            "4: Auto file loader" & vbCrLf & _
                            "5: Set counts of moving objects")
            Select Case Aufl
                Case "1"
                    LoadTextList()
                Case "2"
                    SaveTextList()
                Case "3"
                    ClearTextList()
                Case "4"
                    AutoFileLoader()
                Case "5"
                    SetNewCounts()
            End Select
        End If
    End Sub
    Private SourcePosition As PointF
    ''' <summary>
    ''' Clicks waiting to be drawn as red dots; emptied only by TestBildMovingPen.
    ''' </summary>
    Private MousePointList As New List(Of Point)
    Private Sub SetNewCounts()
        Try
            ' Val reads a leading number, so Cancel or text gives 0, which becomes 1, and 250
            ' becomes 100; a conversion error is swallowed and leaves the pens unchanged.
            Dim newcnt As Integer = CInt(Val(InputBox("How many objects should be present?", "Movings", "1")))
            newcnt = Math.Max(1, newcnt)
            newcnt = Math.Min(100, newcnt)
            TrimToMovings(newcnt)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Yes turns the loader on and loads the first .ptl file; No turns it off and gives every pen
    ''' Nothing.
    ''' </summary>
    Private Sub AutoFileLoader()
        If MessageBox.Show("Use auto file loader?", "Auto file loader", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            AutoFileLoaderOn = True
            Try
                AutoFileLoaderDirectory = New IO.DirectoryInfo(AutoFileLoaderDirectory.FullName)
                SelectNextFile(True)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            AutoFileLoaderOn = False
            AutoFileLoaderFile = Nothing
            For Each Moving As clsMovingPen In Movings
                Moving.LoadTextList(AutoFileLoaderFile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves to the .ptl file after the current one in the order GetFiles returns, or to the first
    ''' when Reset is True or no later file exists; with files a, b, c, current b gives c and
    ''' current c gives a.
    ''' </summary>
    Private Sub SelectNextFile(Reset As Boolean)
        Dim found As Boolean = False
        Dim WaitFor As Boolean = False
        'A pass through a list ends: the next file only while the auto file loader is on.
        If Not AutoFileLoaderOn Then Exit Sub
        ' A new DirectoryInfo is created so files added or removed since the last call are seen.
        AutoFileLoaderDirectory = New IO.DirectoryInfo(AutoFileLoaderDirectory.FullName)
        If Not Reset Then
            For Each FInf As IO.FileInfo In AutoFileLoaderDirectory.GetFiles("*.ptl")
                If WaitFor Then
                    AutoFileLoaderFile = FInf
                    found = True
                    Exit For
                End If
                If FInf.FullName = AutoFileLoaderFile.FullName Then WaitFor = True
            Next
        End If
        If Not found Then
            Reset = True
        End If
        If Reset Then
            ' With no .ptl files at all, the previous AutoFileLoaderFile is kept and reloaded.
            If AutoFileLoaderDirectory.GetFiles("*.ptl").Length > 0 Then
                AutoFileLoaderFile = (New IO.DirectoryInfo(AutoFileLoaderDirectory.FullName)).GetFiles("*.ptl")(0)
            End If
        End If
        For Each moving As clsMovingPen In Movings
            moving.LoadTextList(AutoFileLoaderFile)
        Next
    End Sub

    Private Sub ClearTextList()
        TextList.Clear()

    End Sub

    ''' <summary>
    ''' Writes TextList with BinaryFormatter into memory and then to the chosen file, replacing any
    ''' existing content; errors are shown in a message box.
    ''' </summary>
    Private Sub SaveTextList()
        Try
            Dim opdia As New SaveFileDialog
            opdia.Filter = "PointList (*.ptl)|*.ptl"
            opdia.InitialDirectory = AutoFileLoaderDirectory.FullName
            If opdia.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim binaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                Dim memoryStream As New System.IO.MemoryStream()
                binaryFormatter.Serialize(memoryStream, TextList)
                My.Computer.FileSystem.WriteAllBytes(opdia.FileName, memoryStream.ToArray, False)
                memoryStream.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub MouseMoveExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveExt
    End Sub

    Public Sub MouseUpExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseUpExt
    End Sub
#End Region

    Property LinkId As Integer Implements GlobalInterface.LinkId
        Get
            Return Nothing
        End Get
        Set(value As Integer)
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Dient zur Erkennung überflüssiger Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the timer first so no tick runs against the released bitmap, Graphics and font.
        If Not Me.disposedValue Then
            If disposing Then
                TimerGenerate.Dispose()
                fTestbildFormat.Dispose()
                fTestbildInput.Dispose()
                If m_gr IsNot Nothing Then m_gr.Dispose()
                If m_LocalBitmap IsNot Nothing Then m_LocalBitmap.Dispose()
                If Fnt IsNot Nothing Then Fnt.Dispose()
            End If
            Me.Finalize()
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean)
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Always reports TestbildGenerator; assigned values are ignored.
    ''' </summary>
    Public Property Dongle As DongleEnum Implements clsInterfaces.ComplexInOutInterface.Dongle, clsInterfaces.VideoInputInterface.Dongle
        Get
            Return DongleEnum.TestbildGenerator
        End Get
        Set(ByVal value As DongleEnum)

        End Set
    End Property

    ReadOnly Property HasOptionsDialog As Boolean Implements clsInterfaces.VideoInputInterface.HasOptionsDialog
        Get
            Return False
        End Get
    End Property

    Function ShowOptionsDialog() As Boolean Implements clsInterfaces.VideoInputInterface.ShowOptionsDialog

    End Function

    Property ClassAboutInfo As String Implements clsInterfaces.GlobalInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(ByVal value As String)
            m_ClassAboutInfo = value
        End Set
    End Property
End Class
