''' <summary>
''' A settings window for a test image, covering its size, its frame rate (as frames per second or
''' as a frame interval in milliseconds), a memory option and a pixel format. Text boxes and track
''' bars mirror each other, and each change raises an event so that a listener can re-read the
''' public properties. Setting a property from code writes into the controls, so the control
''' handlers run and raise the same events. The frame-rate handlers share ChangeFlag so that paired
''' controls do not keep updating each other. When the user closes the window, it is hidden instead.
''' </summary>
Public Class frmTestBildFormat
#Region " Member "

    Private m_TestBildSize As Size
    Private m_Fps As Single
    Private m_MemoryOption As Boolean

    ''' <summary>
    ''' Set while a frame-rate handler updates the other frame-rate controls, so that their handlers
    ''' return at once instead of recalculating.
    ''' </summary>
    Private ChangeFlag As Boolean
#End Region

#Region " Public Properties "

    Public Event FormatHasChanged()
    Public Event FrameRateHasChanged()
    Public Event MemoryOptionHasChanged(ByVal NewValue As Boolean)
    Public Event BppHasChaged(ByVal NewFormat As System.Drawing.Imaging.PixelFormat)

    Public Property MemoryOption() As Boolean
        Get
            Return m_MemoryOption
        End Get
        Set(ByVal Value As Boolean)
            m_MemoryOption = Value
            chkMemoryOption.Checked = Value
        End Set
    End Property

    Public Property FrameRateTime() As Integer
        Get
            ' The interval is derived from m_Fps and rounded to an Integer, for example 1000 / 30
            ' = 33.3, which gives 33.
            Return 1000 / m_Fps
        End Get
        Set(ByVal Value As Integer)
            ' The interval is kept at 1 ms or more, so the rate is at most 1000 fps; for example,
            ' 40 gives m_Fps = 25.
            If Value < 1 Then Value = 1
            m_Fps = 1000 / Value
            txtFpsTime.Text = Value
        End Set
    End Property

    Public Property Fps() As Single
        Get
            Return m_Fps
        End Get
        Set(ByVal Value As Single)
            ' The floor of 0.001 keeps the division in FrameRateTime away from zero.
            m_Fps = Math.Max(0.001, Value)
            txtFps.Text = Value
        End Set
    End Property

    Public Property TestBildSize() As Drawing.Size
        Get
            Return m_TestBildSize
        End Get
        Set(ByVal Value As Drawing.Size)
            m_TestBildSize = Value
            ' A track bar rejects values outside its Minimum to Maximum range. A changed value
            ' fires ValueChanged, which updates the text box and raises FormatHasChanged.
            trackBarWidth.Value = m_TestBildSize.Width
            trackBarHeight.Value = m_TestBildSize.Height
        End Set
    End Property

#End Region

    Private Sub frmTestBildFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Hides the form instead of closing it, so the instance and its settings are kept. A form
        ' that is already hidden, or closed by the application's exit, its owner or the system, closes normally.
        If Me.Visible = True AndAlso e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

    Private Sub frmTestBildFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


#Region " Size "

    Private Sub txtWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.TextChanged
        ' Val reads the leading number ("12px" gives 12, and "abc" gives 0). If the track bar
        ' rejects the value, execution continues and Width keeps the bar's previous value.
        On Error Resume Next
        trackBarWidth.Value = Val(txtWidth.Text)
        m_TestBildSize.Width = trackBarWidth.Value
        RaiseEvent FormatHasChanged()
    End Sub

    Private Sub txtHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeight.TextChanged
        On Error Resume Next
        trackBarHeight.Value = Val(txtHeight.Text)
        m_TestBildSize.Height = trackBarHeight.Value
        RaiseEvent FormatHasChanged()
    End Sub

    ''' <summary>
    ''' This handles both Scroll and ValueChanged, so one drag can raise FormatHasChanged twice.
    ''' Width itself is stored by txtWidth_TextChanged, which this text update triggers.
    ''' </summary>
    Private Sub trackBarWidth_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBarWidth.ValueChanged, trackBarWidth.Scroll
        On Error Resume Next
        txtWidth.Text = trackBarWidth.Value
        RaiseEvent FormatHasChanged()
    End Sub

    Private Sub trackBarHeight_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBarHeight.ValueChanged, trackBarHeight.Scroll
        On Error Resume Next
        txtHeight.Text = trackBarHeight.Value
        RaiseEvent FormatHasChanged()
    End Sub

#End Region

#Region " FrameRate "

    Private Sub trackBarFpsTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBarFpsTime.ValueChanged, trackBarFpsTime.Scroll
        ' Resume Next also ensures ChangeFlag is reset when an assignment fails partway through.
        On Error Resume Next
        If ChangeFlag = False Then
            ChangeFlag = True

            ' Example: 40 sets m_Fps to 25, then txtFps shows 25 and trackBarFps moves to 25. The
            ' echo into txtFpsTime finds ChangeFlag set and returns.
            FrameRateTime = trackBarFpsTime.Value
            txtFps.Text = Fps
            ' The Single is converted to the bar's Integer by rounding, so 30.3 gives 30.
            trackBarFps.Value = Fps
            RaiseEvent FrameRateHasChanged()

            ChangeFlag = False
        End If
    End Sub

    Private Sub txtFpsTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFpsTime.TextChanged
        On Error Resume Next
        If ChangeFlag = False Then
            ChangeFlag = True

            FrameRateTime = Val(txtFpsTime.Text)
            txtFps.Text = Fps
            trackBarFps.Value = Fps
            RaiseEvent FrameRateHasChanged()

            ChangeFlag = False
        End If
    End Sub

    Private Sub trackBarFps_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackBarFps.ValueChanged, trackBarFps.Scroll
        On Error Resume Next
        If ChangeFlag = False Then
            ChangeFlag = True

            ' Example: 30 fps gives FrameRateTime = 1000 / 30, rounded to 33, which both interval
            ' controls then show.
            Fps = trackBarFps.Value
            txtFpsTime.Text = Math.Round(FrameRateTime, 3)
            trackBarFpsTime.Value = FrameRateTime
            RaiseEvent FrameRateHasChanged()

            ChangeFlag = False
        End If
    End Sub

    Private Sub txtFps_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFps.TextChanged
        On Error Resume Next
        If ChangeFlag = False Then
            ChangeFlag = True

            ' CInt rounds to a whole rate, so "29.97" gives 30. Empty or non-numeric text gives 0,
            ' which Fps raises to 0.001.
            Fps = CInt(Val(txtFps.Text))
            txtFpsTime.Text = Math.Round(FrameRateTime, 3)
            trackBarFpsTime.Value = FrameRateTime
            RaiseEvent FrameRateHasChanged()

            ChangeFlag = False
        End If
    End Sub

#End Region


    Private Sub chkMemoryOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMemoryOption.CheckedChanged
        ' Setting MemoryOption from code also reaches this handler whenever the box state actually
        ' changes.
        RaiseEvent MemoryOptionHasChanged(chkMemoryOption.Checked)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck; only the button being checked raises its format.
    ''' </summary>
    Private Sub rb24Bpp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb24Bpp.CheckedChanged
        If rb24Bpp.Checked Then RaiseEvent BppHasChaged(Imaging.PixelFormat.Format24bppRgb)
    End Sub

    Private Sub rb32Bpp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb32Bpp.CheckedChanged
        If rb32Bpp.Checked Then RaiseEvent BppHasChaged(Imaging.PixelFormat.Format32bppArgb)
    End Sub

End Class
