Partial Public Class clsMotionDetection

    ''' <summary>
    ''' Runs once per frame: feeds the frame to the detector, then by Mode zooms the frame onto the
    ''' hot spot, outlines the moving objects with LinePen or shows the detector's result image.
    ''' The hot spot rectangle (the whole frame when nothing moves) and the result image are sent to
    ''' the host. Returns 0, or -1 when the frame could not be worked on.
    ''' </summary>
    Public Function CalcDsp(ByVal SrcBitmap As System.Drawing.Bitmap, ByRef gr As System.Drawing.Graphics) As Integer Implements TB_Interface.clsInterfaces.VideoDspInterface.CalcDsp
        Try
            m_ImageSize = SrcBitmap.Size
            Dim MotionRect As Rectangle = cMotionDetection.Calc(SrcBitmap)
            Dim Rect As Rectangle = cMotionDetection.HotSpotRectangle

            Select Case m_Mode
                Case ModeEnum.Zoomed
                    Dim View As Rectangle = ZoomView(Rect)
                    If View.Size <> m_ImageSize Then
                        Using Part As Bitmap = SrcBitmap.Clone(View, SrcBitmap.PixelFormat)
                            gr.DrawImage(Part, New Rectangle(Point.Empty, m_ImageSize))
                        End Using
                    End If
                Case ModeEnum.Marked
                    If Not MotionRect.IsEmpty Then gr.DrawRectangle(LinePen, MotionRect)
                Case ModeEnum.Debug, ModeEnum.MaskDebug
                    ' Debug shows the moving objects in their colours, MaskDebug as a white mask.
                    If cMotionDetection.ResultImage IsNot Nothing Then gr.DrawImage(cMotionDetection.ResultImage, New Rectangle(Point.Empty, m_ImageSize))
            End Select

            RaiseEvent SendCommand(Me, "[SET_VALUE]MotionDetectionRectangle", Rect)
            RaiseEvent SendCommand(Me, "[SET_VALUE]MotionDetectionResultBitmap", cMotionDetection.ResultImage)
        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' The part of the frame that Zoomed shows: the rectangle with a tenth of margin, widened to the
    ''' frame's aspect ratio so the picture is not distorted, at most four times zoomed and kept
    ''' inside the frame.
    ''' </summary>
    Private Function ZoomView(ByVal Rect As Rectangle) As Rectangle
        Dim W As Integer = m_ImageSize.Width, H As Integer = m_ImageSize.Height
        Rect.Inflate(Rect.Width \ 10, Rect.Height \ 10)
        Dim ViewW As Integer = Math.Min(W, Math.Max(W \ 4, Math.Max(Rect.Width, Rect.Height * W \ H)))
        Dim ViewH As Integer = Math.Min(H, ViewW * H \ W)
        Dim x As Integer = Math.Max(0, Math.Min(W - ViewW, Rect.X + (Rect.Width - ViewW) \ 2))
        Dim y As Integer = Math.Max(0, Math.Min(H - ViewH, Rect.Y + (Rect.Height - ViewH) \ 2))
        Return New Rectangle(x, y, ViewW, ViewH)
    End Function

    ''' <summary>
    ''' A left press starts a line of the mask at the mouse (in frame pixels). After Escape has
    ''' cleared the mask, or when the frame size changed, the mask starts anew on a transparent
    ''' bitmap of the frame's size.
    ''' </summary>
    Public Sub MouseDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownExt
        If e.Button <> MouseButtons.Left OrElse m_ImageSize.IsEmpty Then Return
        If cMotionDetection.ManuMaskImage Is Nothing OrElse m_MaskBm Is Nothing OrElse m_MaskBm.Size <> m_ImageSize Then
            m_MaskBm = New Bitmap(m_ImageSize.Width, m_ImageSize.Height, PixelFormat.Format32bppArgb)
        End If
        OldMousePos = e.Location
        MouseMoveExt(sender, e)
    End Sub

    ''' <summary>
    ''' While the left button is held, the mask gets a LinePen line from the last position to this
    ''' one and is handed to the detector, which ignores every pixel under it.
    ''' </summary>
    Public Sub MouseMoveExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveExt
        If e.Button <> MouseButtons.Left OrElse m_MaskBm Is Nothing Then Return
        SyncLock m_MaskBm
            Using g As Graphics = Graphics.FromImage(m_MaskBm)
                g.DrawLine(LinePen, OldMousePos, e.Location)
                g.FillEllipse(LinePen.Brush, e.X - LinePen.Width / 2, e.Y - LinePen.Width / 2, LinePen.Width, LinePen.Width)
            End Using
        End SyncLock
        OldMousePos = e.Location
        cMotionDetection.ManuMaskImage = m_MaskBm
    End Sub

End Class
