' Wraps a motion-detection engine (cMotionDetection) as a plugin: the host lists the preset labels
' in CommandDictionary and sends one back through ReceiveCommand, which turns it into numeric
' engine parameters. Mode and Quality check the dongle level and fall back to a restricted choice
' when it is 0 or 1. The options form and this class keep the two noise thresholds in step: slider
' events call the clamping setters, and those setters write the stored value back to the sliders.
' The constructor builds the command list and then applies defaults through the same setters, so
' the engine and form start consistent.
Imports System.Drawing.Image
Imports TB_Interface
Imports TB_Interface.clsInterfaces
Imports TB_Interface.Functions
Imports System.Drawing.Imaging

Partial Public Class clsMotionDetection
    Implements clsInterfaces.VideoDspInterface

    ''' <summary>
    ''' Display modes offered under the "[1]Mode:" commands; only Debug switches the engine's colour
    ''' mask on, and the two debug modes need a dongle level above 1.
    ''' </summary>
    Private Enum ModeEnum
        Zoomed
        Marked
        [Debug]
        MaskDebug
    End Enum

    ''' <summary>
    ''' Timing presets; each one sets TimeToMoveFactor, ExposureTime and MinimumImages together in
    ''' the MotionSpeedMode setter.
    ''' </summary>
    Private Enum MotionSpeedEnum
        Normal
        Quick
        Slow
    End Enum

    ''' <summary>
    ''' Raised by the ImageNeeded setter to push named "[SET_VALUE]" values back to the host; Value
    ''' is passed ByRef.
    ''' </summary>
    Event SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object) Implements clsInterfaces.GlobalInterface.SendCommand

    Private m_ClassKeyName As String = "Motion"
    Private m_ClassDescription As String = "Motion detection"
    Private m_ClassAboutInfo As String = "Contoso Vision Ltd."
    Private m_LinkId As Integer
    Private m_ExitActive As Boolean
    Private m_StartActive As Boolean
    Private m_ImageSize As Size
    Private m_ImageNeeded As Boolean
    Private m_CommandDictionary As New Dictionary(Of String, Object)
    Private m_ClassOrdnerNumber As Integer

    ''' <summary>
    ''' WithEvents so the form's threshold events reach the handlers at the end of the class; the
    ''' threshold setters also write into this form's trackbars.
    ''' </summary>
    WithEvents fOptions As New frmOptions

    ''' <summary>
    ''' Holds every working parameter; the private properties here forward to it.
    ''' </summary>
    Private cMotionDetection As New clsMotionDetectionMath
    Private LinePen As New Pen(Color.Red, 10)
    Private m_MaskBm As Bitmap

    Private OldMousePos As Point
    Private cDongle As New clsDongle

    Private MaskBitmap As Bitmap
    Private m_Quality As QualityEnum
    Private m_Mode As ModeEnum
    Private m_MotionSpeedMode As MotionSpeedEnum
    Private m_UseHotSpotCalculation As Boolean = True

    ''' <summary>
    ''' Noise threshold forwarded to the engine, with -1 meaning "auto".
    ''' </summary>
    Private Property ImageNoiseTreshold As Integer
        Get
            Return cMotionDetection.ImageNoiseTreshold
        End Get
        Set(value As Integer)
            ' Auto is resolved before clamping, so -1 becomes 30. Anything else is clamped to [-1,
            ' 128]: 200 becomes 128, and -5 becomes -1.
            If value = -1 Then
                value = 30
            End If
            value = Math.Min(128, value)
            value = Math.Max(-1, value)
            cMotionDetection.ImageNoiseTreshold = value
            ' The trackbar is set from the engine's stored value rather than the raw input, so the
            ' slider shows what is actually in force. A TrackBar throws if Value lies outside its
            ' Minimum..Maximum.
            fOptions.trckBarImageNoiseTreshold.Value = cMotionDetection.ImageNoiseTreshold
        End Set
    End Property

    ''' <summary>
    ''' Object-size noise level in percent; -1 means auto and becomes 2. Other values are clamped to
    ''' [-1, 100], so the "normal" command value 3 is kept as is.
    ''' </summary>
    Private Property ObjectSizeNoiseLevelPercent As Single
        Get
            Return cMotionDetection.ObjectSizeNoiseLevelPercent
        End Get
        Set(value As Single)
            If value = -1 Then
                value = 2
            End If
            value = Math.Min(100, value)
            value = Math.Max(-1, value)
            cMotionDetection.ObjectSizeNoiseLevelPercent = value
            fOptions.trckBarObjectSizeTreshold.Value = cMotionDetection.ObjectSizeNoiseLevelPercent
        End Set
    End Property

    ''' <summary>
    ''' Applies a speed preset; for example, Quick gives factor 1, exposure 150 and at least 2
    ''' images.
    ''' </summary>
    Private Property MotionSpeedMode As MotionSpeedEnum
        Get
            Return m_MotionSpeedMode
        End Get
        Set(value As MotionSpeedEnum)
            m_MotionSpeedMode = value
            Select Case value
                Case MotionSpeedEnum.Normal
                    cMotionDetection.TimeToMoveFactor = 3
                    cMotionDetection.ExposureTime = 500
                    cMotionDetection.MinimumImages = 3
                Case MotionSpeedEnum.Quick
                    cMotionDetection.TimeToMoveFactor = 1
                    cMotionDetection.ExposureTime = 150
                    cMotionDetection.MinimumImages = 2
                Case MotionSpeedEnum.Slow
                    cMotionDetection.TimeToMoveFactor = 3
                    cMotionDetection.ExposureTime = 2000
                    cMotionDetection.MinimumImages = 5
            End Select

            ' Self-assignment re-runs the setter, so the current percentage is pushed again to the
            ' engine and trackbar after the timing change. A stored -1, which comes from an input
            ' below -1, is turned into 2 here.
            ObjectSizeNoiseLevelPercent = ObjectSizeNoiseLevelPercent

        End Set
    End Property

    ''' <summary>
    ''' Sets the display mode, then decides whether the engine builds a result image and uses the
    ''' colour mask.
    ''' </summary>
    Private Property Mode As ModeEnum
        Get
            Return m_Mode
        End Get
        Set(value As ModeEnum)
            m_Mode = value

            ' Cleared first, so the Select below is the only place that decides the final value.
            cMotionDetection.CreateResultImage = False

            If (value = ModeEnum.Debug Or value = ModeEnum.MaskDebug) AndAlso cDongle.GetDongle(Me.ToString) <= 1 Then
                MessageBox.Show("Your dongle does not allow to change this value", Me.ToString)
                value = ModeEnum.Zoomed
            End If
            ' Reads the stored m_Mode. With dongle level 0 or 1, a debug choice is stored as
            ' Marked and the user is told why.
            If (Mode = ModeEnum.Debug Or Mode = ModeEnum.MaskDebug) AndAlso (Dongle = 0 Or Dongle = 1) Then
                m_Mode = ModeEnum.Marked
                MsgBox("Dongle not found for Debug mode." & vbCrLf & "With the dongle, you can select areas for motion detection and you can show the motion results.")
            End If

            ' Debug gets result image plus colour mask. Every other mode, MaskDebug included, gets
            ' the result image without the mask.
            Select Case Mode
                Case ModeEnum.Debug
                    cMotionDetection.CreateResultImage = True
                    cMotionDetection.UseColorMask = True
                Case Else
                    cMotionDetection.CreateResultImage = True
                    cMotionDetection.UseColorMask = False
            End Select

            ' Each mode change resets the hot-spot rectangle to empty.
            cMotionDetection.HotSpotRectangle = New Rectangle(0, 0, 0, 0)
        End Set
    End Property

    ''' <summary>
    ''' Maps the quality preset to the engine's QualityPercent.
    ''' </summary>
    Private Property Quality As QualityEnum
        Get
            Return m_Quality
        End Get
        Set(value As QualityEnum)
            ' `And` and `AndAlso` share precedence here, so both enum tests are combined before
            ' the dongle check. Example: Best at dongle level 1 becomes Quick, which is 25
            ' percent.
            If value <> QualityEnum.Quick And value <> QualityEnum.Very_Quick AndAlso cDongle.GetDongle(Me.ToString) <= 1 Then
                MessageBox.Show("Your dongle does not allow to change this value", Me.ToString)
                value = QualityEnum.Quick
            End If

            m_Quality = value

            Select Case m_Quality
                Case QualityEnum.Very_Quick
                    cMotionDetection.QualityPercent = 10
                Case QualityEnum.Quick
                    cMotionDetection.QualityPercent = 25
                Case QualityEnum.Normal
                    cMotionDetection.QualityPercent = 50
                Case QualityEnum.Good
                    cMotionDetection.QualityPercent = 75
                Case QualityEnum.Best
                    cMotionDetection.QualityPercent = 100
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the engine's flag directly; nothing is kept in this class.
    ''' </summary>
    Public Property UseHotSpotCalculation As Boolean
        Get
            Return cMotionDetection.UseCalcHotSpotRectangle
        End Get
        Set(ByVal value As Boolean)
            cMotionDetection.UseCalcHotSpotRectangle = value
        End Set
    End Property

    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements clsInterfaces.GlobalInterface.AdditionalModulFunction
        Return 0
    End Function

    Public ReadOnly Property ClassIcon48x48() As System.Drawing.Bitmap Implements clsInterfaces.GlobalInterface.ClassIcon48x48
        Get
            Return My.Resources.Dsp_Motion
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

    Public Property ExitActive() As Boolean Implements clsInterfaces.GlobalInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            m_ExitActive = value
            ' Mirrored into the engine so it sees the same exit request.
            cMotionDetection.ExitActive = m_ExitActive
        End Set
    End Property

    Public ReadOnly Property HasOptionsDialog() As Boolean Implements clsInterfaces.GlobalInterface.HasOptionsDialog
        Get
            Return True
        End Get
    End Property

    Public Function ShowOptionsDialog() As Boolean Implements clsInterfaces.GlobalInterface.ShowOptionsDialog
        fOptions.Show()
    End Function

    Public Property StartActive() As Boolean Implements clsInterfaces.GlobalInterface.StartActive
        Get
            Return m_StartActive
        End Get
        Set(ByVal value As Boolean)
            m_StartActive = value
        End Set
    End Property

    Public Property ImageNeeded() As Boolean Implements clsInterfaces.GlobalInterface.ImageNeeded
        Get
            Return m_ImageNeeded
        End Get
        Set(ByVal value As Boolean)
            m_ImageNeeded = value

            ' When the host stops supplying images, sends a rectangle at (0,0) with m_ImageSize's
            ' dimensions and a Nothing result bitmap through SendCommand.
            If Not value Then
                Dim Rect As New Rectangle(0, 0, m_ImageSize.Width, m_ImageSize.Height)
                RaiseEvent SendCommand(Me, "[SET_VALUE]MotionDetectionRectangle", Rect)
                RaiseEvent SendCommand(Me, "[SET_VALUE]MotionDetectionResultBitmap", Nothing)
            End If

        End Set
    End Property

    Public Property ClassDescription As String Implements clsInterfaces.GlobalInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(value As String)
            m_ClassDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Keys carry a "[n]" group prefix plus a label, and each value is what ReceiveCommand receives
    ''' for that entry.
    ''' </summary>
    Public ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements clsInterfaces.GlobalInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    ''' <summary>
    ''' Routes a command by substring of its text, so "[2]Quality: Good" reaches the Quality branch.
    ''' The first matching branch wins.
    ''' </summary>
    Public Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer Implements clsInterfaces.GlobalInterface.ReceiveCommand
        Try

