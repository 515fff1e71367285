'Shows a message and closes itself after the given seconds.
Public Class frmMessageBox
    Inherits Form

    Private WithEvents lblMessage As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    Private WithEvents tmrClose As New Timer

    Public Sub New()
        Me.Text = "Message"
        Me.Size = New Size(400, 160)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(lblMessage)
    End Sub

    Public Sub ShowMessage(ByVal Text As String, ByVal Seconds As Integer)
        lblMessage.Text = Text
        ' Stopping first restarts the countdown when a new message arrives before the previous one
        ' has closed.
        tmrClose.Stop()
        ' Seconds below 1 count as 1, so 0 gives a 1000 ms interval.
        tmrClose.Interval = Math.Max(1, Seconds) * 1000
        tmrClose.Start()
        Me.Show()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrClose.Tick
        tmrClose.Stop()
        ' The form is hidden rather than closed, so ShowMessage can show the same instance again.
        Me.Hide()
    End Sub
End Class
