' Implements a video plugin that applies one selectable pixel effect to each frame and draws the
' result onto the host's Graphics. The host or the options form sets the state through
' ReceiveCommand and fOptions_ValueChanged: the chosen effect in CalcIndex, its strength in
' CalcValue, and an optional second image in SecondBitmap. CalcDsp then reads that state on every
' frame. It packs the effect and its parameters into an integer array and hands the frame bytes to
' clsCalc.PixelManipulationCalc. It then rebuilds a bitmap from the bytes and draws it. When no
' second image was sent, the unprocessed bytes of each frame are kept as the second input for the
' next frame.
Imports System.Drawing
Imports TB_Interface
Imports TB_Interface.clsInterfaces
Imports System.Windows
Imports Dsp_ImageManipulation.TB.Imaging.modImaging

Public Class clsImageManipulation
    Implements TB_Interface.clsInterfaces.VideoDspInterface

#Region "IModule Member"

    Private m_ClassKeyName As String = "Manipulation"

    Public Property ClassKeyName As String Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.ClassKeyName
        Get
            Return m_ClassKeyName
        End Get
        Set(ByVal Value As String)
            m_ClassKeyName = Value
        End Set
    End Property

    Private m_ClassDescription As String = "Image manipulation"

    Public Property ClassDescription As String Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(ByVal Value As String)
            m_ClassDescription = Value
        End Set
    End Property

    Private m_ClassAboutInfo As String = "ALTAZO GmbH"

    ''' <summary>
    ''' Filled in the constructor with the commands the host may send back through ReceiveCommand;
    ''' each key carries a "[n]" group prefix that ReceiveCommand strips off.
    ''' </summary>
    Private m_CommandDictionary As New Dictionary(Of String, Object)

    Public ReadOnly Property CommandDictionary() As Dictionary(Of String, Object) Implements TB_Interface.clsInterfaces.GlobalInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    ''' <summary>
    ''' Effect applied by CalcDsp; it keeps its default value until a command sets it.
    ''' </summary>
    Private CalcIndex As clsCalc.CalcIndexEnum
    Private SecondBitmap As Bitmap = Nothing

    ''' <summary>
    ''' Effect strength, set by the "CalcValue" command or by the options form, and scaled per
    ''' effect in CalcDsp.
    ''' </summary>
    Private CalcValue As Integer

    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements TB_Interface.clsInterfaces.GlobalInterface.AdditionalModulFunction
        Return 0
    End Function

    ''' <summary>
    ''' The function has no Return statement, so it returns the Integer default 0 on every path.
    ''' </summary>
    Public Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer Implements TB_Interface.clsInterfaces.GlobalInterface.ReceiveCommand


        ' Strips a group prefix, so "[2]Blur" from CommandDictionary arrives as "Blur"; a name
        ' that does not start with "[" is used unchanged.
        If Cmd.StartsWith("[") AndAlso Cmd.Contains("]") Then
            Cmd = Cmd.Substring(Cmd.IndexOf("]") + 1)
        End If

        Dim Cmd_successful As Boolean


        If Cmd = "CalcIndex" Then
            Try
                Dim CalcIndexList As New List(Of String)
                Dim NumberArray As New List(Of Int32)
                CalcIndexList.AddRange([Enum].GetNames(GetType(clsCalc.CalcIndexEnum)))
                NumberArray.AddRange(CType([Enum].GetValues(GetType(clsCalc.CalcIndexEnum)), Integer()))
            Catch ex As Exception
                CalcIndex = clsCalc.CalcIndexEnum.None
            End Try
        End If

        ' If Value cannot be converted, the effect selection falls back to None and the command
        ' counts as unsuccessful.
        If Cmd = "CalcValue" Then
            Try
                CalcValue = CInt(Value)
                Cmd_successful = True
            Catch ex As Exception
                CalcIndex = clsCalc.CalcIndexEnum.None
            End Try
        End If

        ' A Value that is not a Bitmap throws, which clears SecondBitmap. CalcDsp then goes back
        ' to using the previous frame as its second input.
        If Cmd = "CalcBitmap" Then
            Try
                SecondBitmap = CType(Value, Bitmap)
                Cmd_successful = True
            Catch ex As Exception
                SecondBitmap = Nothing
            End Try
        End If


        If Cmd = "Show" Then
            fOptions.Show()
            Cmd_successful = True
        End If

        ' Any command not handled above is matched against the effect names. An unknown name
        ' leaves CalcIndex unchanged, so "Sharp" selects Sharp and "Foo" changes nothing.
        If Not Cmd_successful Then

            Dim CalcIndexList As New List(Of String)
            Dim NumberArray As New List(Of Int32)
            ' Enum.GetNames and Enum.GetValues both list members in value order, so index n in
            ' each list refers to the same member.
            CalcIndexList.AddRange([Enum].GetNames(GetType(clsCalc.CalcIndexEnum)))
            NumberArray.AddRange(CType([Enum].GetValues(GetType(clsCalc.CalcIndexEnum)), Integer()))
            For n = 0 To CalcIndexList.Count - 1
                If CalcIndexList(n) = Cmd Then
                    CalcIndex = CType(NumberArray(n), clsCalc.CalcIndexEnum)
                    Exit For
                End If
            Next
        End If


    End Function


    Private m_ClassOrdnerNumber As Integer
    Public Property ClassOrdnerNumber As Integer Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(ByVal Value As Integer)
            m_ClassOrdnerNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Registers "[1]Show" plus one "[2]&lt;effect name&gt;" entry per effect, with the effect's
    ''' numeric value as the dictionary value.
    ''' </summary>
    Public Sub New()
        Dim CalcIndexList As New List(Of String)
        Dim NumberArray As New List(Of Int32)

        m_CommandDictionary.Add("[1]Show", 1)

        CalcIndexList.AddRange([Enum].GetNames(GetType(clsCalc.CalcIndexEnum)))
        NumberArray.AddRange(CType([Enum].GetValues(GetType(clsCalc.CalcIndexEnum)), Integer()))

        For n = 0 To CalcIndexList.Count - 1
            m_CommandDictionary.Add("[2]" & CalcIndexList(n), NumberArray(n))
        Next
    End Sub

