' Overlays a photo countdown on each video frame passed to CalcDsp. When the countdown runs out,
' it hands a copy of the frame to the host through SendCommand as a save request. The delay lives
' in m_DelayTimeTicks, and InitNewPhoto turns it into NextPhotoDate; InitNewPhoto runs when the
' host sets ImageNeeded and after each photo in the non-stopping mode. fTimeMenu lets the user
' change the delay, and ReceiveCommand picks the stop mode from keys that the constructor
' publishes in CommandDictionary. In stop mode TakePhoto stays set after the photo, so later
' frames are left untouched until ImageNeeded is set again.
Imports System.Drawing.Drawing2D
Imports TB_Interface.clsInterfaces

Imports TB_Interface
Imports TB_Interface.Functions
Imports System.Windows.Forms
Imports System.Collections.Generic


Public Class clsPhoto
    Implements VideoDspInterface


    Public Event SendCommand(ByVal sender As Object, ByVal Cmd As String, ByRef VariantData As Object) Implements clsInterfaces.GlobalInterface.SendCommand


    Private m_ClassKeyName As String = "Photo"
    Private m_ClassDescription As String = "Take a snapshot"
    Private m_ClassAboutInfo As String = "Northwind Imaging Ltd"
    Private m_LinkId As Integer
    Private m_ExitActive As Boolean
    Private m_StartActive As Boolean
    Private m_ImageSize As Size
    Private m_ImageNeeded As Boolean
    ''' <summary>
    ''' Filled in the constructor; the host reads the keys and passes one back, with its value, to
    ''' ReceiveCommand.
    ''' </summary>
    Private m_CommandDictionary As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private m_ClassOrdnerNumber As Integer = 0
    Dim m_DisplayTime As Integer
    Dim OldDate As DateTime = Now


    WithEvents fTimeMenu As New frmTimeMenu


    Public Enum PhotoModeEnum
        StopAfterPhoto
        NoStopAfterPhoto
    End Enum


    ''' <summary>
    ''' Set through ReceiveCommand; decides in CalcDsp whether a photo is followed by a stop
    ''' request.
    ''' </summary>
    Private PhotoMode As PhotoModeEnum = PhotoModeEnum.NoStopAfterPhoto

    ''' <summary>
    ''' Photo delay in 100 ns ticks. At zero, CalcDsp neither counts down nor shoots until the
    ''' property getter has replaced it with 8 seconds.
    ''' </summary>
    Private m_DelayTimeTicks As Long = 0

    ''' <summary>
    ''' Nothing gives DateTime.MinValue, which is already past, so the delay check in CalcDsp is
    ''' what keeps the first frames from shooting before InitNewPhoto has run.
    ''' </summary>
    Private NextPhotoDate As DateTime = Nothing


    ''' <summary>
    ''' Set when the countdown expires and cleared only by InitNewPhoto.
    ''' </summary>
    Private TakePhoto As Boolean = False

    Dim CurrentPhoto As Bitmap

    Dim cDongle As New clsDongle

    Property DelayTimeTicks() As Long
        Get
            ' A zero delay is replaced by the 8-second default on first read, so InitNewPhoto
            ' never schedules a zero-length countdown from a zero field.
            If m_DelayTimeTicks = 0 Then
                InitTime()
            End If

            Return m_DelayTimeTicks
        End Get
        Set(ByVal value As Long)
            If value = 0 Then
                InitTime()
            End If


            ' The lower bound of one tick keeps the stored delay positive, so the m_DelayTimeTicks
            ' > 0 tests in CalcDsp hold after any assignment through this setter; for example, -5
            ' becomes 1.
            value = Math.Max(1, value)
            value = Math.Min(Long.MaxValue, value)
            m_DelayTimeTicks = value

            ' Keeps the delay form showing the same value as the class.
            fTimeMenu.SetTime(m_DelayTimeTicks)

        End Set
    End Property

    Private Sub InitTime()

        ' 8 seconds is 80,000,000 ticks.
        Dim ts As New TimeSpan(0, 0, 8)
        m_DelayTimeTicks = ts.Ticks
    End Sub

#Region "Interface Functions"


    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements clsInterfaces.GlobalInterface.AdditionalModulFunction
        Return (0)
    End Function

    Public Property ClassDescription() As String Implements clsInterfaces.GlobalInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(ByVal value As String)
            m_ClassDescription = value
        End Set
    End Property

    ReadOnly Property ClassIcon48x48() As System.Drawing.Bitmap Implements clsInterfaces.GlobalInterface.ClassIcon48x48
        Get
            Return My.Resources.Dsp_Photo
        End Get
    End Property

    Public Property ClassKeyName() As String Implements clsInterfaces.GlobalInterface.ClassKeyName
        Get
            Return m_ClassKeyName
        End Get
        Set(ByVal value As String)
            m_ClassKeyName = value
        End Set
    End Property

    Public Property ClassOrdnerNumber() As Integer Implements clsInterfaces.GlobalInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(ByVal value As Integer)
            m_ClassOrdnerNumber = value
        End Set
    End Property

    ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements clsInterfaces.GlobalInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    Property ExitActive() As Boolean Implements clsInterfaces.GlobalInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            m_ExitActive = value
            ' Passed on so the delay form follows the host's exit state.
            fTimeMenu.ExitActive = value
        End Set
    End Property

    Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer Implements clsInterfaces.GlobalInterface.ReceiveCommand

        ' With no explicit Return, the function yields 0 on every path.
        If Cmd Is Nothing Then Return 0

        ' Both stop-mode keys from the constructor share this prefix, so Value is the
        ' PhotoModeEnum stored with the chosen key, converted back from its integer form.
        If Cmd.StartsWith("[1]Stopmode ") Then
            PhotoMode = CInt(Value)
        End If

        ' Matches the third constructor key; Show is modeless, so this returns at once.
        If Cmd = "Show delay options" Then

            fTimeMenu.Show()

        End If

    End Function

    Property StartActive() As Boolean Implements clsInterfaces.GlobalInterface.StartActive
        Get
            Return m_StartActive
        End Get
        Set(ByVal value As Boolean)
            m_StartActive = value
        End Set
    End Property

#End Region



    Public Sub New()

        ' Both keys carry the [1]Stopmode prefix that ReceiveCommand routes on; the value is what
        ' it stores in PhotoMode.
        m_CommandDictionary.Add("[1]Stopmode - Stop after taking a photo", PhotoModeEnum.StopAfterPhoto)
        m_CommandDictionary.Add("[1]Stopmode - No Stop after taking a photo", PhotoModeEnum.NoStopAfterPhoto)
        m_CommandDictionary.Add("Show delay options", 1)

    End Sub


    Private Sub TakeThisPhoto()
        TakePhoto = True

    End Sub


    Private Sub InitNewPhoto()
        ' Reading through the getter fills in the 8-second default if the delay is still zero.
        ' Writing back clamps it to at least one tick and pushes it to fTimeMenu.
        DelayTimeTicks = DelayTimeTicks
        ' With the default delay, the next photo is due at Now plus 8 seconds.
        NextPhotoDate = Now.Add(New TimeSpan(DelayTimeTicks))
        TakePhoto = False

    End Sub


    Private Sub fTimeMenu_NewTime(ByVal TotalTicks As Long) Handles fTimeMenu.NewTime

        ' Stored directly, bypassing the property's clamp and the form update, and it moves the
        ' schedule only at the next InitNewPhoto. Until then, a value of 0 or less makes CalcDsp
        ' skip both the countdown and the photo.
        m_DelayTimeTicks = TotalTicks

    End Sub


    Public Event KeyboardKeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseDownEvent
    Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseMoveEvent
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseUpEvent

    Public Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownExt

    End Sub

    Public Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressExt

    End Sub

    Public Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpExt

    End Sub


    Public Sub MouseDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseDownExt

    End Sub

    Public Sub MouseMoveExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseMoveExt

    End Sub

    Public Sub MouseUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseUpExt

    End Sub

    ''' <summary>
    ''' Called once per frame with the frame and a Graphics to draw on; returns 0, or -1 if drawing
    ''' the countdown throws.
    ''' </summary>
    Public Function CalcDsp(ByVal SrcBitmap As System.Drawing.Bitmap, ByRef gr As System.Drawing.Graphics) As Integer Implements clsInterfaces.VideoDspInterface.CalcDsp

        ' Reached only when the flag was left set after a photo, as in stop mode: frames pass
        ' through unchanged and no new photo is taken.
        If TakePhoto Then Return 0

        If NextPhotoDate.Ticks < Now.Ticks Then
            If m_DelayTimeTicks > 0 Then
                TakeThisPhoto()
            End If
        End If

        If TakePhoto Then

            ' The copy is made before this method draws anything on gr.
            CurrentPhoto = SrcBitmap.Clone

            RaiseEvent SendCommand(Me, "[CMD]SAVE_IMAGE", CurrentPhoto)

            If Me.PhotoMode = PhotoModeEnum.StopAfterPhoto Then

                ' Returns before InitNewPhoto, so TakePhoto stays set and the early return above
                ' takes over until ImageNeeded is set again.
                RaiseEvent SendCommand(Me, "[CMD]STOP", Nothing)

                Return 0

            End If

        End If

        Dim TimeLeft As TimeSpan
        Dim Sec As Integer
        Dim FontSize As Single
        Dim xx, yy As Integer
        If m_DelayTimeTicks > 0 Then
            TimeLeft = NextPhotoDate.Subtract(Now)

            ' CInt rounds to the nearest whole number, with halves going to the even one; 0.4 s
            ' left shows 0 and 2.5 s shows 2.
            Sec = CInt(TimeLeft.TotalSeconds)

            Try

                ' Once the due time is more than half a second past, Sec is negative and nothing
                ' is drawn.
                If Sec >= 0 Then

                    If Sec > 0 Then
                        ' The digit grows as the count falls: 8 s gives 12.5 px, 2 s gives 50 px
                        ' and 1 s gives 100 px. Anything above 12 s hits the 8 px floor below.
                        FontSize = CSng(100 / Math.Abs(Sec))
                    Else
                        FontSize = 100
                    End If

                    If FontSize < 8 Then FontSize = 8

                    Using f As New Font("Arial", FontSize, FontStyle.Bold, GraphicsUnit.Pixel)
                        ' Centres the text by halving the space left over after measuring it at
                        ' this font.
                        xx = CInt(((SrcBitmap.Width - (gr.MeasureString(Sec.ToString, f).Width))) / 2)
                        yy = CInt(((SrcBitmap.Height - (gr.MeasureString(Sec.ToString, f).Height))) / 2)


                        gr.DrawString(Sec.ToString, f, Brushes.LightGreen, xx, yy)
                    End Using


                    If Sec = 0 Then

                        ' At zero, a 20 px near-white frame with alpha 220 is drawn 10 px in from
                        ' each edge.
                        Using BandPen As New Pen(Color.FromArgb(220, 255, 255, 255), 20)
                            gr.DrawRectangle(BandPen, New Rectangle(10, 10, SrcBitmap.Width - 20, SrcBitmap.Height - 20))
                        End Using

                    End If

                End If

            Catch ex As Exception
                ' A drawing failure ends the frame here, before the rescheduling below, so a
                ' TakePhoto set on this frame stays set.
                Return -1
            End Try


        End If


        If TakePhoto Then

            ' In the non-stopping mode the next countdown starts right after the photo frame.
            InitNewPhoto()

        End If


        ' The Dongle getter is queried on every frame.
        If Me.Dongle <= 1 Then
            Using f As New Font("arial", 10, FontStyle.Italic)
                ' The watermark drifts because a tick is 100 ns: x moves one pixel every 0.16 s
                ' and y one pixel every 0.1 s, each wrapping at the frame edge.
                gr.DrawString("Photo plugin demo", f, Brushes.Gray, (Now.Ticks / 1600000.0) Mod SrcBitmap.Width, (Now.Ticks / 1000000.0) Mod SrcBitmap.Height)
            End Using
        End If

    End Function

    Public ReadOnly Property HasOptionsDialog() As Boolean Implements clsInterfaces.VideoDspInterface.HasOptionsDialog
        Get
            Return True
        End Get
    End Property

    Public Property ImageNeeded() As Boolean Implements clsInterfaces.VideoDspInterface.ImageNeeded
        Get
            Return m_ImageNeeded
        End Get
        Set(ByVal value As Boolean)
            m_ImageNeeded = value
            ' Any write, whatever the value, restarts the countdown and clears TakePhoto; this is
            ' also what resumes frames after a photo in stop mode.
            InitNewPhoto()

        End Set
    End Property

    Public Function ShowOptionsDialog() As Boolean Implements clsInterfaces.VideoDspInterface.ShowOptionsDialog
        ' Shows the delay form modeless; no result is assigned, so the function returns False.
        fTimeMenu.Show()
    End Function

    Public Property LinkId() As Integer Implements clsInterfaces.VideoDspInterface.LinkId
        Get
            Return m_LinkId
        End Get
        Set(ByVal value As Integer)
            m_LinkId = value
        End Set
    End Property


    Private disposedValue As Boolean = False        ' Aufspüren überflüssiger Aufrufe

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The form is released only on the Dispose() path.
                fTimeMenu.Dispose()
            End If

            Finalize()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(ByVal disposing As Boolean) oben ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Public Property Dongle() As clsInterfaces.DongleEnum Implements clsInterfaces.GlobalInterface.Dongle


        Get
            ' MyBase.ToString resolves to Object.ToString, which gives the class's full type name;
            ' cDongle uses that name as its key.
            Return cDongle.GetDongle(MyBase.ToString)
        End Get

        Set(ByVal value As clsInterfaces.DongleEnum)

            Dim tmpdongle As DongleEnum

            ' The incoming value is not used; the state comes from DongleRequest, and a result of
            ' 0 leaves the stored state unchanged.
            tmpdongle = DongleRequest(MyBase.ToString)

            If tmpdongle = 0 Then
                Exit Property
            End If

            cDongle.SetDongle(MyBase.ToString, tmpdongle)

        End Set
    End Property


    Public Property ClassAboutInfo() As String Implements clsInterfaces.GlobalInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(ByVal value As String)
            m_ClassAboutInfo = value
        End Set
    End Property

End Class
