' Builds upload file names from a template typed into one of two text boxes, single or multi, on a
' form that stays alive between uses. NextFileName picks the active template and advances the
' image index through NextImageIndex. It then uses StringExtract to cut out each {n:format}
' placeholder in turn and inserts the String.Format result at the same position. The FileName
' property returns the stored name and mirrors it into txtFileName. The text boxes, radio buttons
' and properties keep each other in sync through change events.
Imports System.ComponentModel
Imports Out_WebUpload.TB.String
Imports Out_WebUpload.TB.Web

Public Class frmFileNameConfigurator
#Region " member declaration "
    Dim m_FileName As String = Nothing
    Dim m_ImageIndex As Int32
    Dim m_IpAddress As String
    Dim m_ComputerName As String
    Dim m_Date As Date
    Dim m_Time As Date
    Dim m_UseSingleFileName As Boolean
    Dim m_SingleFileName As String
    Dim m_MultiFileNames As String
#End Region

#Region " public properties "
    Public Property SingleFileName() As String
        Get
            Return m_SingleFileName
        End Get
        Set(ByVal value As String)
            m_SingleFileName = value
            ' The comparison breaks the loop in which setting the text raises TextChanged, whose
            ' handler calls this setter again.
            If txtSingleFile.Text <> value Then
                txtSingleFile.Text = value
            End If
        End Set
    End Property

    Public Property MultiFileNames() As String
        Get
            Return m_MultiFileNames
        End Get
        Set(ByVal value As String)
            m_MultiFileNames = value
            If txtMultiFiles.Text <> value Then
                txtMultiFiles.Text = value
            End If
        End Set
    End Property

    Public Property UseSingleFileName() As Boolean
        Get
            Return m_UseSingleFileName
        End Get
        Set(ByVal value As Boolean)
            m_UseSingleFileName = value

            ' Checking a radio button raises its CheckedChanged handler, which sets this property
            ' again. That repeat stops because re-checking an already checked button raises no
            ' further event.
            If value = True Then
                rbSingleFile.Checked = True
            End If

            If value = False Then
                rbMultiFiles.Checked = True
            End If
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            ' A name is only generated on the first read; later reads return the same name until
            ' NextFileName is called again.
            If m_FileName Is Nothing Then
                NextFileName()
            End If
            Me.ShowNewFileName(m_FileName)
            Return m_FileName
        End Get
    End Property
#End Region

#Region " private methods "

    ''' <summary>
    ''' Keeps the index within txtMin..txtMax and wraps to the minimum when it passes the maximum.
    ''' With min 1 and max 3, an index of 3 becomes 4 and then 1. Non-numeric bounds make Convert
    ''' throw, which resets the index to 1.
    ''' </summary>
    Private Sub NextImageIndex()

        m_ImageIndex += 1

        Try
            If m_ImageIndex < Convert.ToInt32(txtMin.Text) Then
                m_ImageIndex = Convert.ToInt32(txtMin.Text)
            End If

            If m_ImageIndex > Convert.ToInt32(txtMax.Text) Then
                m_ImageIndex = Convert.ToInt32(txtMin.Text)
            End If
        Catch ex As Exception
            m_ImageIndex = 1
        End Try
    End Sub

    Private Delegate Sub SingleDelegate(ByVal ThisString As String)
    Private Sub ShowNewFileName(ByVal NewFileName As String)
        ' Invoke blocks the calling thread until the UI thread has updated the text box, so
        ' callers on worker threads can use FileName.
        If InvokeRequired Then
            Invoke(New SingleDelegate(AddressOf ShowNewFileName), New Object() {NewFileName})
        Else
            txtFileName.Text = NewFileName
        End If
    End Sub


    Public Sub NextFileName()
        Dim FormatString As String
        Dim StartIndex As Int32
        Dim Keys As String
        Dim StringParameter As String

        If UseSingleFileName = True Then
            StringParameter = txtSingleFile.Text
        Else
            StringParameter = txtMultiFiles.Text
        End If

        ' The index advances once per generated name, however many {3} placeholders the template
        ' holds.
        NextImageIndex()

        ' Each pass removes one placeholder and inserts its formatted value where it stood. For
        ' "cam_{3:000}_{4:}" with index 7, the first pass yields "cam_007_{4:}" and the second
        ' substitutes the computer name. The loop ends when no complete {...} pair remains.
        Do
            FormatString = "{" & StringExtract(StringParameter, "{", "}", StartIndex) & "}"
            If StartIndex < 0 Then Exit Do

            ' add variables here
            ' A placeholder that cannot be filled in (a wrong slot or format) is left out.
            Try
                ' Format slots: 0 is empty, 1 and 2 are the current time (meant for date and time
                ' formats), 3 is the image index, 4 the computer name, 5 the IP address.
                FormatString = String.Format(FormatString, "", Now, Now, m_ImageIndex, m_ComputerName, m_IpAddress)
            Catch ex As FormatException
                FormatString = ""
            End Try
            StringParameter = StringParameter.Insert(StartIndex, FormatString)

        Loop

        Keys = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789-_.()"
        ' The result is trimmed against this set of letters, digits and -_.() before it is stored
        ' as the file name.
        StringParameter = StringParameter.TrimToChars(Keys.ToCharArray)
        m_FileName = StringParameter


    End Sub


    ''' <summary>
    ''' Removes the first KeyStart...KeyEnd span, delimiters included, from FullString in place and
    ''' returns the text between them. StartIndex receives the position of KeyStart, or -1 when the
    ''' string is empty, has no KeyStart, or has no KeyEnd after it. In those cases FullString is
    ''' left unchanged.
    ''' </summary>
    Private Function StringExtract(ByRef FullString As String, ByVal KeyStart As String, ByVal KeyEnd As String, ByRef StartIndex As Int32) As String
        Dim StartPosition As Int32
        Dim EndPosition As Int32
        Dim NewFullString As String = FullString
        Dim Extract As String = ""

        StartIndex = -1

        If String.IsNullOrEmpty(FullString) Then Return Extract
        StartPosition = FullString.IndexOf(KeyStart)

        If StartPosition < 0 Then Return Extract
        ' The search starts after the opening key, so the matching close is the first one
        ' following it.
        EndPosition = FullString.IndexOf(KeyEnd, StartPosition + 1)

        If EndPosition < StartPosition Then Return Extract
        Extract = FullString.Substring(StartPosition + KeyStart.Length, EndPosition - StartPosition - KeyStart.Length)

        NewFullString = FullString.Substring(0, StartPosition) & FullString.Substring(EndPosition + KeyEnd.Length)
        FullString = NewFullString
        StartIndex = StartPosition

        Return Extract
    End Function

    Private Sub rbMultiFiles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMultiFiles.CheckedChanged
        UseSingleFileName = Not rbMultiFiles.Checked
        ' Resetting to 0 makes the next NextImageIndex start again at the minimum.
        m_ImageIndex = 0
    End Sub

#End Region

#Region " public methods "

    ''' <summary>
    ''' An index the combo box rejects is swallowed and the current selection stays.
    ''' </summary>
    Public Sub SetDefaultConfiguration(ByVal Index As Int32)
        Try
            cmbConfigurations.SelectedIndex = Index
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region " form events "

    Sub New()
        InitializeComponent()

        'init members
        m_IpAddress = IpAddress()
        ' Underscores are stripped from the computer name before it feeds slot 4 and the label.
        m_ComputerName = My.Computer.Name.Replace("_", "")
        m_ImageIndex = 0
        m_Date = Now
        m_Time = Now

        lblIpAddressValue.Text = m_IpAddress
        lblComputerNameValue.Text = m_ComputerName
        lblImageIndexValue.Text = m_ImageIndex
        ' Selecting entry 0 raises SelectedIndexChanged, which loads the first preset into
        ' txtMultiFiles.
        cmbConfigurations.SelectedIndex = 0

        ToolTip.SetToolTip(txtMin, "Minimum of image index")
        ToolTip.SetToolTip(txtMax, "Maximum of image index")

        TimerRefreshTime.Enabled = True
    End Sub

    Private Sub TimerRefreshTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefreshTime.Tick
        ' These fields only feed the labels; NextFileName reads Now itself.
        m_Time = Now
        m_Date = Now
        lblTimeValue.Text = m_Time.ToLongTimeString
        lblDateValue.Text = m_Time.ToShortDateString
    End Sub

    Private Sub frmFileNameConfigurator_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A visible form is hidden and the close is cancelled, so the instance and its settings
        ' survive for later FileName reads.
        If Me.Visible = True Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