#End Region

#Region "IMouseKey"

    Public Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownExt

    End Sub

    Public Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressExt

    End Sub

    Public Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpExt

    End Sub
    Public Sub MouseDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownExt

    End Sub

    Public Sub MouseMoveExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveExt

    End Sub

    Public Sub MouseUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseUpExt

    End Sub

    Public Event KeyboardKeyDownEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseDownEvent
    Public Event MouseMoveEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseMoveEvent
    Public Event MouseUpEvent As TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseUpEventEventHandler Implements TB_Interface.clsInterfaces.MouseKeyOutInterface.MouseUpEvent

#End Region


    Public Event SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object) Implements TB_Interface.clsInterfaces.GlobalInterface.SendCommand

    ''' <summary>
    ''' Holds the licence state that the Dongle property reads on every frame.
    ''' </summary>
    Dim cDongle As New clsDongle
    ''' <summary>
    ''' Performs the pixel work for CalcDsp.
    ''' </summary>
    Dim cCalc As New clsCalc


#Region "VideoDsp"

    Property ImageNeeded As Boolean Implements TB_Interface.clsInterfaces.VideoDspInterface.ImageNeeded

    ''' <summary>
    ''' WithEvents lets fOptions_ValueChanged receive the form's slider changes.
    ''' </summary>
    Dim WithEvents fOptions As New frmOptions()

    ''' <summary>
    ''' Second input for PixelManipulationCalc: either the sent bitmap converted to the frame's
    ''' format, or the previous frame's unprocessed bytes. It is Nothing on the first frame if no
    ''' bitmap was sent.
    ''' </summary>
    Private SecondBitmapArray() As Byte

    ''' <summary>
    ''' Converts the frame to bytes and builds the parameter array for the current effect. It runs
    ''' the effect in place on those bytes, then draws them at the origin of gr.
    ''' </summary>
    Public Function CalcDsp(ByVal SrcBitmap As System.Drawing.Bitmap, ByRef gr As System.Drawing.Graphics) As Integer Implements TB_Interface.clsInterfaces.VideoDspInterface.CalcDsp
        Dim ByteArray() As Byte = BitmapDataToArray(SrcBitmap)
        Dim temp_SecondBitmapArray() As Byte = Nothing

        ' BlurInternal is rewritten into the field itself, so later frames and callers see Blur.
        If CalcIndex = clsCalc.CalcIndexEnum.BlurInternal Then CalcIndex = clsCalc.CalcIndexEnum.Blur

        If SecondBitmap Is Nothing Then
            ' The copy is taken before the effect runs, so it holds this frame's original pixels.
            ' It becomes SecondBitmapArray only after the calculation, so the current frame is
            ' always compared with the previous one.
            temp_SecondBitmapArray = CType(ByteArray.Clone(), Byte())
        Else
            ' A bitmap sent with CalcBitmap is read on every frame, in the frame's pixel format.
            SecondBitmapArray = BitmapDataToArray(SecondBitmap, SrcBitmap.PixelFormat)
        End If

        ' Element 0 is the effect index and the following elements are its parameters. ReDim
        ' Preserve fills added elements with 0, so ReplaceColor passes seven zero parameters.
        Dim IntArray() As Integer
        ReDim IntArray(0)
        IntArray(0) = CalcIndex

        ' IntArray(1) as CalcIntOption 

        Select Case CalcIndex

            Case clsCalc.CalcIndexEnum.None

            Case clsCalc.CalcIndexEnum.Add
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue

            Case clsCalc.CalcIndexEnum.Blur
                ReDim Preserve IntArray(2)
                IntArray(1) = 0
                IntArray(2) = CalcValue

            Case clsCalc.CalcIndexEnum.Brightness
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue

            Case clsCalc.CalcIndexEnum.ChangeColor
                ReDim Preserve IntArray(1)
                ' The Double result is rounded to Integer on assignment with banker's rounding:
                ' CalcValue 50 gives 0.5*3+1 = 2.5, stored as 2.
                IntArray(1) = CalcValue / 100 * 3 + 1
            Case clsCalc.CalcIndexEnum.Contrast
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue


            Case clsCalc.CalcIndexEnum.DifferenceGray
                ReDim Preserve IntArray(2)
                IntArray(1) = 0
                IntArray(2) = CalcValue

            Case clsCalc.CalcIndexEnum.ExpandColor
                ReDim Preserve IntArray(7)
                IntArray(1) = CalcValue
                IntArray(2) = 0
                IntArray(3) = 0
                IntArray(4) = 0
                IntArray(5) = 128
                IntArray(6) = 128
                IntArray(7) = 128
            Case clsCalc.CalcIndexEnum.Gray
                ReDim Preserve IntArray(3)
                IntArray(1) = 1
                IntArray(2) = 1
                IntArray(3) = 1
            Case clsCalc.CalcIndexEnum.IpiDifference
                ReDim Preserve IntArray(2)
                IntArray(1) = 1
                IntArray(2) = 0
            Case clsCalc.CalcIndexEnum.IpiRows
                ReDim Preserve IntArray(1)
                ' CalcValue 7 passes 70.
                IntArray(1) = CalcValue * 10
            ' Maximum and Minimum pass only the effect index.
            Case clsCalc.CalcIndexEnum.Maximum
            Case clsCalc.CalcIndexEnum.Minimum
            Case clsCalc.CalcIndexEnum.Multiply
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue
            Case clsCalc.CalcIndexEnum.NoiseReduction
                ReDim Preserve IntArray(2)
                ' NoiseReduction's step size is a Byte of 1 to 10: the strength 0–1000 gives 0–10.
                IntArray(1) = CalcValue / 100
                IntArray(2) = 10
            Case clsCalc.CalcIndexEnum.ReplaceColor
                ReDim Preserve IntArray(7)
            Case clsCalc.CalcIndexEnum.Sharp
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue
            Case clsCalc.CalcIndexEnum.Sharp2
                ReDim Preserve IntArray(2)
                ' CalcValue 1500 gives 1.5+1 = 2.5, which rounds to 2; the raw value goes in the
                ' next element.
                IntArray(1) = CalcValue / 1000 + 1
                IntArray(2) = CalcValue
            Case clsCalc.CalcIndexEnum.Substract
                ReDim Preserve IntArray(1)
                IntArray(1) = CalcValue
        End Select

        ' PixelManipulationCalc has no None case and would return black, so None skips it.
        If CalcIndex <> clsCalc.CalcIndexEnum.None Then cCalc.PixelManipulationCalc(ByteArray, SecondBitmapArray, SrcBitmap.Size, SrcBitmap.PixelFormat, IntArray)


        ' The processed bytes are rebuilt with the source size and pixel format, so the output
        ' bitmap matches the frame's layout.
        Dim DstBitmap As Bitmap = Tb.Imaging.modImaging.ArrayToBitmapData(ByteArray, SrcBitmap.Size, SrcBitmap.PixelFormat)
        ' Updated after the calculation so that this frame's effect still used the previous
        ' frame's bytes.
        If SecondBitmap Is Nothing Then
            SecondBitmapArray = temp_SecondBitmapArray
        End If
        gr.DrawImage(DstBitmap, 0, 0)
        ' Only the temporary bitmap is disposed; gr and SrcBitmap belong to the caller.
        DstBitmap.Dispose()

        ' Draws a gray text line at or below licence level HightLightRed. Ticks count 100 ns, so
        ' the x position moves one pixel every 1.3 seconds and wraps at the frame width.
        If Me.Dongle <= DongleEnum.HightLightRed Then
            gr.DrawString("Image manipulation plugin demo", New Font("arial", 10.0F, FontStyle.Italic), Brushes.Gray, Date.Now.Ticks / 13000000 Mod SrcBitmap.Width, 0)
        End If


        Return Nothing
    End Function

    Public Function ShowOptionsDialog() As Boolean Implements TB_Interface.clsInterfaces.VideoDspInterface.ShowOptionsDialog
        fOptions.Show()
    End Function

