' A floating panel of camera colour and exposure buttons that fades in and out by changing its
' opacity. Load restores the saved location, paints a gradient background and starts fading in.
' TimerMouse then checks the cursor and starts a fade-out once it is outside the form. Entering
' the form or any listed button fades it back in. TimerFade's Tag picks the fade direction, and
' ExitActive decides whether fading out stops while the panel is still see-through or goes on to
' invisible. The two auto toggles enable or disable the matching manual buttons.
Imports In_BaumerSDK_Universal

Public Class frmBaumerColors

  Public Sub ShowForm()
    Me.Show()
    FadeIn()
  End Sub

  Private ExitActive As Boolean                                        'Oggetti del form in caso di chiusura del applicazione (dispose bloccato)

  ''' <summary>
  ''' A user's close request only hides the visible form and cancels the close; any other close (the
  ''' form already hidden, the application or Windows ending) fades it out and saves its position.
  ''' </summary>
  Private Sub frmBaumerColors_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If Me.Visible And e.CloseReason = CloseReason.UserClosing Then
      e.Cancel = True
      Me.Visible = False
    Else
      ExitActive = True
      FadeOut()
      ' Stored as "left,top,width,height", the format Load splits on commas; Load applies only the
      ' first two values.
      SaveSetting(My.Application.Info.ProductName, "frmBaumerColors", "WindowPosition", Me.Left & "," & Me.Top & "," & Me.Width & "," & Me.Height)
    End If
  End Sub

  Private Sub frmBaumerColors_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    'Ripristino posizione del form
    Dim ConfigStored As String = GetSetting(My.Application.Info.ProductName, "frmBaumerColors", "WindowPosition", Me.Left & "," & Me.Top & "," & Me.Width & "," & Me.Height)
    ' Windows reports about -32000 as the position of a minimized window, so such a position, or a
    ' size of zero or less, leaves the form where it opened. On first run the default value is the
    ' current bounds.
    If CInt(ConfigStored.Split(",".ToCharArray())(0)) > -32000 And CInt(ConfigStored.Split(",".ToCharArray())(1)) > -32000 And _
       CInt(ConfigStored.Split(",".ToCharArray())(2)) > 0 AndAlso CInt(ConfigStored.Split(",".ToCharArray())(3)) > 0 Then
      Me.Location = New Point(CInt(ConfigStored.Split(",".ToCharArray())(0)), CInt(ConfigStored.Split(",".ToCharArray())(1)))
    End If

    ' Starting from 0, each fade-in tick adds 0.25, so the form is fully opaque after four ticks.
    Me.Opacity = 0
    FadeIn()
    TimerMouse.Enabled = True

    'Generate background image
    Dim BackgroundBitmap As New Bitmap(1, Me.Height)
    Dim BackgroundBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(BackgroundBitmap.Width, BackgroundBitmap.Height), Color.White, Color.LightGray)
    Using g As Graphics = Graphics.FromImage(BackgroundBitmap)
      g.FillRectangle(BackgroundBrush, New Rectangle(0, 0, BackgroundBitmap.Width, BackgroundBitmap.Height))
    End Using
    BackgroundBrush.Dispose()
    Me.BackgroundImage = BackgroundBitmap

  End Sub

  Private Sub TimerFade_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerFade.Tick

    Select Case TimerFade.Tag.ToString
      Case "IN"
        Me.Opacity = Math.Min(Me.Opacity + 0.25, 1)
        If Me.Opacity = 1 Then TimerFade.Enabled = False
      Case "OUT"
        ' From 1 the form fades slowly, 0.001 per tick, until it drops below 0.95, then by 0.101
        ' per tick. A normal fade-out stops once it is below 0.35, leaving the panel partly
        ' visible. While closing, ExitActive lets it run down to 0.
        Me.Opacity = Math.Max(Me.Opacity - 0.001, 0)
        If Me.Opacity < 0.95 Then Me.Opacity = Math.Max(Me.Opacity - 0.1, 0)
        If ExitActive = False And Me.Opacity < 0.35 Then TimerFade.Enabled = False
        If Me.Opacity = 0 Then TimerFade.Enabled = False
    End Select

  End Sub

  Private Sub frm_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, UcButtonRed.MouseEnter, UcButtonGreen.MouseEnter, UcButtonBlue.MouseEnter, UcButtonGain.MouseEnter, UcButtonExposure.MouseEnter
    FadeIn()
  End Sub
  Private Sub frm_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, UcButtonRed.MouseLeave, UcButtonGreen.MouseLeave, UcButtonBlue.MouseLeave, UcButtonGain.MouseLeave, UcButtonExposure.MouseLeave
    ' Moving from a button onto the form also raises MouseLeave, so this only restarts polling.
    ' TimerMouse decides from the form's bounds whether to fade.
    TimerMouse.Enabled = True
  End Sub
  Private Sub FadeIn()
    TimerFade.Tag = "IN" : TimerFade.Enabled = True
  End Sub
  Private Sub FadeOut()
    TimerFade.Tag = "OUT" : TimerFade.Enabled = True
  End Sub

  Private Sub TimerMouse_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerMouse.Tick
    Dim OwnerRectangle As Rectangle = Me.Bounds
    ' The form's Bounds and Cursor.Position are both screen coordinates, so a 1x1 rectangle at the
    ' cursor shows whether the pointer is over the form.
    Dim CursorRectangle As New Rectangle(Cursor.Position.X, Cursor.Position.Y, 1, 1)
    If OwnerRectangle.IntersectsWith(CursorRectangle) = False Then
      TimerMouse.Enabled = False
      FadeOut()
    End If
  End Sub

  Private Sub frmBaumerColors_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    If Me.Visible Then
      ' Brings the panel back to full opacity when it is shown again after a user close hid it.
      FadeIn()
    End If
  End Sub


  ''' <summary>
  ''' While auto exposure is on, the manual exposure and gain buttons are disabled. FromInternal is
  ''' not used.
  ''' </summary>
  Private Sub UcButtonAutoExposure_ActiveChanged(ByVal sender As Object, ByVal NewValue As Boolean, ByVal FromInternal As Boolean) Handles UcButtonAutoExposure.ActiveChanged
    Const ActiveBool As Boolean = True
    Select Case NewValue
      Case Not ActiveBool
        UcButtonExposure.Enabled = True
        UcButtonGain.Enabled = True
      Case ActiveBool
        UcButtonExposure.Enabled = False
        UcButtonGain.Enabled = False
    End Select
  End Sub

  Private Sub UcButtonAutoRgb_ActiveChanged(ByVal sender As Object, ByVal NewValue As Boolean, ByVal FromInternal As Boolean) Handles UcButtonAutoRgb.ActiveChanged
    Const ActiveBool As Boolean = True
    Select Case NewValue
      Case Not ActiveBool
        UcButtonRed.Enabled = True
        UcButtonGreen.Enabled = True
        UcButtonBlue.Enabled = True
      Case ActiveBool
        UcButtonRed.Enabled = False
        UcButtonGreen.Enabled = False
        UcButtonBlue.Enabled = False
    End Select
  End Sub

  Private Sub UcButtonAutoExposure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcButtonAutoExposure.Load

  End Sub

  Private Sub UcButtonFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcButtonFilter.Load
  End Sub
  Private Sub UcButtonFilter_ValueChanged(ByVal sender As Object, ByVal NewValue As Single, ByVal FromExternal As Boolean) Handles UcButtonFilter.ValueChanged
    ' A filter value of exactly 0 means the filter is off, so the caption shows that instead of
    ' the unit.
    If NewValue = 0.0F Then
      UcButtonFilter.Text = "FILTER = OFF"
    Else
      UcButtonFilter.Text = "FILTER [Hz]"
    End If
  End Sub
End Class
