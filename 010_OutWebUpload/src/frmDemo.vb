' Test form for the upload class: Button1 draws a random test picture, shows it and passes it to
' CalcOutput, while the other buttons open the three settings forms through ReceiveCommand using
' the phrases it matches.
Imports TB_Interface.clsInterfaces
Public Class frmDemo
    ''' <summary>
    ''' A single instance lives as long as the form, so settings and upload timing carry over
    ''' between clicks.
    ''' </summary>
    Private cWebUpload As New clsWebUpload
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        ' The previous test image is disposed before it is replaced.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = New Bitmap(800, 600)
        PictureBox1.Size = PictureBox1.Image.Size
        Using g As Graphics = Graphics.FromImage(PictureBox1.Image)
            g.Clear(Color.FromArgb(CSng(Rnd() * 255), CSng(Rnd() * 255), CSng(Rnd() * 255)))
            g.DrawString("TESTIMAGE", Me.Font, Brushes.Black, 1, 1)
            ' Steps of 5 from 0 to 255 give 52 values per loop, 2704 passes and 5408 lines, each 2
            ' to 5 pixels wide.
            For i As Integer = 0 To 255 Step 5
                For k As Integer = 0 To 255 Step 5
                    Using Pen1 As New Pen(Color.FromArgb(i, k, CSng(Rnd() * 255)), Rnd() * 3 + 2), Pen2 As New Pen(Color.FromArgb(i, k, CSng(Rnd() * 255)), Rnd() * 3 + 2)
                        g.DrawLine(Pen1, i, k, 800 - k, 600 - i)
                        g.DrawLine(Pen2, 800 - k, i, i, 600 - k)
                    End Using
                Next
            Next

        End Using
        Dim Dummy As Boolean
        ' CalcOutput rate-limits, so a click within the interval only redraws the picture.
        cWebUpload.CalcOutput(PictureBox1.Image, PictureBox1.Image.Size, Dummy)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        cWebUpload.ReceiveCommand("Show upload settings", 1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        cWebUpload.ReceiveCommand("Show image settings", 1)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        cWebUpload.ReceiveCommand("Show filename settings", 1)
    End Sub
End Class
