'One moving object of the moving-pen test image: it travels through the points of TextList and draws
'its way as a line, so the frames show the points' figure being written again and again.
Public Class clsMovingPen

    'Raised after one pass through a point list loaded from a file: the auto file loader, where on, takes the next list.
    Public Event SelectNextFile(ByVal Reset As Boolean)

    Public Property ImageSize As Size
    Public Property TextList As New List(Of Point)
    'Minute (0..59) at which the drawn lines are cleared once; -1 is none.
    Public Property MovingPenClearBackgroundMinute As Integer = -1

    Private Shared ReadOnly Rand As New Random
    Private Position As PointF
    Private Target As PointF
    Private TargetIndex As Integer
    Private Started As Boolean
    Private FromFile As Boolean
    Private ReadOnly PenColor As Color = Color.FromArgb(Rand.Next(256), Rand.Next(256), Rand.Next(256))
    Private ReadOnly Speed As Single = CSng(2 + Rand.NextDouble * 8)

    'Takes the points of a *.ptl file (a List(Of Point) as SaveTextList writes it) into TextList.
    'Without a file the pen keeps its points and no longer asks for the next file.
    Public Sub LoadTextList(ByVal File As IO.FileInfo)
        FromFile = False
        If File Is Nothing OrElse Not File.Exists Then Exit Sub
        Dim Points As List(Of Point)
        Using Stream As IO.FileStream = File.OpenRead
            Points = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(Stream), List(Of Point))
        End Using
        TextList.Clear()
        TextList.AddRange(Points)
        TargetIndex = 0
        FromFile = True
    End Sub

    Public Sub TestBildMovingPen(ByRef gr As Graphics, ByVal S As Size, ByVal Gridsize As Integer)
        If S.Width <= 0 OrElse S.Height <= 0 Then Exit Sub
        If Not Started OrElse Now.Minute = MovingPenClearBackgroundMinute Then
            gr.Clear(Color.Black)
            If Started Then MovingPenClearBackgroundMinute = -1
            If Not Started Then
                Position = New PointF(Rand.Next(S.Width), Rand.Next(S.Height))
                Target = Position
            End If
            Started = True
        End If

        Dim Way As Single = Speed * Gridsize / 4
        Dim OldPosition As PointF = Position
        Do While Way > 0
            Dim dx As Single = Target.X - Position.X
            Dim dy As Single = Target.Y - Position.Y
            Dim Dist As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            If Dist <= Way Then
                Position = Target
                Way -= Dist
                If Not NextTarget(S) Then Exit Do
            Else
                Position = New PointF(Position.X + dx / Dist * Way, Position.Y + dy / Dist * Way)
                Way = 0
            End If
        Loop

        Using P As New Pen(PenColor, Math.Max(1, Gridsize \ 4))
            gr.DrawLine(P, OldPosition, Position)
        End Using
        gr.FillEllipse(Brushes.White, Position.X - Gridsize \ 4, Position.Y - Gridsize \ 4, Gridsize \ 2, Gridsize \ 2)
    End Sub

    'Sets the next target: the next point of the list, or a random point while the list is empty.
    'Returns False where the pen stops for this frame (a pass through the list ended, or a random target).
    Private Function NextTarget(ByVal S As Size) As Boolean
        If TextList.Count = 0 Then
            Target = New PointF(Rand.Next(S.Width), Rand.Next(S.Height))
            Return False
        End If
        If TargetIndex >= TextList.Count Then
            TargetIndex = 0
            If FromFile Then RaiseEvent SelectNextFile(False)
            Return False
        End If
        Target = TextList(TargetIndex)
        TargetIndex += 1
        Return True
    End Function

End Class