#End Region

    ''' <summary>
    ''' The new strength takes effect on the next CalcDsp call.
    ''' </summary>
    Private Sub fOptions_ValueChanged(ByVal NewValue As Integer) Handles fOptions.ValueChanged
        CalcValue = NewValue
    End Sub

#Region "ModulBase"

    Private m_LinkId As Int32 ' Verlinkungs Id (abschnitte etc.)

    Public Property LinkId() As Integer Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.LinkId
        Get
            Return m_LinkId
        End Get
        Set(ByVal Value As Integer)
            m_LinkId = Value
        End Set
    End Property

    Private m_ExitActive As Boolean

    Public Property ExitActive() As Boolean Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal Value As Boolean)
            m_ExitActive = Value
        End Set
    End Property

    Private m_StartActive As Boolean
    Public Property StartActive() As Boolean Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.StartActive
        Get
            Return m_StartActive
        End Get
        Set(ByVal Value As Boolean)
            m_StartActive = Value
        End Set
    End Property



    ''' <summary>
    ''' Guards against disposing fOptions a second time when Dispose is called again.
    ''' </summary>
    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            fOptions.Dispose()
            Me.Finalize()
        End If
        Me.disposedValue = True
    End Sub

    ' Freigeben Ihre Ressourcen (Beispielcode "Dispose" hinzugefügt)
    Public Sub Dispose() Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ReadOnly Property HasOptionsDialog As Boolean Implements TB_Interface.clsInterfaces.VideoDspInterface.HasOptionsDialog
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The getter asks cDongle on each read, which happens once per frame in CalcDsp. The setter
    ''' ignores the value it is given: it requests a licence by the class name and stores the answer
    ''' only when it is not None.
    ''' </summary>
    Property Dongle As DongleEnum Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.Dongle
        Get
            Return cDongle.GetDongle(Me.ToString)
        End Get
        Set(ByVal Wert As DongleEnum)
            Dim NewDongle = Functions.modFunctions.DongleRequest(Me.ToString)
            If NewDongle <> DongleEnum.None Then
                cDongle.SetDongle(Me.ToString, NewDongle)
            End If

        End Set
    End Property


    Public Property ClassAboutInfo As String Implements TB_Interface.clsInterfaces.ModuleBaseDataInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(ByVal Value As String)
            m_ClassAboutInfo = Value
        End Set
    End Property
#End Region

    Public ReadOnly Property ClassIcon48x48() As Bitmap Implements TB_Interface.clsInterfaces.GlobalInterface.ClassIcon48x48
        Get
            Return My.Resources.Dsp_ImageManipulation
        End Get
    End Property

End Class
