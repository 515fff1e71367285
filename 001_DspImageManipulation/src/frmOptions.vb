'The options window of the image manipulation: one slider for the strength of the chosen effect.
Public Class frmOptions
    Public Event ValueChanged(ByVal NewValue As Integer)

    Private Sub trckBarValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trckBarValue.ValueChanged
        Me.lblValue.Text = Me.trckBarValue.Value
        RaiseEvent ValueChanged(Me.trckBarValue.Value)
    End Sub

    ''' <summary>
    ''' Closing by the user only hides the form, so the one instance can be shown again.
    ''' </summary>
    Private Sub frmOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub
End Class
