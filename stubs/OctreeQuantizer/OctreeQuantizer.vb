'STAND-IN for the outside ImageManipulation.dll (its OctreeQuantizer), written from its one caller, 010's
'clsWebUpload.SaveGif: an octree colour quantizer that keeps maxColorBits bits of each colour channel, reduces
'the picture to at most maxColors colours and returns it as an 8-bit indexed Bitmap.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ImageManipulation
    Public Class OctreeQuantizer

        Private Class Node
            Public Children(7) As Node
            Public IsLeaf As Boolean
            Public PixelCount, Red, Green, Blue As Long
            Public PaletteIndex As Integer
        End Class

        Private ReadOnly MaxColors As Integer
        Private ReadOnly MaxColorBits As Integer
        Private Root As Node
        Private LeafCount As Integer
        Private Reducible() As List(Of Node)

        ''' <summary>
        ''' No range check here, unlike the library's quantizer, which throws for more than 255
        ''' colours or for colour bits outside 1 to 8; values outside that range are not refused.
        ''' </summary>
        Public Sub New(ByVal maxColors As Integer, ByVal maxColorBits As Integer)
            Me.MaxColors = maxColors
            Me.MaxColorBits = maxColorBits
        End Sub

        Public Function Quantize(ByVal Source As Image) As Bitmap
            Dim Width As Integer = Source.Width, Height As Integer = Source.Height
            Dim Pixels(Width * Height - 1) As Integer
            Using Argb As New Bitmap(Width, Height, PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(Argb)
                    g.DrawImage(Source, 0, 0, Width, Height)
                End Using
                Dim Data As BitmapData = Argb.LockBits(New Rectangle(0, 0, Width, Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                For y As Integer = 0 To Height - 1
                    Marshal.Copy(Data.Scan0 + y * Data.Stride, Pixels, y * Width, Width)
                Next
                Argb.UnlockBits(Data)
            End Using

            Root = New Node
            LeafCount = 0
            ReDim Reducible(MaxColorBits - 1)
            For i As Integer = 0 To MaxColorBits - 1
                Reducible(i) = New List(Of Node)
            Next
            Reducible(0).Add(Root)
            For Each Pixel As Integer In Pixels
                AddColor(Color.FromArgb(Pixel))
            Next
            'The deepest nodes are merged first, until no more than MaxColors leaves are left.
            Dim Level As Integer = MaxColorBits - 1
            While LeafCount > Math.Max(MaxColors, 1) AndAlso Level >= 0
                If Reducible(Level).Count = 0 Then
                    Level -= 1
                Else
                    Reduce(Reducible(Level)(Reducible(Level).Count - 1))
                    Reducible(Level).RemoveAt(Reducible(Level).Count - 1)
                End If
            End While

            Dim Result As New Bitmap(Width, Height, PixelFormat.Format8bppIndexed)
            Dim Palette As ColorPalette = Result.Palette
            Dim Count As Integer = 0
            FillPalette(Root, Palette, Count)
            For i As Integer = Count To Palette.Entries.Length - 1
                Palette.Entries(i) = Color.Black
            Next
            Result.Palette = Palette

            Dim Indexed As BitmapData = Result.LockBits(New Rectangle(0, 0, Width, Height), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            Dim Row(Width - 1) As Byte
            For y As Integer = 0 To Height - 1
                For x As Integer = 0 To Width - 1
                    Row(x) = CByte(FindLeaf(Color.FromArgb(Pixels(y * Width + x))).PaletteIndex)
                Next
                Marshal.Copy(Row, 0, Indexed.Scan0 + y * Indexed.Stride, Width)
            Next
            Result.UnlockBits(Indexed)
            Return Result
        End Function

        Private Shared Function ChildIndex(ByVal c As Color, ByVal Level As Integer) As Integer
            Dim Shift As Integer = 7 - Level
            Return ((c.R >> Shift) And 1) << 2 Or ((c.G >> Shift) And 1) << 1 Or ((c.B >> Shift) And 1)
        End Function

        Private Sub AddColor(ByVal c As Color)
            Dim Current As Node = Root
            For Level As Integer = 0 To MaxColorBits - 1
                Dim i As Integer = ChildIndex(c, Level)
                If Current.Children(i) Is Nothing Then
                    Current.Children(i) = New Node
                    If Level = MaxColorBits - 1 Then
                        Current.Children(i).IsLeaf = True
                        LeafCount += 1
                    Else
                        Reducible(Level + 1).Add(Current.Children(i))
                    End If
                End If
                Current = Current.Children(i)
            Next
            Current.PixelCount += 1
            Current.Red += c.R
            Current.Green += c.G
            Current.Blue += c.B
        End Sub

        Private Sub Reduce(ByVal Parent As Node)
            For i As Integer = 0 To 7
                Dim Child As Node = Parent.Children(i)
                If Child Is Nothing Then Continue For
                Parent.PixelCount += Child.PixelCount
                Parent.Red += Child.Red
                Parent.Green += Child.Green
                Parent.Blue += Child.Blue
                Parent.Children(i) = Nothing
                LeafCount -= 1
            Next
            Parent.IsLeaf = True
            LeafCount += 1
        End Sub

        Private Sub FillPalette(ByVal n As Node, ByVal Palette As ColorPalette, ByRef Count As Integer)
            If n.IsLeaf Then
                n.PaletteIndex = Count
                ' Every entry is opaque here and alpha is dropped, whereas the library's quantizer
                ' keeps a palette entry for fully transparent pixels and maps those pixels to it.
                Palette.Entries(Count) = Color.FromArgb(CInt(n.Red \ n.PixelCount), CInt(n.Green \ n.PixelCount), CInt(n.Blue \ n.PixelCount))
                Count += 1
                Return
            End If
            For Each Child As Node In n.Children
                If Child IsNot Nothing Then FillPalette(Child, Palette, Count)
            Next
        End Sub

        Private Function FindLeaf(ByVal c As Color) As Node
            Dim Current As Node = Root
            Dim Level As Integer = 0
            While Not Current.IsLeaf
                Current = Current.Children(ChildIndex(c, Level))
                Level += 1
            End While
            Return Current
        End Function

    End Class
End Namespace
