Imports System.Net
Imports System.Threading
Imports System.IO
Imports System.Windows.Forms

Public Class FtpState
    Private wait As ManualResetEvent
    Public Sub New()
        wait = New ManualResetEvent(False)
    End Sub
    Public ReadOnly Property OperationComplete() As ManualResetEvent
        Get
            Return wait
        End Get
    End Property

    Private m_request As FtpWebRequest
    Public Property Request() As FtpWebRequest
        Get
            Return m_request
        End Get
        Set(ByVal value As FtpWebRequest)
            m_request = value
        End Set
    End Property

    Private m_fileName As String
    Public Property FileName() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal value As String)
            m_fileName = value
        End Set
    End Property

    Private m_operationException As Exception = Nothing
    Public Property OperationException() As Exception
        Get
            Return m_operationException
        End Get
        Set(ByVal value As Exception)
            m_operationException = value
        End Set
    End Property

    Private status As String
    Public Property StatusDescription() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
        End Set
    End Property
End Class

Public Class AsynchronousFtpUpLoader
    Delegate Sub UpdateTextCallback(ByVal text As String)
    Delegate Sub UpdateProgressCallback(ByVal bytesRead As Long, ByVal bytesMaximum As Long)
    Private Shared m_lblStatus As Label ' Label used to show upload status'
    Private Shared m_prgBar As ProgressBar  ' Progress Bar Used to show Upload Progress'
    Private Shared fileLength As Long

    Public Shared Sub UpdateText(ByVal text As String)
        m_lblStatus.Text = text
    End Sub

    Public Shared Sub UpdateProgress(ByVal bytesRead As Long, ByVal bytesMaximum As Long)
        If bytesMaximum > 0 Then m_prgBar.Value = CInt(bytesRead * (100 / bytesMaximum))
    End Sub

    ' Ensure url construction only once is during allocation of ftp requests
    Public Shared Function UrlWithUserNameAndPassword(ByVal Url As String, ByVal UserName As String, ByVal Password As String) As String
        UrlWithUserNameAndPassword = Url
        If String.IsNullOrEmpty(UserName) And String.IsNullOrEmpty(Password) Then
            UrlWithUserNameAndPassword = Url
        Else
            Dim rootUrlLocation As Integer = UrlWithUserNameAndPassword.IndexOf("://") + "://".Length
            UrlWithUserNameAndPassword = Url.Substring(0, rootUrlLocation) & Uri.EscapeDataString(UserName) & ":" & Uri.EscapeDataString(Password) & "@" & Url.Substring(rootUrlLocation)
        End If
    End Function

    ' Initiate the file upload from the ftp root
    Public Shared Sub Upload(ByVal fi As FileInfo, ByVal Url As String, ByVal UserName As String, ByVal Password As String, ByVal lblStatus As Label, ByVal prgBar As ProgressBar)
        fileLength = fi.Length
        ' Update the user interface and inform user of upload progress'
        m_lblStatus = lblStatus
        m_prgBar = prgBar
        If m_lblStatus IsNot Nothing Then
            m_lblStatus.Invoke(New UpdateTextCallback(AddressOf UpdateText), New Object() {"upload ... / " & fileLength.ToString})
        End If

        If m_prgBar IsNot Nothing Then
            m_prgBar.Step = 1
            m_prgBar.Minimum = 0
            m_prgBar.Maximum = 100
            m_prgBar.Visible = True
            m_prgBar.Invoke(New UpdateProgressCallback(AddressOf UpdateProgress), New Object() {5, fileLength})
        End If

        ' create the state object'
        Dim state As New FtpState

        ' construct url
        Url = UrlWithUserNameAndPassword(Url, UserName, Password)

        ' Allocate the ftp request'
        Dim request As FtpWebRequest = CType(WebRequest.Create(New Uri(Url)), FtpWebRequest)
        request.Method = WebRequestMethods.Ftp.UploadFile
        request.UseBinary = True
        request.Proxy = Nothing
        ' tell the state object which request we are using'
        state.Request = request
        state.FileName = fi.FullName

        ' Get the event to wait on'
        Dim waitObject As ManualResetEvent = state.OperationComplete

        ' Asynchronously get the stream for the file contents'
        request.BeginGetRequestStream(New AsyncCallback(AddressOf EndGetStreamCallback), state)

        ' Wait for the event to be signalled - does not block the user interface'
        Dim blnFlag As Boolean = False
        Do
            blnFlag = waitObject.WaitOne(200, True)
            Application.DoEvents()
        Loop While Not blnFlag

        ' Transaction complete - throw exception if we had one with the operation'
        If state.OperationException IsNot Nothing Then
            Throw state.OperationException
        End If
    End Sub

    ' The EndGetStreamCallback method completes a call to BeginGetRequestStream'
    Private Shared Sub EndGetStreamCallback(ByVal ar As IAsyncResult)
        Dim state As FtpState = CType(ar.AsyncState, FtpState)
        Dim requestStream As Stream = Nothing
        Try
            ' End the asynchronous call to get the request stream'
            requestStream = state.Request.EndGetRequestStream(ar)
            ' Copy the file contents to the request stream'
            Const BufferSize As Integer = 2048

            Dim buffer(BufferSize - 1) As Byte
            Dim bytesRead As Integer = 0
            Dim bytesSent As Integer = 0 'octets traites

            ' Load the stream directly'
            Using fs As FileStream = File.OpenRead(state.FileName)
                Do
                    bytesRead = fs.Read(buffer, 0, BufferSize)
                    requestStream.Write(buffer, 0, bytesRead)
                    bytesSent += bytesRead

                    ' Update status of uploading file'
                    If m_lblStatus IsNot Nothing Then
                        m_lblStatus.Invoke(New UpdateTextCallback(AddressOf UpdateText), New Object() {bytesSent.ToString & " / " & fileLength.ToString})
                    End If

                    If m_prgBar IsNot Nothing Then
                        m_prgBar.Invoke(New UpdateProgressCallback(AddressOf UpdateProgress), New Object() {CLng(bytesSent), fileLength})
                    End If

                Loop While bytesRead <> 0
            End Using

            requestStream.Close()

            ' Asynchronously get the response to the upload request'
            state.Request.BeginGetResponse(New AsyncCallback(AddressOf EndGetResponseCallback), state)
        Catch e As Exception
            ' Return exception to the main application thread.'
            If requestStream IsNot Nothing Then requestStream.Close()
            state.OperationException = e
            state.OperationComplete.Set()
            Return
        End Try
    End Sub

    ' The EndGetResponseCallback method  
    ' completes a call to BeginGetResponse'
    Private Shared Sub EndGetResponseCallback(ByVal ar As IAsyncResult)
        Dim state As FtpState = CType(ar.AsyncState, FtpState)
        Dim response As FtpWebResponse = Nothing
        Try
            response = CType(state.Request.EndGetResponse(ar), FtpWebResponse)
            response.Close()
            state.StatusDescription = response.StatusDescription
            ' Signal the main application thread that  
            ' the operation is complete.'
            state.OperationComplete.Set()
        Catch e As Exception
            ' Return exception to the main application thread.'
            If m_lblStatus IsNot Nothing Then
                m_lblStatus.Invoke(New UpdateTextCallback(AddressOf UpdateText), New Object() {e.Message})
            End If
            state.OperationException = e
            state.OperationComplete.Set()
            Return
        End Try
    End Sub

End Class
