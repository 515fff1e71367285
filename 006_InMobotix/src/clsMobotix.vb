' Wraps a camera whose live picture is shown in the hidden or visible format form (fFormat) as a
' video source for the host program, copying each new frame into a byte array and announcing it
' through ImageArrayIsReady. The input form supplies URL and credentials, which are pushed into
' the format form when connecting and again whenever the URL changes. Play enables TimerGrab, and
' each tick grabs a bitmap from the format form, compares it with the previous frame and raises
' the event only when the pixels differ. AdditionalModulFunction accepts text commands that move
' the cursor over the displayed picture and send real left clicks to the camera page.
Imports TB_Interface.clsInterfaces
Imports TB_Interface.Functions.modFUp
Imports TB_Interface.Functions
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Drawing


Public Class clsMobotix
    Implements VideoInputInterface


#Disable Warning IDE1006 ' Naming Styles
    Private WithEvents TimerGrab As New Timer
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Set through ExitActive and checked on every timer tick so that no grab happens once the host
    ''' is shutting down.
    ''' </summary>
    Private m_ExitActive As Boolean
#Disable Warning IDE1006 ' Naming Styles
    Private WithEvents fInput As New frmInput()
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Private WithEvents fFormat As New frmFormat()
#Enable Warning IDE1006 ' Naming Styles
    Private OldBm As Bitmap
    Private m_ImageIdentifier As Integer
    Private m_ImageByteArray() As Byte
    Private m_StartActive As Boolean = True

    ''' <summary>
    ''' Offset in picture pixels from the top-left of fFormat.ImageRectangle, used by
    ''' ImageMouseClick to place the cursor before clicking.
    ''' </summary>
    Private m_MousePosition As PointF

    Private m_ClassKeyName As String = "MOB"
    Private m_ClassDescription As String = "Mobotix Web-Camera"
    Private m_ClassAboutInfo As String = "Contoso Imaging"
#Region "SendMouseClick"
    ''' <summary>
    ''' Win32 mouse_event. With only the button flags set, dx and dy are ignored and the click lands
    ''' wherever the cursor currently is, which is why ImageMouseClick moves the cursor first.
    ''' </summary>
    Private Declare Sub mouse_event Lib "user32.dll" (ByVal dwFlags As UInteger, ByVal dx As UInteger, ByVal dy As UInteger, ByVal dwData As UInteger, ByVal dwExtraInfo As IntPtr)
    Private Const MOUSEEVENTF_LEFTDOWN As UInteger = &H2
    Private Const MOUSEEVENTF_LEFTUP As UInteger = &H4

    Private OldMouseClickDate As Date = Now

    Private Sub SendMouseClick()
        '-----------------------------------------
        'Sendet an form1 einen MouseClick
        'wenn es sich um den hostform handelt
        '-----------------------------------------
        Call mouse_event(MOUSEEVENTF_LEFTDOWN, 0, 0, 0, Nothing)
        ' The short pause between button down and up keeps the two events from being merged into
        ' nothing by the receiving page.
        Threading.Thread.Sleep(5)
        Call mouse_event(MOUSEEVENTF_LEFTUP, 0, 0, 0, Nothing)

    End Sub

    WriteOnly Property ImageMouseClick() As Integer
        Set(ByVal value As Integer)
            ' Clicks the camera page value times at ImageMousePosition, counted in pixels of the picture.
            If fFormat.IsReady = False Then Exit Property
            ' Cursor.Position takes screen coordinates, so ImageRectangle is treated as screen
            ' coordinates. CInt rounds the offset, e.g. position (10.6, 20.4) over a rectangle at
            ' (300, 200) puts the cursor at (311, 220).
            Cursor.Position = New Point(fFormat.ImageRectangle.X + CInt(m_MousePosition.X), fFormat.ImageRectangle.Y + CInt(m_MousePosition.Y))
            ' A value of 0 or less runs no iteration, so the cursor is moved but nothing is
            ' clicked.
            For i As Integer = 1 To value
                SendMouseClick()
            Next
        End Set
    End Property

