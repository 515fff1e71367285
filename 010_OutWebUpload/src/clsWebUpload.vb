' Adds a web-upload output stage to the host through VideoOutputInterface. The host passes frames
' to CalcOutput, which acts at most once per configured interval. For each frame it accepts, it
' rescales the frame, stamps the current time on it, saves it to one of three rotating local files
' in the chosen format, shows it as a preview and sends it by FTP. Three settings forms created in
' the constructor hold all upload settings: interval, quality, format, size, URL, credentials and
' file name. ReceiveCommand opens those forms or applies presets, keyed by the entries the
' constructor puts into CommandDictionary.
Imports TB_Interface.clsInterfaces
Public Class clsWebUpload
    Implements VideoOutputInterface

    ''' <summary>
    ''' The three settings forms are created once in New and kept for the instance's lifetime;
    ''' CalcOutput, ReceiveCommand and SetSetting read and write their members directly, so they
    ''' have to exist before any of those run.
    ''' </summary>
    Private fUploadSettings As frmUploadSettings
    Private fImageSettings As frmImageSettings
    Private fFileNameConfigurator As frmFileNameConfigurator
    Private m_ClassKeyName As String = "WebOut"
    Private m_ClassDescription As String = "Upload the image to any ftp folder"
    Private m_ClassAboutInfo As String = "Contoso Systems AG"
 
    Private m_LinkId As Integer
    Private m_ExitActive As Boolean
    Private m_StartActive As Boolean
    Private m_ImageNeeded As Boolean
    Private m_ClassOrdnerNumber As Integer
    ''' <summary>
    ''' Filled in New; each key contains a phrase that ReceiveCommand matches, and the values under
    ''' the "Setting -" keys are the preset numbers SetSetting switches on.
    ''' </summary>
    Private m_CommandDictionary As New System.Collections.Generic.Dictionary(Of String, Object)
    Public Event SendCommand(ByVal Sender As Object, ByVal Cmd As String, ByRef Value As Object) Implements GlobalInterface.SendCommand
    Public Event KeyboardKeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoOutputInterface.KeyboardKeyDownEvent
    Public Event KeyboardKeyPressEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements VideoOutputInterface.KeyboardKeyPressEvent
    Public Event KeyboardKeyUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoOutputInterface.KeyboardKeyUpEvent
    Public Event MouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseDownEvent
    Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseMoveEvent
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseUpEvent

    Private m_Dongle As DongleEnum

    ''' <summary>
    ''' Time of the last upload attempt; CalcOutput compares it with the upload interval, and after
    ''' a failed upload it is set into the future to delay the next try. New replaces this initial
    ''' value.
    ''' </summary>
    Private OldUpload As Date = Now
    Private cFileUpload As New clsFileUpload

    ''' <summary>
    ''' Selects which of three local files the next frame is written to; CalcOutput cycles it 1, 2,
    ''' 3, 1 and so on.
    ''' </summary>
    Private LocalImageIndex As Integer = 0

    ''' <summary>
    ''' Returns 0 for any input and leaves VariantData untouched.
    ''' </summary>
    Public Function AdditionalModulFunction(ByRef VariantData As Object) As Object Implements VideoOutputInterface.AdditionalModulFunction
        Return 0
    End Function

    'The dialogs are reached through CommandDictionary; there is no separate options dialog.
    Public ReadOnly Property HasOptionsDialog() As Boolean Implements VideoOutputInterface.HasOptionsDialog
        Get
            Return False
        End Get
    End Property

    Public Function ShowOptionsDialog() As Boolean Implements VideoOutputInterface.ShowOptionsDialog
        Return False
    End Function

    Public Property ClassAboutInfo() As String Implements VideoOutputInterface.ClassAboutInfo
        Get
            Return m_ClassAboutInfo
        End Get
        Set(ByVal value As String)
            m_ClassAboutInfo = value
        End Set
    End Property

    Public Property ClassDescription() As String Implements VideoOutputInterface.ClassDescription
        Get
            Return m_ClassDescription
        End Get
        Set(ByVal value As String)
            m_ClassDescription = value
        End Set
    End Property

    Public ReadOnly Property ClassIcon48x48() As System.Drawing.Bitmap Implements VideoOutputInterface.ClassIcon48x48
        Get
            Return My.Resources.WebUpload_Icon
        End Get
    End Property

    Public Property ClassKeyName() As String Implements VideoOutputInterface.ClassKeyName
        Get
            Return m_ClassKeyName
        End Get
        Set(ByVal value As String)
            m_ClassKeyName = value
        End Set
    End Property

    Public Property ClassOrdnerNumber() As Integer Implements VideoOutputInterface.ClassOrdnerNumber
        Get
            Return m_ClassOrdnerNumber
        End Get
        Set(ByVal value As Integer)
            m_ClassOrdnerNumber = value
        End Set
    End Property

    Public ReadOnly Property CommandDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements VideoOutputInterface.CommandDictionary
        Get
            Return m_CommandDictionary
        End Get
    End Property

    Public Property Dongle() As DongleEnum Implements VideoOutputInterface.Dongle
        Get
            Return m_Dongle
        End Get
        Set(ByVal value As DongleEnum)
            m_Dongle = value
        End Set
    End Property

    Public Property ExitActive() As Boolean Implements VideoOutputInterface.ExitActive
        Get
            Return m_ExitActive
        End Get
        Set(ByVal value As Boolean)
            m_ExitActive = value
        End Set
    End Property

    Public Property LinkId() As Integer Implements VideoOutputInterface.LinkId
        Get
            Return m_LinkId
        End Get
        Set(ByVal value As Integer)
            m_LinkId = value
        End Set
    End Property

    ''' <summary>
    ''' Matching uses Contains, so the bracketed prefixes on the CommandDictionary keys don't
    ''' prevent a match. The tests are separate Ifs, so a text containing several phrases triggers
    ''' each of them in turn. Any exception, including a Value that CInt can't convert, is caught,
    ''' and the result is 0 in every case.
    ''' </summary>
    Public Function ReceiveCommand(ByVal Cmd As String, ByVal Value As Object) As Integer Implements VideoOutputInterface.ReceiveCommand
        Try
            If Cmd.Contains("Show image settings") Then fImageSettings.Show()
            If Cmd.Contains("Show upload settings") Then fUploadSettings.Show()
            If Cmd.Contains("Show filename settings") Then fFileNameConfigurator.Show()
            ' Only "Setting -" uses Value; the Live entry's value 2, for example, selects the JPG
            ' preset.
            If Cmd.Contains("Setting -") Then SetSetting(CInt(Value))
            If Cmd.Contains("Open Viewer in IE") Then Process.Start("http://www.webcam-viewer.example/onlinecam/")
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Applies one of three presets to the settings forms; any other number changes nothing. Only
    ''' preset 1 calls SetDefaultConfiguration, while presets 2 and 3 just switch to a single file
    ''' name.
    ''' </summary>
    Private Sub SetSetting(ByVal Value As Integer)
        Select Case Value
            Case 1
                fImageSettings.Quality = 100
                fImageSettings.Compressor = "GIF"
                fImageSettings.cmbImageSize.SelectedIndex = 3
                fFileNameConfigurator.UseSingleFileName = False
                fFileNameConfigurator.SetDefaultConfiguration(1)
                ' Preset 1 matches the constructor defaults except for quality 100 instead of 80
                ' and the explicit size index.
                fImageSettings.UploadInterval = New System.TimeSpan(0, 0, 90)
            Case 2
                fImageSettings.Quality = 15
                fImageSettings.Compressor = "JPG"
                fImageSettings.cmbImageSize.SelectedIndex = 2
                fFileNameConfigurator.UseSingleFileName = True
                fImageSettings.UploadInterval = New System.TimeSpan(0, 0, 15)
            Case 3
                fImageSettings.Quality = 60
                fImageSettings.Compressor = "GIF"
                fImageSettings.cmbImageSize.SelectedIndex = 1
                fFileNameConfigurator.UseSingleFileName = True
                fImageSettings.UploadInterval = New System.TimeSpan(0, 0, 10)
        End Select
    End Sub

    Public Property StartActive() As Boolean Implements VideoOutputInterface.StartActive
        Get
            Return m_StartActive
        End Get
        Set(ByVal value As Boolean)
            m_StartActive = value
        End Set
    End Property

    Public Sub KeyboardKeyDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoOutputInterface.KeyboardKeyDownExt
    End Sub

    Public Sub KeyboardKeyPressExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements VideoOutputInterface.KeyboardKeyPressExt
    End Sub

    Public Sub KeyboardKeyUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements VideoOutputInterface.KeyboardKeyUpExt
    End Sub

    Public Sub MouseDownExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseDownExt
    End Sub

    Public Sub MouseMoveExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseMoveExt
    End Sub

    Public Sub MouseUpExt(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements VideoOutputInterface.MouseUpExt
    End Sub

    ''' <summary>
    ''' DstBitmap is only read, and ImageClientSize and PaintOnExternalObject are not used. No
    ''' return value is ever assigned, so the result is 0 whether the frame is uploaded, skipped by
    ''' the interval check or fails.
    ''' </summary>
    Public Function CalcOutput(ByRef DstBitmap As System.Drawing.Bitmap, ByVal ImageClientSize As System.Drawing.Size, ByRef PaintOnExternalObject As Boolean) As Integer Implements VideoOutputInterface.CalcOutput
        Dim Uploaded As Boolean
        Dim ResizedBmp As System.Drawing.Bitmap = Nothing

        If DstBitmap Is Nothing Then Exit Function
        ' Rate limit: with a 90 s interval, a frame arriving 60 s after OldUpload returns at once,
        ' and the first frame at 90 s or later goes on. This check comes before any file work, so
        ' skipped frames cost almost nothing.
        If Now.Subtract(OldUpload) < fImageSettings.UploadInterval Then Exit Function

        ' OldUpload moves forward before anything can fail, so even if deleting or saving the file
        ' below fails, the next attempt still waits a full interval.
        OldUpload = Now
        LocalImageIndex += 1
        Dim Extension As String = fImageSettings.Compressor
        ' The index runs 1, 2, 3 and then wraps, so at most three files per extension are created.
        ' The relative name places them in the process's current directory.
        If LocalImageIndex > 3 Then LocalImageIndex = 1
        Dim TempFile As New IO.FileInfo("web_upload_" & LocalImageIndex & "." & Extension)

        Try
            ' If the old file can't be deleted, the frame is dropped here without the 10 s
            ' back-off at the end.
            If TempFile.Exists Then TempFile.Delete()
        Catch ex As Exception
            Exit Function
        End Try

        Try
            Dim NewSize As System.Drawing.Size = fImageSettings.ImageSize
            ' A zero width or height in the configured size means the source size is kept; for
            ' example, a configured 0x480 with an 800x600 frame gives 800x600.
            If NewSize.Width = 0 Or NewSize.Height = 0 Then NewSize = DstBitmap.Size
            ResizedBmp = TB.Imaging.modImaging.CreateReScaledImage(DstBitmap, NewSize)
            If ResizedBmp Is Nothing Then Exit Function

            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ResizedBmp), StampFont As New System.Drawing.Font("Courier New", 12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel), StampBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(178, 128, 0, 0))
                ' The time is drawn after resizing, so the 12-pixel text keeps its size at any
                ' output size. It is drawn semi-transparent (alpha 178) at the left edge of the
                ' bottom 16 pixels.
                g.DrawString(Now.ToString, StampFont, StampBrush, 0, ResizedBmp.Height - 16)
            End Using

            ' Extension is the Compressor text and also becomes the local and remote file
            ' extension; a value other than these four upper-case names writes no file here, and
            ' the preview load below then lands in the Catch.
            Select Case Extension
                Case "JPG"
                    TB.Imaging.modImaging.SaveJpg(TempFile.FullName, ResizedBmp, fImageSettings.Quality)
                Case "GIF"
                    ' SaveGif already falls back to the plain GDI+ GIF encoder on its own errors;
                    ' this Catch covers anything that escapes it.
                    Try
                        SaveGif(TempFile.FullName, ResizedBmp, fImageSettings.Quality)
                    Catch ex As Exception
                        ResizedBmp.Save(TempFile.FullName, System.Drawing.Imaging.ImageFormat.Gif)
                    End Try
                Case "PNG"
                    ResizedBmp.Save(TempFile.FullName, System.Drawing.Imaging.ImageFormat.Png)
                Case "BMP"
                    ResizedBmp.Save(TempFile.FullName, System.Drawing.Imaging.ImageFormat.Bmp)
            End Select

            ' The new preview is assigned before the old image is disposed, so the PictureBox
            ' never holds a disposed image.
            Dim OldPreview As System.Drawing.Image = fImageSettings.picPreview.Image
            fImageSettings.picPreview.Image = TB.Imaging.modImaging.LoadBitmapWithoutLock(TempFile.FullName)
            If OldPreview IsNot Nothing Then OldPreview.Dispose()
            If fImageSettings.picPreview.Visible Then fImageSettings.picPreview.Invalidate()
            ' FileInfo caches Length from when it was created, so a new instance is needed to see
            ' the size of the file just written. CInt rounds to the nearest even number on a tie:
            ' 51,712 bytes is 50.5 KB and is shown as 50 KB.
            TempFile = New IO.FileInfo(TempFile.FullName)
            fImageSettings.lblImageSizeValue.Text = fImageSettings.picPreview.Image.Width & "x" & fImageSettings.picPreview.Image.Height & ", " & CInt(TempFile.Length / 1024) & " KB"
        Catch ex As Exception
        End Try
        ' This runs after the Try rather than inside it, so the resized copy is also released when
        ' saving or updating the preview throws.
        If ResizedBmp IsNot Nothing Then ResizedBmp.Dispose()

        Try
            If My.Computer.Network.IsAvailable Then
                Dim ErrorMessage As String = ""
                Dim Url As String = fUploadSettings.txtUrl.Text.Replace("http://", "ftp://")
                If Not String.IsNullOrEmpty(fUploadSettings.txtFolder.Text) Then Url = Url & "/" & fUploadSettings.txtFolder.Text
                Try
                    ' NextFileName runs before FileName is read, once on every attempt, including
                    ' attempts whose upload then fails.
                    fFileNameConfigurator.NextFileName()
                    Uploaded = cFileUpload.UploadFile(TempFile, Url & "/" & fFileNameConfigurator.FileName & "." & Extension, fUploadSettings.UserName, fUploadSettings.Password, ErrorMessage)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        ' Uploaded stays False when the network is unavailable, the upload reports failure or
        ' anything throws. OldUpload is then set 10 s ahead, so the next try comes 10 s plus one
        ' interval later: 100 s after the failure with the 90 s preset.
        If Not Uploaded Then
            Me.OldUpload = Now.Add(New System.TimeSpan(0, 0, 10))
        End If
    End Function

    Public ReadOnly Property DisplayTime() As Integer Implements VideoOutputInterface.DisplayTime
        Get
            Return 0
        End Get
    End Property

    Public Property ImageNeeded() As Boolean Implements VideoOutputInterface.ImageNeeded
        Get
            Return m_ImageNeeded
        End Get
        Set(ByVal value As Boolean)
            m_ImageNeeded = value
        End Set
    End Property

    Private disposedValue As Boolean = False        ' So dass mehrfache Aufrufe ermittelt werden können.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                cFileUpload = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable-Unterstützung "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Modell richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub New()
        ' CheckDlls runs first, so the quantizer library is already in place when a frame reaches
        ' SaveGif.
        CheckDlls()

        ' Starting one hour back lets the first frame pass the interval check at once, as long as
        ' the interval is under an hour.
        OldUpload = Now.Subtract(New System.TimeSpan(1, 0, 0))

        fUploadSettings = New frmUploadSettings
        fImageSettings = New frmImageSettings
        fFileNameConfigurator = New frmFileNameConfigurator

        ' Each key starts with a bracketed group number before the caption, and ReceiveCommand
        ' matches only phrases inside the caption. The three "Setting -" values are the presets 1
        ' to 3; the other values are 1, and ReceiveCommand ignores them.
        m_CommandDictionary.Add("[1]Show image settings", 1)
        m_CommandDictionary.Add("[1]Show upload settings", 1)
        m_CommandDictionary.Add("[1]Show filename settings", 1)
        m_CommandDictionary.Add("[2]Setting - Monitoring (999 buffered images / 90 sec)", 1)
        m_CommandDictionary.Add("[2]Setting - Live (single image / 1 sec)", 2)
        m_CommandDictionary.Add("[2]Setting - Screenshot (single good image / 10 sec)", 3)
        m_CommandDictionary.Add("[3]Open Viewer in IE", 1)

        ' Start-up defaults are GIF at quality 80, which SaveGif maps to 90 at 8 bits per pixel,
        ' numbered file names and a 90 s interval.
        fImageSettings.Quality = 80
        fImageSettings.Compressor = "GIF"
        fFileNameConfigurator.UseSingleFileName = False
        fFileNameConfigurator.SetDefaultConfiguration(1)
        fImageSettings.UploadInterval = New System.TimeSpan(0, 0, 90)
    End Sub
    Private Sub CheckDlls()
        ' On Error Resume Next lets construction continue whatever fails here; GIF saving then
        ' falls back to the GDI+ encoder in SaveGif or CalcOutput.
        On Error Resume Next
        Dim ImageMani As New IO.FileInfo(TB.System.modSystem.AppPath & "ImageManipulation.dll")
        ' The library is written next to the application from an embedded resource only when the
        ' file is missing, then silently unregistered and registered with regsvr32. Process.Start
        ' returns without waiting, so the 100 ms pauses are the only delay between the two calls
        ' and before construction goes on.
        If ImageMani.Exists = False Then
            System.IO.File.WriteAllBytes(ImageMani.FullName, My.Resources.ImageManipulation)
            Process.Start("regsvr32.exe", ControlChars.Quote & ImageMani.FullName & ControlChars.Quote & " /u /s")
            System.Threading.Thread.Sleep(100)
            Process.Start("regsvr32.exe", ControlChars.Quote & ImageMani.FullName & ControlChars.Quote & " /s")
            System.Threading.Thread.Sleep(100)
        End If
    End Sub
    ''' <summary>
    ''' Maps a 0 to 100 quality to a quantizer value and a bit depth in bands of ten. Below 40 the
    ''' value is fixed at 10 and the bit depth drops: under 10 gives 1 bit, 10 to 19 gives 2, 20 to
    ''' 29 gives 4 and 30 to 39 gives 8. From 40 up the depth stays at 8 while the value rises, and
    ''' negative input falls into the lowest band.
    ''' </summary>
    Public Sub SaveGif(ByVal FileName As String, ByVal Img As System.Drawing.Image, ByVal QualityPercent As Integer)
        Dim BitsPerPixel As Integer = 8
        Try
            Select Case QualityPercent
                Case Is < 10
                    QualityPercent = 10
                    BitsPerPixel = 1
                Case 10 To 19
                    QualityPercent = 10
                    BitsPerPixel = 2
                Case 20 To 29
                    QualityPercent = 10
                    BitsPerPixel = 4
                Case 30 To 39
                    QualityPercent = 10
                    BitsPerPixel = 8
                Case 40 To 49
                    QualityPercent = 20
                    BitsPerPixel = 8
                Case 50 To 59
                    QualityPercent = 40
                    BitsPerPixel = 8
                Case 60 To 69
                    QualityPercent = 60
                    BitsPerPixel = 8
                Case 70 To 79
                    QualityPercent = 80
                    BitsPerPixel = 8
                Case 80 To 89
                    QualityPercent = 90
                    BitsPerPixel = 8
                Case Else
                    QualityPercent = 100
                    BitsPerPixel = 8
            End Select
            ' Assigning the Double product to the Integer rounds it, rescaling the percentage to 0
            ' to 255: quality 60 stays 60 and becomes 153, and 90 or more becomes 255.
            QualityPercent *= 2.55
            Dim im As New ImageManipulation.OctreeQuantizer(QualityPercent, BitsPerPixel)
            ' The quantizer gets a clone, so Img itself is not passed and is still there for the
            ' fallback save.
            Dim QuantizedImg As System.Drawing.Bitmap = im.Quantize(Img.Clone)
            QuantizedImg.Save(FileName, System.Drawing.Imaging.ImageFormat.Gif)
            QuantizedImg.Dispose()
        Catch ex As Exception
            ' Any failure, including the quantizer library not loading, falls back to GDI+'s own
            ' GIF encoder, which runs without the quality setting.
            Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Gif)
        End Try
       
    End Sub
End Class
