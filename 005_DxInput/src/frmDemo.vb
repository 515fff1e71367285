''' <summary>
''' Displays live joystick state read through clsDxInput. Checking chkGo allocates the device, lists
''' its "name:value" properties in the grid and sizes every trackbar to MaxValue; unchecking it
''' releases the device. Each OnJoystickEvent copies axes into trackbars, the first twelve buttons
''' into check boxes and the first point-of-view reading into one of nine direction boxes. Closing
''' the form clears chkGo, so the device is released on the same path as unchecking.
''' </summary>
Public Class frmDemo
    Private WithEvents cDxInput As New clsDxInput

    Private Sub chkGo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGo.CheckedChanged
        If chkGo.Checked Then
            cDxInput.AllocateDevice()

            dgv.Rows.Clear()
            ' Only the first two colon-separated parts are shown, so a value that itself contains
            ' a colon is cut short.
            For Each line As String In cDxInput.PropertyList
                dgv.Rows.Add(New String() {line.Split(":"c)(0), line.Split(":"c)(1)})
            Next

            trckBarX1.Maximum = cDxInput.MaxValue
            ' TickFrequency is an Integer, so the quotient is rounded on assignment, e.g. 65535 /
            ' 10 = 6553.5 becomes 6554.
            trckBarX1.TickFrequency = cDxInput.MaxValue / 10
            trckBarX2.Maximum = cDxInput.MaxValue
            trckBarX2.TickFrequency = cDxInput.MaxValue / 10
            trckBarY1.Maximum = cDxInput.MaxValue
            trckBarY1.TickFrequency = cDxInput.MaxValue / 10
            trckBarY2.Maximum = cDxInput.MaxValue
            trckBarY2.TickFrequency = cDxInput.MaxValue / 10
            trckBarZ.Maximum = cDxInput.MaxValue
            trckBarZ.TickFrequency = cDxInput.MaxValue / 10
        Else
            cDxInput.UnAllocateDevice()
        End If
    End Sub

    Private Sub chkRumble_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRumble.CheckedChanged
        cDxInput.ForceFeedback(chkRumble.Checked)
    End Sub

    Private Sub cDxInput_OnJoystickEvent() Handles cDxInput.OnJoystickEvent
        ' A new all-False array each event leaves only the current direction's box checked.
        Dim bPov(255) As Boolean
        trckBarX1.Value = cDxInput.X
        trckBarY1.Value = cDxInput.Y
        trckBarZ.Value = cDxInput.Z
        trckBarX2.Value = cDxInput.Rz
        trckBarY2.Value = cDxInput.GetSlider()(0)

        Dim arrayButton() As Byte = cDxInput.GetButtons()
        ' CBool is True for any nonzero byte.
        chkBtn1.Checked = CBool(arrayButton(0))
        chkBtn2.Checked = CBool(arrayButton(1))
        chkBtn3.Checked = CBool(arrayButton(2))
        chkBtn4.Checked = CBool(arrayButton(3))
        chkBtn5.Checked = CBool(arrayButton(4))
        chkBtn6.Checked = CBool(arrayButton(5))
        chkBtn7.Checked = CBool(arrayButton(6))
        chkBtn8.Checked = CBool(arrayButton(7))
        chkBtn9.Checked = CBool(arrayButton(8))
        chkBtn10.Checked = CBool(arrayButton(9))
        chkBtn11.Checked = CBool(arrayButton(10))
        chkBtn12.Checked = CBool(arrayButton(11))

        ' Readings are hundredths of a degree clockwise, e.g. 9000 is 90° and checks chkP6, while
        ' -1 means centred; any other value matches no case and clears all nine boxes.
        Select Case cDxInput.GetPointOfView()(0)
            Case 31500
                bPov(0) = True
            Case 0
                bPov(1) = True
            Case 4500
                bPov(2) = True
            Case 27000
                bPov(3) = True
            Case -1
                bPov(4) = True
            Case 9000
                bPov(5) = True
            Case 22500
                bPov(6) = True
            Case 18000
                bPov(7) = True
            Case 13500
                bPov(8) = True
        End Select
        chkP1.Checked = bPov(0)
        chkP2.Checked = bPov(1)
        chkP3.Checked = bPov(2)
        chkP4.Checked = bPov(3)
        chkP5.Checked = bPov(4)
        chkP6.Checked = bPov(5)
        chkP7.Checked = bPov(6)
        chkP8.Checked = bPov(7)
        chkP9.Checked = bPov(8)
    End Sub

    Private Sub frmDemo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This raises chkGo_CheckedChanged, which calls UnAllocateDevice, but only if the box was
        ' checked.
        chkGo.Checked = False
    End Sub
End Class
