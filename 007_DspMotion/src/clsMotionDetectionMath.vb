''' <summary>
''' The motion detector behind clsMotionDetection. Each frame, scaled down to QualityPercent of its
''' pixels, is compared with a background image that follows the scene with the time constant
''' ExposureTime. A pixel that differs from it by more than ImageNoiseTreshold in any colour moves,
''' unless the user's ManuMaskImage covers it. Joined moving areas smaller than
''' ObjectSizeNoiseLevelPercent of the picture are ignored; the others give MotionRectangle, and
''' HotSpotRectangle follows it (or the whole frame when nothing moves).
''' </summary>
Public Class clsMotionDetectionMath

    ' The defaults are the values of the Normal motion speed, the part's first speed.
    Public Property ImageNoiseTreshold As Integer = 30
    Public Property ObjectSizeNoiseLevelPercent As Single = 2
    Public Property TimeToMoveFactor As Integer = 3
    Public Property ExposureTime As Integer = 500
    Public Property MinimumImages As Integer = 3
    Public Property QualityPercent As Integer = 25
    Public Property CreateResultImage As Boolean
    Public Property UseColorMask As Boolean
    Public Property UseCalcHotSpotRectangle As Boolean = True
    Public Property HotSpotRectangle As Rectangle
    Public Property ExitActive As Boolean
    Public Property UseThreading As Boolean
    Public Property AllowQuickZoomOut As Boolean
    Public Property ManuMaskImage As Bitmap

    Private m_MotionRectangle As Rectangle
    Private m_ResultImage As Bitmap
    Private m_Background() As Single
    Private m_Images As Integer
    Private m_LastTime As Long
    Private m_Watch As Stopwatch = Stopwatch.StartNew
    Private m_FrameBm, m_MaskBm As Bitmap

    ' Pixel states of the analysed picture.
    Private Const StateStill As Byte = 0
    Private Const StateMoving As Byte = 1
    Private Const StateMasked As Byte = 2
    Private Const StateObject As Byte = 3
    Private Const StateVisited As Byte = 4
    Private Const StateSmall As Byte = 5

    ''' <summary>
    ''' The bounding rectangle of the moving objects of the last frame, in frame pixels; empty when
    ''' nothing moved.
    ''' </summary>
    Public ReadOnly Property MotionRectangle As Rectangle
        Get
            Return m_MotionRectangle
        End Get
    End Property

    ''' <summary>
    ''' With CreateResultImage, the analysed picture of the last frame: moving objects white (or in
    ''' their own colours with UseColorMask), moving areas too small to count grey, masked areas dark
    ''' red, the rest black. The same bitmap is rewritten on every frame.
    ''' </summary>
    Public ReadOnly Property ResultImage As Bitmap
        Get
            Return m_ResultImage
        End Get
    End Property

    ''' <summary>
    ''' Takes the next frame and returns its MotionRectangle.
    ''' </summary>
    Public Function Calc(ByVal SrcBitmap As Bitmap) As Rectangle
        If ExitActive Then Return m_MotionRectangle

        Dim Scale As Double = Math.Sqrt(Math.Max(1, Math.Min(100, QualityPercent)) / 100)
        Dim w As Integer = Math.Max(1, CInt(SrcBitmap.Width * Scale))
        Dim h As Integer = Math.Max(1, CInt(SrcBitmap.Height * Scale))
        If m_FrameBm Is Nothing OrElse m_FrameBm.Width <> w OrElse m_FrameBm.Height <> h Then
            ' A new size starts the background and the hot spot anew.
            m_FrameBm = New Bitmap(w, h, PixelFormat.Format32bppArgb)
            m_MaskBm = New Bitmap(w, h, PixelFormat.Format32bppArgb)
            ReDim m_Background(w * h * 4 - 1)
            m_Images = 0
            HotSpotRectangle = Rectangle.Empty
        End If

        Dim Current() As Byte = ReadPixels(SrcBitmap, m_FrameBm)
        Dim Mask() As Byte = Nothing
        Dim UserMask As Bitmap = ManuMaskImage
        If UserMask IsNot Nothing Then
            SyncLock UserMask
                Mask = ReadPixels(UserMask, m_MaskBm)
            End SyncLock
        End If

        ' The background moves towards the frame by the share of ExposureTime that has passed
        ' since the last frame; the first frame becomes the background.
        Dim Time As Long = m_Watch.ElapsedMilliseconds
        Dim Alpha As Single = 1
        If m_Images > 0 Then Alpha = CSng(Math.Min(1, (Time - m_LastTime) / Math.Max(1, ExposureTime)))
        m_LastTime = Time
        m_Images += 1
        Dim Detect As Boolean = m_Images >= MinimumImages
        Dim Treshold As Integer = ImageNoiseTreshold
        Dim Background() As Single = m_Background
        Dim State(w * h - 1) As Byte

        Dim CalcRow = Sub(y As Integer)
                          For i As Integer = y * w To y * w + w - 1
                              Dim Diff As Single = 0
                              For c As Integer = i * 4 To i * 4 + 2
                                  Diff = Math.Max(Diff, Math.Abs(Current(c) - Background(c)))
                                  Background(c) += Alpha * (Current(c) - Background(c))
                              Next
                              If Mask IsNot Nothing AndAlso Mask(i * 4 + 3) > 0 Then
                                  State(i) = StateMasked
                              ElseIf Detect AndAlso Diff > Treshold Then
                                  State(i) = StateMoving
                              End If
                          Next
                      End Sub
        If UseThreading Then
            Parallel.For(0, h, CalcRow)
        Else
            For y As Integer = 0 To h - 1
                CalcRow(y)
            Next
        End If

        Dim Found As Rectangle = FindObjects(State, w, h)
        If Found.IsEmpty Then
            m_MotionRectangle = Rectangle.Empty
        Else
            ' Back to frame pixels, rounded outwards.
            m_MotionRectangle = Rectangle.FromLTRB(CInt(Math.Floor(Found.Left / Scale)), CInt(Math.Floor(Found.Top / Scale)),
                                                   Math.Min(SrcBitmap.Width, CInt(Math.Ceiling(Found.Right / Scale))),
                                                   Math.Min(SrcBitmap.Height, CInt(Math.Ceiling(Found.Bottom / Scale))))
        End If

        MoveHotSpot(If(m_MotionRectangle.IsEmpty, New Rectangle(Point.Empty, SrcBitmap.Size), m_MotionRectangle))

        If CreateResultImage Then WriteResultImage(State, Current, w, h) Else m_ResultImage = Nothing
        Return m_MotionRectangle
    End Function

    ''' <summary>
    ''' Joins neighbouring moving pixels (up to two pixels apart) into objects. Objects of at least
    ''' ObjectSizeNoiseLevelPercent of the picture become StateObject, smaller ones StateSmall;
    ''' returns the bounding box of the StateObject pixels.
    ''' </summary>
    Private Function FindObjects(ByVal State() As Byte, ByVal w As Integer, ByVal h As Integer) As Rectangle
        Dim MinArea As Double = ObjectSizeNoiseLevelPercent / 100 * w * h
        Dim Result As Rectangle = Rectangle.Empty
        Dim Stack As New Stack(Of Integer)
        Dim Pixels As New List(Of Integer)

        For Start As Integer = 0 To State.Length - 1
            If State(Start) <> StateMoving Then Continue For
            Pixels.Clear()
            State(Start) = StateVisited
            Stack.Push(Start)
            Dim Left As Integer = w, Top As Integer = h, Right As Integer = -1, Bottom As Integer = -1
            Do While Stack.Count > 0
                Dim i As Integer = Stack.Pop
                Pixels.Add(i)
                Dim x As Integer = i Mod w, y As Integer = i \ w
                Left = Math.Min(Left, x) : Right = Math.Max(Right, x)
                Top = Math.Min(Top, y) : Bottom = Math.Max(Bottom, y)
                For yy As Integer = Math.Max(0, y - 2) To Math.Min(h - 1, y + 2)
                    For xx As Integer = Math.Max(0, x - 2) To Math.Min(w - 1, x + 2)
                        If State(yy * w + xx) = StateMoving Then
                            State(yy * w + xx) = StateVisited
                            Stack.Push(yy * w + xx)
                        End If
                    Next
                Next
            Loop

            Dim Accepted As Boolean = Pixels.Count >= MinArea
            For Each i As Integer In Pixels
                State(i) = If(Accepted, StateObject, StateSmall)
            Next
            If Accepted Then
                Dim Box As Rectangle = Rectangle.FromLTRB(Left, Top, Right + 1, Bottom + 1)
                Result = If(Result.IsEmpty, Box, Rectangle.Union(Result, Box))
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Without hot-spot calculation (or with a TimeToMoveFactor of 1) the hot spot is the target at
    ''' once; with it, each edge moves 1/TimeToMoveFactor of its way per frame, and with
    ''' AllowQuickZoomOut a target outside the hot spot widens it at once.
    ''' </summary>
    Private Sub MoveHotSpot(ByVal Target As Rectangle)
        Dim Spot As Rectangle = HotSpotRectangle
        If Not UseCalcHotSpotRectangle OrElse Spot.IsEmpty OrElse TimeToMoveFactor <= 1 Then
            HotSpotRectangle = Target
        ElseIf AllowQuickZoomOut AndAlso Not Spot.Contains(Target) Then
            HotSpotRectangle = Rectangle.Union(Spot, Target)
        Else
            HotSpotRectangle = Rectangle.FromLTRB(MoveEdge(Spot.Left, Target.Left), MoveEdge(Spot.Top, Target.Top),
                                                  MoveEdge(Spot.Right, Target.Right), MoveEdge(Spot.Bottom, Target.Bottom))
        End If
    End Sub

    Private Function MoveEdge(ByVal Edge As Integer, ByVal TargetEdge As Integer) As Integer
        Dim Stp As Integer = CInt(Math.Truncate((TargetEdge - Edge) / TimeToMoveFactor))
        If Stp = 0 Then Stp = Math.Sign(TargetEdge - Edge)
        Return Edge + Stp
    End Function

    ''' <summary>
    ''' Draws Source scaled into Target and returns Target's pixels as BGRA bytes.
    ''' </summary>
    Private Shared Function ReadPixels(ByVal Source As Bitmap, ByVal Target As Bitmap) As Byte()
        Using g As Graphics = Graphics.FromImage(Target)
            g.Clear(Color.Transparent)
            g.DrawImage(Source, New Rectangle(0, 0, Target.Width, Target.Height))
        End Using
        Dim Data As BitmapData = Target.LockBits(New Rectangle(0, 0, Target.Width, Target.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim Bytes(Target.Width * Target.Height * 4 - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(Data.Scan0, Bytes, 0, Bytes.Length)
        Target.UnlockBits(Data)
        Return Bytes
    End Function

    Private Sub WriteResultImage(ByVal State() As Byte, ByVal Current() As Byte, ByVal w As Integer, ByVal h As Integer)
        If m_ResultImage Is Nothing OrElse m_ResultImage.Width <> w OrElse m_ResultImage.Height <> h Then
            m_ResultImage = New Bitmap(w, h, PixelFormat.Format32bppArgb)
        End If
        Dim Bytes(w * h * 4 - 1) As Byte
        For i As Integer = 0 To State.Length - 1
            Dim Col As Color = Color.Black
            Select Case State(i)
                Case StateObject
                    Col = If(UseColorMask, Color.FromArgb(Current(i * 4 + 2), Current(i * 4 + 1), Current(i * 4)), Color.White)
                Case StateSmall
                    Col = Color.Gray
                Case StateMasked
                    Col = Color.DarkRed
            End Select
            Bytes(i * 4) = Col.B : Bytes(i * 4 + 1) = Col.G : Bytes(i * 4 + 2) = Col.R : Bytes(i * 4 + 3) = 255
        Next
        Dim Data As BitmapData = m_ResultImage.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Runtime.InteropServices.Marshal.Copy(Bytes, 0, Data.Scan0, Bytes.Length)
        m_ResultImage.UnlockBits(Data)
    End Sub

End Class