#End Region

    Private Sub btnDateHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateHelp.Click
        Dim HelpUrl As String
        HelpUrl = "http://www.webcam-help.example/static/site/date_and_time_formats.asp?key=date"
        ' The computer name, product name and version are appended as query parameters before the
        ' page is opened with the default handler.
        HelpUrl &= "&computername=" & My.Computer.Name
        HelpUrl &= "&software=" & My.Application.Info.ProductName
        HelpUrl &= "&softwareversion=" & My.Application.Info.Version.ToString
        Process.Start(HelpUrl)
    End Sub

    Private Sub btnTimeHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimeHelp.Click
        Dim HelpUrl As String
        HelpUrl = "http://www.webcam-help.example/static/site/date_and_time_formats.asp?key=time"
        HelpUrl &= "&computername=" & My.Computer.Name
        HelpUrl &= "&software=" & My.Application.Info.ProductName
        HelpUrl &= "&softwareversion=" & My.Application.Info.Version.ToString
        Process.Start(HelpUrl)
    End Sub

    Private Sub cmbConfigurations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConfigurations.SelectedIndexChanged
        ' Each preset is a multi-file template using the slot numbers passed to String.Format in
        ' NextFileName. Indexes outside 0 to 3 leave the text unchanged.
        Select Case cmbConfigurations.SelectedIndex
            Case 0
                txtMultiFiles.Text = "cam_{3:000}_{1:dd-MM-yyyy}_{2:HH-mm-ss}({4:})"
            Case 1
                txtMultiFiles.Text = "cam_{3:000}_{4:}"
            Case 2
                txtMultiFiles.Text = "cam_{1:D}_{2:T}_{4:}"
            Case 3
                txtMultiFiles.Text = "cam_{4:}_{5:}_{1:D}_{2:T}"
        End Select
    End Sub

    Private Sub rbSingleFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSingleFile.CheckedChanged
        Me.UseSingleFileName = rbSingleFile.Checked
    End Sub

    Private Sub txtSingleFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSingleFile.TextChanged
        ' Text changes raised off the UI thread are re-dispatched to it before the property is
        ' updated.
        If InvokeRequired Then
            Invoke(New EventHandler(AddressOf txtSingleFile_TextChanged), New Object() {sender, e})
        Else
            Me.SingleFileName = txtSingleFile.Text
        End If
    End Sub

    Private Sub txtMultiFiles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMultiFiles.TextChanged
        If InvokeRequired Then
            Invoke(New EventHandler(AddressOf txtMultiFiles_TextChanged), New Object() {sender, e})
        Else
            Me.MultiFileNames = txtMultiFiles.Text
        End If
    End Sub
End Class
