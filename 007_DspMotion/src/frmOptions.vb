''' <summary>
''' Lets the user set an image-noise threshold and an object-size percentage threshold and passes
''' each change to subscribers through events. For each threshold, the trackbar Scroll and
''' ValueChanged handlers and the auto checkbox handler all call one helper. That helper sends -1
''' when auto is ticked and the slider value otherwise. Closing the form by the user hides it
''' instead, so the instance and its settings are kept.
''' </summary>
Public Class frmOptions
    ''' <summary>
    ''' NewValue is -1 while automatic noise threshold is checked, otherwise the current trackbar
    ''' value.
    ''' </summary>
    Public Event OnNoiseTresholdChange(ByVal NewValue As Int32)
    ''' <summary>
    ''' -1.0 means automatic; any other value is the integer trackbar position widened to Single and
    ''' read as a percent.
    ''' </summary>
    Public Event OnObjectSizeTresholdPercentChange(ByVal NewValue As Single)

    Private Sub trckBarNoiseTreshold_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trckBarImageNoiseTreshold.Scroll
        ChangeImageNoiseTreshold()
    End Sub

    Private Sub ChangeImageNoiseTreshold()
        If chkAutoNoiseTreshold.Checked Then
            RaiseEvent OnNoiseTresholdChange(-1)
        Else
            RaiseEvent OnNoiseTresholdChange(Me.trckBarImageNoiseTreshold.Value)
        End If
        ' The label always shows the slider position, even when -1 was just sent because auto is
        ' checked.
        Me.lblValueImageNoiseTreshold.Text = Me.trckBarImageNoiseTreshold.Value
    End Sub

    Private Sub ChangeObjectSizeNoiseTreshold()
        If chkAutoObjectSizeTreshold.Checked Then
            RaiseEvent OnObjectSizeTresholdPercentChange(-1.0F)
        Else
            RaiseEvent OnObjectSizeTresholdPercentChange(Me.trckBarObjectSizeTreshold.Value)
        End If
        ' A slider value of 30 shows as "30%".
        Me.lblValueObjectSizeTreshold.Text = Me.trckBarObjectSizeTreshold.Value & "%"
    End Sub

    Private Sub chkAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoNoiseTreshold.CheckedChanged
        ChangeImageNoiseTreshold()
    End Sub

    Private Sub trckBarObjectSizeTreshold_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trckBarObjectSizeTreshold.Scroll
        ChangeObjectSizeNoiseTreshold()
    End Sub

    ''' <summary>
    ''' A user drag fires both Scroll and ValueChanged, so subscribers can get the same value twice.
    ''' </summary>
    Private Sub trckBarNoiseTreshold_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trckBarImageNoiseTreshold.ValueChanged
        ChangeImageNoiseTreshold()
    End Sub

    Private Sub chkAutoObjectSizeTreshold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoObjectSizeTreshold.CheckedChanged
        ChangeObjectSizeNoiseTreshold()
    End Sub

    Private Sub trckBarObjectSizeTreshold_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trckBarObjectSizeTreshold.ValueChanged
        ChangeObjectSizeNoiseTreshold()
    End Sub

    ''' <summary>
    ''' The user's close while visible is cancelled and the form only hidden, so the instance and
    ''' its settings survive for the next Show; a close while hidden, or for any other reason (logoff,
    ''' application exit), goes through.
    ''' </summary>
    Private Sub frmOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Visible AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub
End Class
