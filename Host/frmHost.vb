Imports TB_Interface.clsInterfaces
Imports TB_Interface.TB.Imaging.modImaging

'The program's start: creates the parts through the TB_Interface interfaces, shows the input's frames after the
'switched-on DSP parts and hands every shown frame to the switched-on output part.
Public Class frmHost
    Inherits Form

    Public ReadOnly Inputs As New Dictionary(Of String, Func(Of VideoInputInterface))
    Public ReadOnly Dsps As New List(Of VideoDspInterface)
    Public ReadOnly Outputs As New List(Of VideoOutputInterface)
    Public ReadOnly Active As New List(Of GlobalInterface)
    Public Input As VideoInputInterface

    Private ReadOnly Menu As New MenuStrip
    Private ReadOnly mnuInput As New ToolStripMenuItem("Input")
    'The frame is shown 1:1 (mouse positions are frame pixels); a frame larger than the window scrolls.
    Public ReadOnly pic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
    Private ReadOnly pnlPicture As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
    Public ReadOnly lblStatus As New ToolStripStatusLabel
    Public SnapshotFolder As String = IO.Path.Combine(Application.StartupPath, "Snapshots")

    Public Sub New()
        Me.Text = "Host"
        Me.ClientSize = New Size(1000, 700)
        Me.KeyPreview = True
        Dim Status As New StatusStrip
        Status.Items.Add(lblStatus)
        pnlPicture.Controls.Add(pic)
        Me.Controls.Add(pnlPicture)
        Me.Controls.Add(Status)
        Me.Controls.Add(Menu)
        Me.MainMenuStrip = Menu

        Dsps.AddRange(New VideoDspInterface() {New Dsp_ImageManipulation.clsImageManipulation, New Dsp_Photo.clsPhoto, New Dsp_Motion.clsMotionDetection})
        Inputs.Add("Test images", Function() New In_TestbildGenerator.clsTestBildGenerator)
        Inputs.Add("Baumer camera", Function() New In_Baumer.clsBaumer)
        Inputs.Add("Mobotix network camera", Function() New In_Mobotix.clsMobotix)
        Outputs.Add(New Out_WebUpload.clsWebUpload)
        Menu.Items.Add(mnuInput)
        For Each Name As String In Inputs.Keys
            Dim Key As String = Name
            mnuInput.DropDownItems.Add(Key, Nothing, Sub() SelectInput(Key))
        Next
        mnuInput.DropDownItems.Add(New ToolStripSeparator)
        Dim mnuTools As New ToolStripMenuItem("Tools")
        mnuTools.DropDownItems.Add("ComPort", Nothing, Sub() Call New ComPort.frmDemo().Show())
        mnuTools.DropDownItems.Add("Joystick", Nothing, Sub() Call New DxInput.frmDemo().Show())
        Menu.Items.Add(mnuTools)
        For Each Part As GlobalInterface In Dsps.Cast(Of GlobalInterface).Concat(Outputs)
            Menu.Items.Add(PartMenu(Part, True))
        Next

        AddHandler pic.MouseDown, Sub(s, e) ForActive(Sub(p) p.MouseDownExt(s, e))
        AddHandler pic.MouseMove, Sub(s, e) ForActive(Sub(p) p.MouseMoveExt(s, e))
        AddHandler pic.MouseUp, Sub(s, e) ForActive(Sub(p) p.MouseUpExt(s, e))
        AddHandler pic.MouseClick, AddressOf pic_MouseClick
        AddHandler Me.KeyDown, Sub(s, e) ForActive(Sub(p) p.KeyboardKeyDownExt(s, e))
        AddHandler Me.KeyPress, Sub(s, e) ForActive(Sub(p) p.KeyboardKeyPressExt(s, e))
        AddHandler Me.KeyUp, Sub(s, e) ForActive(Sub(p) p.KeyboardKeyUpExt(s, e))
    End Sub

    'A menu for one part: switch (for DSP and output parts), its commands and its dialogs.
    Private Function PartMenu(ByVal Part As GlobalInterface, ByVal Switchable As Boolean) As ToolStripMenuItem
        Dim mnu As New ToolStripMenuItem(Part.ClassDescription)
        AddHandler Part.SendCommand, AddressOf Part_SendCommand
        If Switchable Then
            Dim mnuOn As New ToolStripMenuItem("On") With {.CheckOnClick = True}
            AddHandler mnuOn.CheckedChanged, Sub() SwitchPart(Part, mnuOn.Checked)
            mnu.DropDownItems.Add(mnuOn)
        End If
        If Part.CommandDictionary IsNot Nothing Then
            For Each Cmd As KeyValuePair(Of String, Object) In Part.CommandDictionary
                Dim Item As KeyValuePair(Of String, Object) = Cmd
                mnu.DropDownItems.Add(Item.Key, Nothing, Sub() Part.ReceiveCommand(Item.Key, Item.Value))
            Next
        End If
        If Part.HasOptionsDialog Then mnu.DropDownItems.Add("Options...", Nothing, Sub() Part.ShowOptionsDialog())
        Return mnu
    End Function

    Public Sub SwitchPart(ByVal Part As GlobalInterface, ByVal IsOn As Boolean)
        Part.ImageNeeded = IsOn
        If IsOn AndAlso Not Active.Contains(Part) Then Active.Add(Part)
        If Not IsOn Then Active.Remove(Part)
    End Sub

    Private Sub ForActive(ByVal Action As Action(Of MouseKeyOutInterface))
        For Each Part As GlobalInterface In Active.ToArray
            Action(DirectCast(Part, MouseKeyOutInterface))
        Next
    End Sub

    'A click on the picture goes to the input as its position in the frame and one click (the network camera
    'clicks its page there); inputs that read no such command pass over it.
    Private Sub pic_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Input Is Nothing OrElse e.Button <> MouseButtons.Left Then Exit Sub
        Input.AdditionalModulFunction(New List(Of String) From {"ImageMousePosition|" & e.X & ";" & e.Y, "ImageMouseClick|1"})
    End Sub

    'Stops the old input and creates the chosen one; its menu lists its cameras to connect to.
    Public Sub SelectInput(ByVal Name As String)
        If Input IsNot Nothing Then
            Input.Play = False
            Input.DisconnectFromCamera()
            RemoveHandler Input.ImageArrayIsReady, AddressOf Input_ImageArrayIsReady
            Active.Remove(Input)
            Input.Dispose()
            For i As Integer = mnuInput.DropDownItems.Count - 1 To Inputs.Count + 1 Step -1
                mnuInput.DropDownItems.RemoveAt(i)
            Next
        End If
        Input = Inputs(Name)()
        AddHandler Input.ImageArrayIsReady, AddressOf Input_ImageArrayIsReady
        Active.Insert(0, Input)
        Dim mnu As ToolStripMenuItem = PartMenu(Input, False)
        If Input.HasInputDialog Then mnu.DropDownItems.Add("Input dialog...", Nothing, Sub() Input.ShowInputDialog())
        If Input.HasFormatDialog Then mnu.DropDownItems.Add("Format dialog...", Nothing, Sub() Input.ShowFormatDialog())
        Dim mnuConnect As New ToolStripMenuItem("Connect")
        mnuConnect.DropDownItems.Add("")
        AddHandler mnuConnect.DropDownOpening, Sub() ListCameras(mnuConnect)
        mnu.DropDownItems.Add(mnuConnect)
        mnu.DropDownItems.Add("Play", Nothing, Sub() PlayInput())
        mnu.DropDownItems.Add("Stop", Nothing, Sub() Input.Play = False)
        mnuInput.DropDownItems.Add(mnu)
    End Sub

    Private Sub ListCameras(ByVal mnuConnect As ToolStripMenuItem)
        Dim Cameras As New List(Of String)
        Input.GetCameras(Cameras)
        mnuConnect.DropDownItems.Clear()
        For Each Camera As String In Cameras
            Dim Name As String = Camera
            mnuConnect.DropDownItems.Add(Name, Nothing, Sub() ConnectInput(Name))
        Next
    End Sub

    Public Sub ConnectInput(ByVal Camera As String)
        lblStatus.Text = Input.ConnectToCamera(Camera)
        PlayInput()
    End Sub

    'Plays the input; the switched-on parts are asked for images again (a part that stopped the input waits for it).
    Public Sub PlayInput()
        For Each Part As GlobalInterface In Active
            If Part IsNot Input Then Part.ImageNeeded = True
        Next
        Input.Play = True
    End Sub

    Private Sub Input_ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As Size, ByVal BitsPerPixel As Integer, ByVal Stride As Integer)
        Dim Frame As Bitmap = ArrayToBitmapData(Input.ImageByteArray, ImageSize, PixelFormatInBytes(BitsPerPixel \ 8))
        If Frame Is Nothing Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Sub() ShowFrame(Frame)))
        Else
            ShowFrame(Frame)
        End If
    End Sub

    'The frame path: every switched-on DSP part draws on the frame, then the output part gets it.
    Public Sub ShowFrame(ByVal Frame As Bitmap)
        If Frame.PixelFormat <> Imaging.PixelFormat.Format24bppRgb Then BitmapToNewPixelFormat(Frame, Imaging.PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(Frame)
            For Each Dsp As VideoDspInterface In Dsps
                If Active.Contains(Dsp) Then Dsp.CalcDsp(Frame, gr)
            Next
        End Using
        For Each Output As VideoOutputInterface In Outputs
            Dim PaintOnExternalObject As Boolean
            If Active.Contains(Output) Then Output.CalcOutput(Frame, pic.ClientSize, PaintOnExternalObject)
        Next
        'Mono leaves a 24-bit bitmap on screen undrawn, large ones always: the picture shows a 32-bit copy.
        Dim Old As Image = pic.Image
        Dim Shown As Bitmap = Frame
        BitmapToNewPixelFormat(Shown, Imaging.PixelFormat.Format32bppRgb)
        pic.Image = Shown
        Frame.Dispose()
        If Old IsNot Nothing Then Old.Dispose()
    End Sub

    'Commands that the parts send: a snapshot is saved, STOP stops the input, the rest is shown.
    Private Sub Part_SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object)
        Select Case Cmd
            Case "[CMD]SAVE_IMAGE"
                IO.Directory.CreateDirectory(SnapshotFolder)
                Dim FileName As String = IO.Path.Combine(SnapshotFolder, Now.ToString("yyyyMMdd_HHmmss_fff") & ".png")
                DirectCast(Value, Image).Save(FileName, Imaging.ImageFormat.Png)
                lblStatus.Text = "Saved " & FileName
            Case "[CMD]STOP"
                If Input IsNot Nothing Then Input.Play = False
                lblStatus.Text = "Input stopped"
            Case Else
                lblStatus.Text = Cmd
        End Select
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If Input IsNot Nothing Then Input.Play = False
        For Each Part As GlobalInterface In Active.Concat(Dsps).Concat(Outputs)
            Part.ExitActive = True
        Next
        'The other windows (the tools among them) close too, and end their threads.
        Application.Exit()
        MyBase.OnFormClosed(e)
    End Sub
End Class
