''' <summary>
''' Windows form that connects to devices over a serial link through clsComPort and sets their
''' values with trackbars, which the joystick can also drive. The connect checkbox switches cComPort
''' on, and its events arrive off the UI thread, so every handler uses Invoke to reach the controls.
''' InitTmcs fills the shared cComPort.Tmcs list and builds one trackbar per entry, with the entry's
''' Id in the Tag. Any trackbar change is matched by that Id and sent as a SetCurrentValue request.
''' Sent and received text is written to the history boxes only while chkHistory is checked.
''' </summary>
Public Class frmDemo

    Private WithEvents cComPort As New clsComPort
    Private Device As clsComPort.TmcTypeEnum = clsComPort.TmcTypeEnum.Motor
    ''' <summary>
    ''' Created only when the joystick checkbox is first toggled, so it is Nothing until then.
    ''' </summary>
    Private WithEvents cDxInput As DxInput.clsDxInput

    Private Sub chkConnect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnect.CheckedChanged
        ' Builds the devices and trackbars before the first connect, because btnInit_Click runs
        ' InitTmcs and then disables itself.
        If btnInit.Enabled Then btnInit_Click(Nothing, Nothing)


        chkConnect.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)


        cComPort.Connect = chkConnect.Checked
    End Sub

    Private Sub cComPort_ConnectionChanged(ByVal ConnectionState As ComPort.clsComPort.ConnectionStateEnum) Handles cComPort.ConnectionChanged
        ' Invoke blocks the port's thread until RefreshComState has run on the UI thread.
        Invoke(New RefreshComStateDelegate(AddressOf RefreshComState), New Object() {ConnectionState})
    End Sub


    Private Sub RefreshComState(ByVal ConnectionState As ComPort.clsComPort.ConnectionStateEnum)
        chkConnect.Enabled = True

        Select Case ConnectionState
            Case ComPort.clsComPort.ConnectionStateEnum.Disabled
                chkConnect.Enabled = False
                chkConnect.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlDark)
            Case clsComPort.ConnectionStateEnum.Connected
                chkConnect.BackColor = System.Drawing.Color.LightGreen
                ' InitTmcs returns at once when btnInit is already disabled, so a reconnect does
                ' not add the devices again.
                InitTmcs()
            Case ComPort.clsComPort.ConnectionStateEnum.Disconnected
                chkConnect.BackColor = System.Drawing.Color.Tomato
            Case ComPort.clsComPort.ConnectionStateEnum.Connecting
                chkConnect.BackColor = System.Drawing.Color.Yellow
        End Select
        txtComFound.Text = cComPort.ComPort.PortName
    End Sub


    Private Sub cComPort_ReceiveData(ByVal DataString As String) Handles cComPort.ReceiveData
        Invoke(New StringDelegate(AddressOf ReceiveData), New Object() {DataString})
    End Sub

    Private Sub ReceiveData(ByVal DataString As String)

        If Not chkHistory.Checked Then Exit Sub

        ' The bracketed line break marks the end of the newest entry; each call strips the old
        ' marker before appending, so only the last entry carries one.
        Dim LineTerm As String = "[" & vbCrLf & "]"

        ' The second Replace catches the marker after the RichTextBox has stored its CRLF as a
        ' single LF.
        rtbReceiveHistory.Text = rtbReceiveHistory.Text.Replace(LineTerm, "").Replace("[" & vbLf & "]", "") & DataString & LineTerm


        ' The stored marker is one character shorter than LineTerm, hence the +1. Example: text
        ' "ab[LF]" after adding "ab" has length 5, so 5 - 2 - 4 + 1 = 0 and "ab" is selected.
        rtbReceiveHistory.SelectionStart = Math.Max(0, rtbReceiveHistory.TextLength - DataString.Length - LineTerm.Length + 1)
        rtbReceiveHistory.SelectionLength = DataString.Length
        rtbReceiveHistory.ScrollToCaret()
    End Sub

    Private Sub cComPort_ErrorEvent(ByVal ex As System.Exception) Handles cComPort.ErrorEvent
        Invoke(New ErrorEventDelegate(AddressOf ErrorEvent), New Object() {ex})
    End Sub

    Private Sub ErrorEvent(ByVal ex As System.Exception)
        ' Errors go into the receive history, so they are shown only while chkHistory is checked.
        ReceiveData("ERROR: " & ex.Message)
    End Sub

    Private Sub btnVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVersion.Click
        cComPort.ComRequest(New clsComPort.TmcStructure(), clsComPort.DataRequestEnum.GetVersion)
    End Sub

    Private Sub btnState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnState.Click
        cComPort.ComRequest(New clsComPort.TmcStructure(), clsComPort.DataRequestEnum.GetState)
    End Sub

    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click

        ' InitTmcs must run before btnInit is disabled, since it checks that flag and returns
        ' early if it is off.
        InitTmcs()
        btnInit.Enabled = False
        chkConnect.Enabled = True

    End Sub

    Private Sub cComPort_SendBufferDataEvent(ByVal DataString As String) Handles cComPort.SendBufferDataEvent
        ' When called from another thread, it re-enters itself through Invoke and takes the Else
        ' branch on the UI thread.
        If InvokeRequired Then
            Invoke(New StringDelegate(AddressOf cComPort_SendBufferDataEvent), New Object() {DataString})
        Else
            If Not chkHistory.Checked Then Exit Sub

            ' Replaces the box content, so it shows only the latest buffer content.
            rtbSendCurrent.Text = DataString
        End If
    End Sub

    Private Sub cDxInput_OnJoystickEvent() Handles cDxInput.OnJoystickEvent
        Dim lstControls As New List(Of Control)
        Dim Buttons(255) As Byte
        Dim MotorXButton, MotorYButton, LampButton As Integer
        Dim trckBar As TrackBar
        Dim bMovement As Boolean

        ' -1 means no button is pressed, and the axis is used. 0 or 1 pins the bar at 0 or at its
        ' Maximum.
        MotorXButton = -1
        MotorYButton = -1
        LampButton = -1
        bMovement = True

        If Not cDxInput.IsAllocated Then Exit Sub

        Buttons = cDxInput.GetButtons

        ' Buttons 0 to 2 pin the X motor, the Y motor and the lamp to 0, and buttons 3 to 5 pin
        ' them to Maximum. A later button overrides an earlier one, so pressing buttons 0 and 3
        ' together gives 1.
        If Convert.ToBoolean(Buttons(0)) Then MotorXButton = 0
        If Convert.ToBoolean(Buttons(1)) Then MotorYButton = 0
        If Convert.ToBoolean(Buttons(2)) Then LampButton = 0
        If Convert.ToBoolean(Buttons(3)) Then MotorXButton = 1
        If Convert.ToBoolean(Buttons(4)) Then MotorYButton = 1
        If Convert.ToBoolean(Buttons(5)) Then LampButton = 1


        ' The name pattern matches the trckBarTmc names that InitTmcs gives the bars inside
        ' gbTmcs.
        If ComPort.TB.Controls.modControls.MyGetControl(gbTmcs, "trckBar*", lstControls, False) Then
            For Each ctrl As Control In lstControls
                trckBar = DirectCast(ctrl, TrackBar)

                If bMovement Then

                    ' Dispatches on the Id that InitTmcs stored in Tag. Setting Value raises
                    ' ValueChanged, so a joystick move ends in a send request.
                    Select Case ctrl.Tag
                        Case 0
                            ' The Motor X bar follows the joystick's Y axis. Example: Y at half of
                            ' MaxValue with Maximum 100 gives 50.
                            If MotorXButton = -1 Then trckBar.Value = cDxInput.Y / cDxInput.MaxValue * trckBar.Maximum
                            If MotorXButton = 0 Then trckBar.Value = 0 * trckBar.Maximum
                            If MotorXButton = 1 Then trckBar.Value = 1 * trckBar.Maximum
                        Case 1
                            If MotorYButton = -1 Then trckBar.Value = cDxInput.X / cDxInput.MaxValue * trckBar.Maximum
                            If MotorYButton = 0 Then trckBar.Value = 0 * trckBar.Maximum
                            If MotorYButton = 1 Then trckBar.Value = 1 * trckBar.Maximum
                        Case 2
                            ' The Z axis is inverted: Z = 0 gives Maximum, and Z = MaxValue gives
                            ' 0.
                            If LampButton = -1 Then trckBar.Value = (cDxInput.MaxValue - cDxInput.Z) / cDxInput.MaxValue * trckBar.Maximum
                            If LampButton = 0 Then trckBar.Value = 0 * trckBar.Maximum
                            If LampButton = 1 Then trckBar.Value = 1 * trckBar.Maximum


                    End Select

                End If
            Next
        End If
    End Sub


    Private Sub InitTmcs()
        Dim Tmc As clsComPort.TmcStructure
        Dim trckBar As TrackBar
        Dim Label As Label, i As Integer

        If Not btnInit.Enabled Then Exit Sub


        ' The order of the Add calls sets each device's index in the loop below, and so its bar's
        ' name and horizontal position.
        Tmc = New clsComPort.TmcStructure(clsComPort.TmcTypeEnum.Motor, 1, cComPort.Tmcs.Count)
        Tmc.Description = "Motor X"
        cComPort.Tmcs.Add(Tmc)

        Tmc = New clsComPort.TmcStructure(clsComPort.TmcTypeEnum.Motor, 3, cComPort.Tmcs.Count)
        Tmc.Description = "Motor Y"
        cComPort.Tmcs.Add(Tmc)

        Tmc = New clsComPort.TmcStructure(clsComPort.TmcTypeEnum.Lamp, 1, cComPort.Tmcs.Count)
        Tmc.Description = "Lamp"
        cComPort.Tmcs.Add(Tmc)

        For i = 0 To cComPort.Tmcs.Count - 1
            Tmc = cComPort.Tmcs(i)

            trckBar = New TrackBar
            trckBar.Name = "trckBarTmc" & i.ToString
            trckBar.Tag = Tmc.Id
            trckBar.Orientation = Orientation.Vertical
            trckBar.TickStyle = TickStyle.Both
            trckBar.AutoSize = False
            trckBar.Width = 50
            trckBar.Height = 200
            trckBar.Top = 15
            ' The bars sit side by side, 50 pixels apart. Example: i = 2 gives Left = 110.
            trckBar.Left = i * trckBar.Width + 10
            trckBar.Minimum = Tmc.ValMin
            trckBar.Maximum = Tmc.ValMax
            ' Ten tick steps across the range. Example: ValMax 1000 gives a tick every 100.
            trckBar.TickFrequency = Tmc.ValMax / 10
            trckBar.Value = Tmc.ValCurrent
            trckBar.Visible = True
            Me.Controls.Add(trckBar)
            ' Each bar is first added to the form, then moved into the gbTmcs group box, where the
            ' joystick handler looks for it.
            trckBar.Parent = gbTmcs

            Label = New Label
            Label.Name = "lblTmc" & i.ToString
            Label.AutoSize = True
            Label.Left = trckBar.Left
            Label.Top = trckBar.Bottom
            Label.Text = Tmc.Description
            Label.Visible = True
            Me.Controls.Add(Label)
            Label.Parent = gbTmcs

            AddHandler trckBar.ValueChanged, AddressOf trckBar_ValueChanged
            ' Scroll and ValueChanged share one handler; TmcSetValue drops the second call when
            ' the value has not changed.
            AddHandler trckBar.Scroll, AddressOf trckBar_ValueChanged
        Next

    End Sub

    Private Sub trckBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer, trckBar As TrackBar, TmcId As Integer


        If InvokeRequired Then
            Invoke(New EventHandler(AddressOf trckBar_ValueChanged), New Object() {sender, e})
        Else

            trckBar = DirectCast(sender, TrackBar)
            ' The Id from Tag is matched by linear search, so the first Tmcs entry with that Id
            ' receives the value.
            TmcId = CInt(trckBar.Tag)

            For i = 0 To cComPort.Tmcs.Count - 1
                If cComPort.Tmcs(i).Id = TmcId Then
                    TmcSetValue(cComPort.Tmcs(i), trckBar.Value)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tmc is ByRef, so the new ValCurrent is written back to the list element passed in. The
    ''' comparison keeps repeated values from sending duplicate requests.
    ''' </summary>
    Private Sub TmcSetValue(ByRef Tmc As ComPort.clsComPort.TmcStructure, ByVal NewValue As Integer)
        If Tmc.ValCurrent <> NewValue Then
            Tmc.ValCurrent = NewValue
            cComPort.ComRequest(Tmc, clsComPort.DataRequestEnum.SetCurrentValue)
        End If
    End Sub

    Private Sub chkJoyStick_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJoyStick.CheckedChanged

        ' Allocation and release always act on this single instance.
        If cDxInput Is Nothing Then cDxInput = New DxInput.clsDxInput()

        If chkJoyStick.Checked Then
            cDxInput.AllocateDevice()
        Else
            cDxInput.UnAllocateDevice()
        End If
    End Sub

    Private Sub cComPort_SendDataEvent(ByVal DataString As String) Handles cComPort.SendDataEvent
        Dim LineTerm As String

        If InvokeRequired Then
            Invoke(New StringDelegate(AddressOf cComPort_SendDataEvent), New Object() {DataString})
        Else

            If Not chkHistory.Checked Then Exit Sub
            LineTerm = "[" & vbCrLf & "]"

            rtbSendHistory.Text = rtbSendHistory.Text.Replace(LineTerm, "").Replace("[" & vbLf & "]", "") & DataString & LineTerm


            rtbSendHistory.SelectionStart = Math.Max(0, rtbSendHistory.TextLength - DataString.Length - LineTerm.Length + 1)
            rtbSendHistory.SelectionLength = DataString.Length
            rtbSendHistory.ScrollToCaret()

        End If
    End Sub

    Private Sub frmDemo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Ends the send thread, whose events would otherwise reach the closed form, and releases
        ' the joystick.
        cComPort.ExitActive = True
        chkJoyStick.Checked = False
    End Sub

    ''' <summary>
    ''' These delegates let the cross-thread handlers pass their arguments through Invoke.
    ''' </summary>
    Private Delegate Sub RefreshComStateDelegate(ByVal ConnectionState As ComPort.clsComPort.ConnectionStateEnum)
    Private Delegate Sub StringDelegate(ByVal DataString As String)
    Private Delegate Sub ErrorEventDelegate(ByVal ex As System.Exception)

End Class
