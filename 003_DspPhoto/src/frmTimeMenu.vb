''' <summary>
''' Edits a duration as separate hours, minutes, seconds and milliseconds text boxes and reports it
''' as a TimeSpan tick count. SetTime fills the boxes from a total while SetFlag is raised, so its
''' own writes do not echo back as edits. Every box change runs RefreshTime, which rebuilds the
''' total and raises NewTime only when it differs from OldTicks. Closing hides the form unless
''' ExitActive is set.
''' </summary>
Friend Class frmTimeMenu
    Event NewTime(ByVal TotalTicks As Long)
    Public ExitActive As Boolean
    ''' <summary>
    ''' True only while SetTime writes the boxes, so the TextChanged handlers skip RefreshTime.
    ''' </summary>
    Dim SetFlag As Boolean
    Dim OldTicks As Long

    Private Sub txtHours_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHours.TextChanged
        RefreshTime()
    End Sub

    Public Sub SetTime(ByVal TotalTicks As Long)
        On Error Resume Next
        ' Only the Hours part (0 to 23) is shown, so whole days in the total are dropped.
        Dim TimeTick As New TimeSpan(TotalTicks)

        SetFlag = True
        txtHours.Text = TimeTick.Hours
        txtMinutes.Text = TimeTick.Minutes
        txtSeconds.Text = TimeTick.Seconds
        ' Padded to three digits, e.g. 5 becomes "005", so 15,000,000 ticks shows as 0, 0, 1,
        ' "500".
        txtMilliSeconds.Text = TimeTick.Milliseconds.ToString("000")
        SetFlag = False
        ' The set total is the one the host holds now; only an edit to another total is raised.
        OldTicks = TotalTicks
    End Sub

    Private Sub RefreshTime()
        If SetFlag = True Then Exit Sub

        ' A box that will not convert to a number leaves that part at zero.
        On Error Resume Next
        Dim TotalTicks As Long
        Dim NewTime As TimeSpan
        Dim Hours As Integer
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim MilliSeconds As Integer

        ' An empty box counts as zero.
        If Not String.IsNullOrEmpty(txtHours.Text) Then
            Hours = txtHours.Text
        End If
        If Not String.IsNullOrEmpty(txtMinutes.Text) Then
            Minutes = txtMinutes.Text
        End If
        If Not String.IsNullOrEmpty(txtSeconds.Text) Then
            Seconds = txtSeconds.Text
        End If
        If Not String.IsNullOrEmpty(txtMilliSeconds.Text) Then
            MilliSeconds = txtMilliSeconds.Text
        End If

        ' E.g. 0 h, 1 m, 30 s, 250 ms gives 902,500,000 ticks.
        NewTime = New TimeSpan(0, Hours, Minutes, Seconds, MilliSeconds)
        TotalTicks = NewTime.Ticks()
        If Not OldTicks = TotalTicks Then
            RaiseEvent NewTime(TotalTicks)
            OldTicks = TotalTicks
        End If
    End Sub

    Private Sub txtMinutes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinutes.TextChanged
        RefreshTime()
    End Sub

    Private Sub txtSeconds_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSeconds.TextChanged
        RefreshTime()
    End Sub

    Private Sub txtMilliSeconds_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMilliSeconds.TextChanged
        RefreshTime()
    End Sub

    Private Sub frmTimeMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not ExitActive Then
            ' Cancelling the close keeps this instance alive so it can be shown again.
            If Me.Visible Then
                Me.Visible = False
                e.Cancel = True
            Else

            End If
        Else

        End If
    End Sub

End Class
