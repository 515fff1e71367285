''' <summary>
''' How each picture is written: format, quality, size and the time between two uploads. picPreview shows the last
''' written file, lblImageSizeValue its size.
''' </summary>
Public Class frmImageSettings

    'The sizes of the cmbImageSize entries; 0 x 0 keeps the size of the frame.
    Private ReadOnly ImageSizes() As Size = {New Size(0, 0), New Size(640, 480), New Size(320, 240), New Size(160, 120)}

    Public Property Quality() As Integer
        Get
            Return tbQuality.Value
        End Get
        Set(ByVal value As Integer)
            tbQuality.Value = value
        End Set
    End Property

    ''' <summary>
    ''' "JPG", "GIF", "PNG" or "BMP"; another value leaves the selection as it is.
    ''' </summary>
    Public Property Compressor() As String
        Get
            Return CStr(cmbCompressor.SelectedItem)
        End Get
        Set(ByVal value As String)
            If cmbCompressor.Items.Contains(value) Then cmbCompressor.SelectedItem = value
        End Set
    End Property

    Public ReadOnly Property ImageSize() As Size
        Get
            Return ImageSizes(Math.Max(cmbImageSize.SelectedIndex, 0))
        End Get
    End Property

    Public Property UploadInterval() As TimeSpan
        Get
            Return TimeSpan.FromSeconds(nudInterval.Value)
        End Get
        Set(ByVal value As TimeSpan)
            nudInterval.Value = CDec(value.TotalSeconds)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        cmbImageSize.SelectedIndex = 0
    End Sub

    Private Sub tbQuality_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbQuality.ValueChanged
        lblQualityValue.Text = tbQuality.Value & " %"
    End Sub

    ''' <summary>
    ''' Hides a visible form so the instance and its settings survive, as the other dialogs do.
    ''' </summary>
    Private Sub frmImageSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Visible = True Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub
End Class