#If DEBUG Then
            System.Diagnostics.Debug.Print(Cmd)
#End If

            If Cmd.Contains("Quality:") Then
                ' Value is the dictionary entry's object; it is converted implicitly to the enum
                ' expected by the setter.
                Quality = Value
            ElseIf Cmd.Contains("Mode:") Then
                Mode = Value
            ElseIf Cmd.Contains("Motion speed:") Then
                MotionSpeedMode = Value
            ElseIf Cmd.Contains("Object size noise reduction:") Then
                ' Val turns the stored number into a Single; for example, the "auto" entry's -1
                ' becomes 2 percent in the setter.
                ObjectSizeNoiseLevelPercent = Val(Value)
            ElseIf Cmd.Contains("Hot Spot:") Then
                ' Hot-spot entries store 0 and 1, which Convert.ToBoolean maps to False and True.
                UseHotSpotCalculation = Convert.ToBoolean(Value)
            ElseIf Cmd.Contains("Noise Options") Then
                fOptions.Show()
            ElseIf Cmd.Contains("MultiThreading") Then
                cMotionDetection.UseThreading = Convert.ToBoolean(Value)
            ElseIf Cmd.Contains("Allow quick zoom out:") Then
                cMotionDetection.AllowQuickZoomOut = Convert.ToBoolean(Value)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Dictionary keys must be unique; Add throws on a repeated key.
    ''' </summary>
    Sub New()
        m_CommandDictionary.Add("[1]Mode: Zoomed", ModeEnum.Zoomed)
        m_CommandDictionary.Add("[1]Mode: Marked", ModeEnum.Marked)
        m_CommandDictionary.Add("[1]Mode: Debug", ModeEnum.Debug)
        m_CommandDictionary.Add("[1]Mode: Debug Mask", ModeEnum.MaskDebug)

        m_CommandDictionary.Add("[2]Quality: Very Quick", QualityEnum.Very_Quick)
        m_CommandDictionary.Add("[2]Quality: Quick", QualityEnum.Quick)
        m_CommandDictionary.Add("[2]Quality: Normal", QualityEnum.Normal)
        m_CommandDictionary.Add("[2]Quality: Good", QualityEnum.Good)
        m_CommandDictionary.Add("[2]Quality: Best", QualityEnum.Best)

        m_CommandDictionary.Add("[3]Motion speed: Quick", MotionSpeedEnum.Quick)
        m_CommandDictionary.Add("[3]Motion speed: Normal", MotionSpeedEnum.Normal)
        m_CommandDictionary.Add("[3]Motion speed: Slow", MotionSpeedEnum.Slow)

        m_CommandDictionary.Add("[4]Noise Options dialogue", Nothing)
        m_CommandDictionary.Add("[4]Object size noise reduction: auto", -1)
        m_CommandDictionary.Add("[4]Object size noise reduction: none", 0)
        m_CommandDictionary.Add("[4]Object size noise reduction: small objects", 1)
        m_CommandDictionary.Add("[4]Object size noise reduction: normal", 3)
        m_CommandDictionary.Add("[4]Object size noise reduction: large objects", 10)
        m_CommandDictionary.Add("[4]Object size noise reduction: very large objects", 20)

        m_CommandDictionary.Add("[5]Hot Spot: none", 0)
        m_CommandDictionary.Add("[5]Hot Spot: calc", 1)

        m_CommandDictionary.Add("[6]MultiThreading: OFF", False)
        m_CommandDictionary.Add("[6]MultiThreading: ON", True)

        m_CommandDictionary.Add("[7]Allow quick zoom out: OFF", False)
        m_CommandDictionary.Add("[7]Allow quick zoom out: ON", True)

        ' Defaults go through the property setters, so the engine and trackbars are set as well.
        ' Quick and Zoomed pass the dongle checks without a message box.
        Quality = QualityEnum.Quick
        Mode = ModeEnum.Zoomed
        ' -1 resolves to the auto values, 2 percent and 30.
        ObjectSizeNoiseLevelPercent = -1
        ImageNoiseTreshold = -1
        cMotionDetection.AllowQuickZoomOut = False

        ' Threading is enabled only when more than one processor is reported.
        If System.Environment.ProcessorCount > 1 Then
            cMotionDetection.UseThreading = True
        Else
            cMotionDetection.UseThreading = False
        End If
    End Sub
    Public Property ClassOrdnerNumber() As Integer Implements clsInterfaces.GlobalInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(ByVal value As Integer)
            m_ClassOrdnerNumber = value
        End Set
    End Property

    Private Enum QualityEnum
        Very_Quick
        Quick
        Normal
        Good
        Best
    End Enum

    ''' <summary>
    ''' Escape asks for confirmation and then removes the manually drawn mask from the engine.
    ''' </summary>
    Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownExt

        If e.KeyCode = Keys.Escape Then
            Dim Result As MsgBoxResult = MsgBox("Would you like to clear the Mask-image?", MsgBoxStyle.YesNo, "Motion detection")
            If Result = MsgBoxResult.Yes Then
                cMotionDetection.ManuMaskImage = Nothing
            End If
        End If
    End Sub
    Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressExt

    End Sub

    Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpExt
    End Sub


    ''' <summary>
    ''' A mouse release is handled exactly like a move, passing the same arguments on to
    ''' MouseMoveExt.
    ''' </summary>
    Sub MouseUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseUpExt
        MouseMoveExt(sender, e)
    End Sub

    Public Event KeyboardKeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseDownEvent
    Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseMoveEvent
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements clsInterfaces.MouseKeyOutInterface.MouseUpEvent
    Public Property LinkId() As Integer Implements TB_Interface.clsInterfaces.GlobalInterface.LinkId
        Get
            Return m_LinkId
        End Get
        Set(ByVal value As Integer)
            m_LinkId = value
        End Set
    End Property


    ''' <summary>
    ''' Set after the first Dispose call so later calls skip the release block.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                fOptions.Dispose()
                LinePen.Dispose()
                If m_MaskBm IsNot Nothing Then m_MaskBm.Dispose()
            End If
            Me.Finalize()
        End If
        Me.disposedValue = True
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' Does the disposal work itself, then suppresses finalization since the resources are
        ' already released.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The getter asks cDongle for the level under this instance's ToString key. The setter ignores
    ''' the incoming value, asks DongleRequest instead, and stores the result only when it is
    ''' nonzero.
    ''' </summary>
    Public Property Dongle As clsInterfaces.DongleEnum Implements clsInterfaces.GlobalInterface.Dongle
        Get
            Return cDongle.GetDongle(Me.ToString)
        End Get
        Set(ByVal value As clsInterfaces.DongleEnum)
            Dim Result As DongleEnum = DongleRequest(Me.ToString)
            If Result <> 0 Then
                cDongle.SetDongle(Me.ToString, Result)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Slider changes go through the clamping setter, which also writes the final value back to the
    ''' trackbar.
    ''' </summary>
    Private Sub fOptions_OnNoiseTresholdChange(ByVal NewValue As Integer) Handles fOptions.OnNoiseTresholdChange
        ImageNoiseTreshold = NewValue
    End Sub

    ''' <summary>
    ''' Same path for the object-size slider; -1 from the form would resolve to 2 percent.
    ''' </summary>
    Private Sub fOptions_OnObjectSizeTresholdPercentChange(ByVal NewValue As Single) Handles fOptions.OnObjectSizeTresholdPercentChange
        ObjectSizeNoiseLevelPercent = NewValue
    End Sub

    Public Property ClassAboutInfo As String Implements clsInterfaces.GlobalInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(value As String)
            m_ClassAboutInfo = value
        End Set
    End Property
End Class