#End Region

    Property ImageMousePosition() As System.Drawing.PointF
        Get
            Return m_MousePosition
        End Get
        Set(ByVal value As System.Drawing.PointF)
            m_MousePosition = value
        End Set
    End Property


    Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements VideoInputInterface.AdditionalModulFunction
        '--------------------------------------------------
        'Einige weitere Funktionen, welche je nach Modul
        'unterschiedlich sein können
        'Das Übergabeargument besteht aus zwei Teilen,
        'getrennt duch "|" , z.B. "ImageMousePosition|x;y"
        'es können auch mehere Zuweisungen in einer Liste
        'übergeben werden
        'Wenn die Funktion True zurückgibt, wurde kein 
        'Eintrag gefunden
        '--------------------------------------------------
        Dim TxList As List(Of String)
        Dim Result As Boolean = False

        ' Any failure, such as Nothing input (GetType throws), an argument that is neither a
        ' String nor a List(Of String), or a position without ";", lands in the empty Catch, and
        ' the remaining list entries are skipped.
        Try
            If VariantData.GetType Is GetType(String) Then
                TxList = New List(Of String)
                Dim TextCommand As String = VariantData
                ' Appending "|" lets a bare command still pass the Contains check below and split
                ' into the command plus an empty value, which Val turns into 0.
                If TextCommand.Contains("|") = False Then TextCommand &= "|"
                TxList.Add(TextCommand)

            Else
                TxList = VariantData
            End If

            ' Entries run in list order, so "ImageMousePosition|40;25" followed by
            ' "ImageMouseClick|2" moves to the point first and then clicks twice.
            For Each txCom In TxList
                Dim txCommand As String
                Dim txValue As String
                If txCom IsNot Nothing AndAlso txCom.Contains("|") Then
                    ' Only the first two parts are used; anything after a second "|" is ignored.
                    txCommand = txCom.Split("|")(0)
                    txValue = txCom.Split("|")(1)


                    If txCommand = "ImageMouseClick" Then
                        ImageMouseClick = Val(txValue)
                    End If

                    If txCommand = "ImageMousePosition" Then
                        ' For "ImageMousePosition|40;25" the value splits into 40 and 25, giving
                        ' PointF(40, 25). Without a ";" the index (1) throws and the Catch ends
                        ' processing.
                        ImageMousePosition = New PointF(CSng(Val(txValue.Split(";")(0))), CSng(Val(txValue.Split(";")(1))))
                    End If


                End If
            Next

        Catch ex As Exception

        End Try

        ' Result is never set to True in this method, so the return value is False on every path,
        ' including failures.
        Return Result
    End Function

    Property BitsPerPixel() As Integer Implements VideoInputInterface.BitsPerPixel
        Get
            ' The getter reports 24 regardless of the setter; the bit depth actually grabbed
            ' travels with each ImageArrayIsReady event.
            Return 24
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ReadOnly Property ClassIcon48x48() As System.Drawing.Bitmap Implements VideoInputInterface.ClassIcon48x48
        Get
            Return My.Resources.Mobotix_Icon
        End Get
    End Property

    ''' <summary>
    ''' Prepares the format form with the current input-dialog settings but does not start grabbing;
    ''' TimerGrab stays off until Play is set to True.
    ''' </summary>
    Function ConnectToCamera(ByVal CameraName As String) As String Implements VideoInputInterface.ConnectToCamera
        '--------------------------------------
        'Versucht die Verbindung mit der Kamera
        'herzustellen
        'Gibt "OK" zurück bei Erfolg
        '--------------------------------------  

        TimerGrab.Interval = 200

        fFormat.SetUrl(fInput.Url, fInput.UserName, fInput.Password)
        ' Placing the form fully above and left of the screen origin lets it load and render the
        ' camera page without being visible.
        fFormat.Left = -fFormat.Width - 10
        fFormat.Top = -fFormat.Height - 10
        fFormat.Show()

        Return "OK"


    End Function

    ''' <summary>
    ''' Clearing the URL in the format form stops its page; the return value is left at the default
    ''' 0.
    ''' </summary>
    Function DisconnectFromCamera() As Integer Implements VideoInputInterface.DisconnectFromCamera
        '----------------------------------------
        'Disconnect from Camera
        '----------------------------------------
        TimerGrab.Enabled = False
        fFormat.SetUrl("", "", "")

    End Function

    Property ExitActive As Boolean Implements VideoInputInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            ' Only True is forwarded, so setting False later clears the local flag but leaves the
            ' format form's flag as it was.
            If fFormat IsNot Nothing AndAlso value = True Then
                fFormat.ExitActive = True
            End If
            m_ExitActive = value
        End Set
    End Property

    Property FrameRateTime() As Integer Implements VideoInputInterface.FrameRateTime
        Get
            Return TimerGrab.Interval
        End Get
        Set(ByVal value As Integer)
            ' Intervals below 100 ms are raised to 100, e.g. 50 becomes 100 while 250 stays 250.
            value = Math.Max(100, value)
            TimerGrab.Interval = value
        End Set
    End Property

    ''' <summary>
    ''' Only one camera is ever offered: the URL currently entered in the input form. A Nothing list
    ''' is replaced, and because L is ByRef the caller receives the new list.
    ''' </summary>
    Sub GetCameras(ByRef L As List(Of String)) Implements VideoInputInterface.GetCameras
        '--------------------------------------
        'Returns all available Cameras as list
        '--------------------------------------

        If L Is Nothing Then L = New List(Of String)

        L.Add(fInput.Url)
    End Sub


    Public ReadOnly Property GrabTime As Integer Implements VideoInputInterface.GrabTime
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property HasFormatDialog() As Boolean Implements VideoInputInterface.HasFormatDialog
        '-----------------------------------------------
        'Gibt an, ob die Schnittstelle einen Format-
        'Dialog hat
        '-----------------------------------------------
        Get
            Return True
        End Get
    End Property

    ReadOnly Property HasInputDialog() As Boolean Implements VideoInputInterface.HasInputDialog
        '-----------------------------------------------
        'Gibt an, ob die Schnittstelle einen Input-
        'Dialog hat
        '-----------------------------------------------
        Get
            Return True
        End Get
    End Property

    Event ImageArrayIsReady(ByVal ImageIdentifier As Integer, ByVal ImageSize As Size, ByVal BitsPerpixel As Integer, ByVal Stride As Integer) Implements VideoInputInterface.ImageArrayIsReady

    Property ImageByteArray() As Byte() Implements VideoInputInterface.ImageByteArray
        Get
            Return m_ImageByteArray
        End Get
        Set(ByVal value() As Byte)
            m_ImageByteArray = value
        End Set
    End Property

    Property ImageSize() As System.Drawing.Size Implements VideoInputInterface.ImageSize
        '--------------------------------------
        'Groesse bzw. Aufloesung des Bildes
        '--------------------------------------
        Get
            Return fFormat.ImageSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            'must be set by form
        End Set
    End Property

    ''' <summary>
    ''' Connection state is the same as the play state, because both read TimerGrab.Enabled.
    ''' </summary>
    ReadOnly Property IsConnected As Boolean Implements VideoInputInterface.IsConnected
        '-----------------------------------------------------------------
        'Gibt an, ob eine Verbindung zur Kamera besteht
        '-----------------------------------------------------------------
        Get
            Return TimerGrab.Enabled
        End Get
    End Property

    Property Play() As Boolean Implements VideoInputInterface.Play
        '-----------------------------------------------------
        'Legt den Status der Videovorschau fest oder fragt
        'ihn ab (Play oder Pause) 
        '-----------------------------------------------------
        Get
            Return TimerGrab.Enabled
        End Get

        Set(ByVal value As Boolean)
            TimerGrab.Enabled = value
            If value = True Then
                ' Starting playback also enables the format form's resize timer; stopping leaves
                ' that timer as it is.
                fFormat.TimerResize.Enabled = True
            End If
            ' The event carries the timer's actual state after the change, not the requested
            ' value.
            RaiseEvent PlayStateHasChanged(TimerGrab.Enabled)
        End Set
    End Property

    Event PlayStateHasChanged(ByVal PlayIsActive As Boolean) Implements VideoInputInterface.PlayStateHasChanged

    Function ShowFormatDialog() As Boolean Implements VideoInputInterface.ShowFormatDialog
        '---------------------------------------------
        'Zeigt den Format-Dialog
        '---------------------------------------------
        fFormat.Left = Math.Max(1, (My.Computer.Screen.Bounds.Width - fFormat.Width) / 2)
        fFormat.Top = Math.Max(1, (My.Computer.Screen.Bounds.Height - fFormat.Height) / 2)
        fFormat.Show()

        ' Switching TopMost on and then off brings the form to the front without keeping it pinned
        ' above other windows.
        fFormat.TopMost = True
        fFormat.TopMost = False
        fFormat.TimerResize.Enabled = True
    End Function

    Function ShowInputDialog() As Boolean Implements VideoInputInterface.ShowInputDialog
        fInput.Show()
    End Function


    Property StartActive() As Boolean Implements VideoInputInterface.StartActive
        '--------------------------------------------------------
        'bestimmt, ob die Schnittstelle nach dem automatischen 
        'Laden eines Projektes direkt gestartet wird
        'ohne StartActive wird sonst nur der Input-Dialog
        'angezeigt
        '--------------------------------------------------------
        Get
            ' The getter always reports False. The setter only stores the value in m_StartActive,
            ' which nothing else in this class reads.
            Return False
        End Get
        Set(ByVal value As Boolean)
            m_StartActive = value
        End Set
    End Property



    ''' <summary>
    ''' Keeps the format form on the URL and credentials entered in the input dialog, even while
    ''' connected.
    ''' </summary>
    Private Sub fInput_UrlHasChanged() Handles fInput.UrlHasChanged
        fFormat.SetUrl(fInput.Url, fInput.UserName, fInput.Password)
    End Sub


    ''' <summary>
    ''' Runs every FrameRateTime milliseconds while playing. It skips the tick until the format form
    ''' reports ready, and skips it during exit.
    ''' </summary>
    Private Sub TimerGrab_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerGrab.Tick
        '----------------------------------------
        'Hier wird das Bild gelesen
        '----------------------------------------
        If fFormat.IsReady = False Then Exit Sub
        If ExitActive Then Exit Sub
        '----------- Iniciallisierung -----------
        Dim Bm As Bitmap = fFormat.GrabImage()
        If Bm Is Nothing Then Exit Sub
        ' The identifier counts 1 to 9999 and then wraps to 0, so consumers can tell successive
        ' frames apart.
        m_ImageIdentifier += 1
        If m_ImageIdentifier > 9999 Then m_ImageIdentifier = 0
        Dim PixelBits As Integer = BytesInPixelFormat(Bm.PixelFormat) * 8
        ' Stride is passed ByRef as a property, so VB copies the locked row length back through
        ' the setter, storing it in fFormat.Stride before the event below reads it.
        Dim ImageDataArray() As Byte = ImageDataToArray(Bm, Bm.PixelFormat, Stride)

        '----------- Fehlerprüfung --------------
        Dim HasChanged As Boolean = False

        If m_ImageByteArray Is Nothing Then HasChanged = True
        If ImageDataArray Is Nothing Then HasChanged = True
        If m_ImageByteArray IsNot Nothing AndAlso ImageDataArray IsNot Nothing Then
            If m_ImageByteArray.Length = ImageDataArray.Length Then
                ' Samples about 5000 evenly spaced bytes rather than comparing every byte. For
                ' 640x480 at 24 bpp, 921600 / 5000 = 184.32 rounds to 184, checking indices 0,
                ' 184, 368 and so on. Arrays under 5000 bytes give 0, which is raised to 1, so
                ' every byte is compared.
                Dim Count As Integer = m_ImageByteArray.Length / 5000
                If Count < 1 Then Count = 1
                For i As Integer = 0 To UBound(m_ImageByteArray) Step Count
                    If m_ImageByteArray(i) <> ImageDataArray(i) Then
                        HasChanged = True
                        Exit For
                    End If
                Next
            Else
                ' A different length means the size or format changed, so the frame always counts
                ' as new.
                HasChanged = True
            End If
        End If




        If HasChanged = True Then
            ' The new array replaces the stored one before the event is raised, so handlers
            ' reading ImageByteArray see this frame.
            m_ImageByteArray = ImageDataArray
            RaiseEvent ImageArrayIsReady(m_ImageIdentifier, Bm.Size, PixelBits, Stride)
            Bm.Dispose()
        Else
            ' Unchanged frames are dropped, so the identifier advances even for frames that are
            ' never announced.
            Bm.Dispose()
            Exit Sub
        End If

    End Sub

#Region "Image-Transformation"
    ''' <summary>
    ''' Locks the whole bitmap in the requested format and copies the raw rows, padding included,
    ''' into a new array. The byte count is stride times height, e.g. 101 pixels at 24 bpp use 303
    ''' bytes but a stride of 304, so 100 rows give 30400 bytes.
    ''' </summary>
    Function ImageDataToArray(ByVal ImgSrc As Image, ByVal PixelFormat As PixelFormat, ByRef Stride As Integer) As Byte()
        Dim ImgDataArray As Byte() = Nothing
        If ImgSrc Is Nothing Then Return ImgDataArray


        Dim ImgSize As Size = ImgSrc.Size
        Dim Bm As Bitmap
        Bm = ImgSrc
        Dim bData As BitmapData = Bm.LockBits(New Rectangle(0, 0, ImgSize.Width, ImgSize.Height), ImageLockMode.[ReadOnly], PixelFormat)
        Dim TmpStride As Integer = bData.Stride
        Dim ByteCount As Integer = TmpStride * ImgSize.Height
        ReDim ImgDataArray(ByteCount - 1)
        Marshal.Copy(bData.Scan0, ImgDataArray, 0, ByteCount)
        ' The bits are unlocked right after the copy, so the returned array does not depend on the
        ' bitmap staying alive.
        Bm.UnlockBits(bData)

        Stride = TmpStride

        Return ImgDataArray
    End Function

    ''' <summary>
    ''' Maps the three listed formats to 1, 3 and 4 bytes per pixel; every other format counts as 3.
    ''' </summary>
    Private Function BytesInPixelFormat(ByVal PixelFormat As PixelFormat) As Integer
        Select Case PixelFormat
            Case PixelFormat.Format8bppIndexed
                Return 1
            Case PixelFormat.Format24bppRgb
                Return 3
            Case PixelFormat.Format32bppRgb
                Return 4
            Case Else
                Return 3
        End Select


    End Function
#End Region


    Public Sub New()
        MyBase.New()
        StartActive = False
    End Sub

    Public Property ClassKeyName As String Implements VideoInputInterface.ClassKeyName
        Get
            Return m_ClassKeyName
        End Get
        Set(ByVal value As String)
            m_ClassKeyName = value
        End Set
    End Property

    Property ClassDescription() As String Implements VideoInputInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(ByVal value As String)
            m_ClassDescription = value
        End Set
    End Property

    ''' <summary>
    ''' The dictionary is created empty with the field below and is returned as the same instance
    ''' each time.
    ''' </summary>
    ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements VideoInputInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    Function ReceiveCommand(Cmd As String, Value As Object) As Integer Implements VideoInputInterface.ReceiveCommand
        '----------------------------------------------------------
        'receives Command Cmd with a Value
        'returns 1, if it succeeds, 0 if not
        '----------------------------------------------------------

    End Function

    Private m_CommandDictionary As New Dictionary(Of String, Object)

    Property ClassOrdnerNumber() As Integer Implements VideoInputInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(ByVal value As Integer)
            m_ClassOrdnerNumber = value
        End Set
    End Property

    Private m_ClassOrdnerNumber As Integer

    Event SendCommand As GlobalInterface.SendCommandEventHandler Implements GlobalInterface.SendCommand


#Region "Dongle"
    Private cDongle As New clsDongle


#End Region

    ''' <summary>
    ''' These keyboard and mouse events are declared for the interface, and no code in this class
    ''' raises them.
    ''' </summary>
    Event KeyboardKeyDownEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyDownEvent

    Event KeyboardKeyPressEvent(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Implements MouseKeyOutInterface.KeyboardKeyPressEvent

    Event KeyboardKeyUpEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyUpEvent

    Event MouseDownEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseDownEvent

    Event MouseMoveEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseMoveEvent

    Event MouseUpEvent(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseUpEvent

    ''' <summary>
    ''' The stride is held by the format form, so both the grab path and the host read the same
    ''' value.
    ''' </summary>
    Property Stride As Integer Implements VideoInputInterface.Stride
        Get
            Return fFormat.Stride
        End Get
        Set(value As Integer)
            fFormat.Stride = value
        End Set
    End Property

    Public Sub KeyboardKeyDownExt(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyDownExt

    End Sub

    Public Sub KeyboardKeyPressExt(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Implements MouseKeyOutInterface.KeyboardKeyPressExt

    End Sub

    Public Sub KeyboardKeyUpExt(sender As Object, e As System.Windows.Forms.KeyEventArgs) Implements MouseKeyOutInterface.KeyboardKeyUpExt

    End Sub

    Public Sub MouseDownExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseDownExt

    End Sub

    Public Sub MouseMoveExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseMoveExt

    End Sub

    Public Sub MouseUpExt(sender As Object, e As System.Windows.Forms.MouseEventArgs) Implements MouseKeyOutInterface.MouseUpExt

    End Sub

    Property LinkId As Integer Implements GlobalInterface.LinkId
        Get
            Return m_LinkId
        End Get
        Set(value As Integer)
            m_LinkId = value
        End Set
    End Property

    Private m_LinkId As Integer

    Public Property ImageNeeded As Boolean Implements GlobalInterface.ImageNeeded

#Region "Interface_Dispose"

    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe


    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls do nothing after the first. Only an explicit
        ' dispose releases the timer and both forms.
        If Me.disposedValue = False Then
            If disposing Then
                TimerGrab.Dispose()
                fInput.Dispose()
                fFormat.Dispose()
            End If
            Finalize()
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Objekt richtig zu 
    ' implementieren. Das Löschen sollte nicht geändert werden.
    Public Sub Dispose() Implements GlobalInterface.Dispose
        ' Den Löschcode nicht ändern. Den Bereinigungscode in Dispose(ByVal disposing As Boolean) einfügen.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    ''' <summary>
    ''' Dongle data is keyed by MyBase.ToString, which here is this class's type name.
    ''' </summary>
    Property Dongle() As DongleEnum Implements GlobalInterface.Dongle
        '---------------------------------------------------
        'Sets the SerialNumber of the Dongle 
        'the Dongle must be set before the user
        'paused the designer
        '----------------------------------------------------
        Get
            Return cDongle.GetDongle(MyBase.ToString)
        End Get
        Set(ByVal value As DongleEnum)
            ' The assigned value is not used. The setter asks DongleRequest again and stores the
            ' answer only when it is not FalseOrNoAnswer, so a failed request leaves the stored
            ' entry unchanged.
            Dim DNr As DongleEnum = DongleRequest(MyBase.ToString)
            If DNr <> DongleEnum.FalseOrNoAnswer Then
                cDongle.SetDongle(MyBase.ToString, DNr)
            End If

        End Set
    End Property

    ReadOnly Property HasOptionsDialog As Boolean Implements GlobalInterface.HasOptionsDialog
        '---------------------------------------------------
        'gibt an, ob die Schnittstelle einen Options-Dialog
        'hat
        '---------------------------------------------------
        Get
            Return False '<- true, wenn es einen gibt
        End Get

    End Property

    Function ShowOptionsDialog() As Boolean Implements GlobalInterface.ShowOptionsDialog
        '---------------------------------------------------
        'zeigt einen Options-Dialog (sofern vorhanden)
        'gibt bei Erfolg True zurück, sonst false
        '---------------------------------------------------
    End Function

    Property ClassAboutInfo() As String Implements GlobalInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(ByVal value As String)
            m_ClassAboutInfo = value
        End Set
    End Property

End Class
