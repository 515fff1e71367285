Imports System.Net
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Public Class clsFileUpload
    ''' <summary>
    ''' Request for the current upload; Reset clears it so that UploadFile builds a new one.
    ''' </summary>
    Private LocalFtpWebRequest As FtpWebRequest = Nothing
    Private LocalFtpWebResponse As FtpWebResponse
    ''' <summary>
    ''' The tray icon shows upload state: on while sending, off after success and error after a
    ''' failure. Clicking it opens the log.
    ''' </summary>
    Private WithEvents SysTrayIcon As New NotifyIcon
    Private icoOn As Icon = Icon.FromHandle(My.Resources.Upload_on.GetHicon)
    Private icoOff As Icon = Icon.FromHandle(My.Resources.Upload_off.GetHicon)
    Private icoError As Icon = Icon.FromHandle(My.Resources.Upload_error.GetHicon)
    ''' <summary>
    ''' Rolling log of timestamped messages, which AddLog caps at the 30 newest.
    ''' </summary>
    Private StateText As New List(Of String)


    Public Sub Reset()
        LocalFtpWebRequest = Nothing
    End Sub

    Private Sub AddLog(ByVal Text As String)
        StateText.Add(Now.ToString & ": " & Text)
        ' Drops the oldest entry once a 31st is added, so the list never holds more than 30.
        If StateText.Count > 30 Then StateText.RemoveAt(0)
        ' The tooltip shows only the newest entry, cut to 60 characters.
        SysTrayIcon.Text = ("SELREREX-WebCam_Net - " & StateText(StateText.Count - 1)).Substring(0, 60)
    End Sub

    Private Sub ShowLog()
        Dim S As String = ""
        For Each LogItem As String In StateText
            ' Joins all entries, oldest first, one per line.
            S = S & LogItem & vbNewLine
        Next
        MessageBox.Show(S, "SELREREX-WebCam_Net Upload Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Returns True on success. On any exception it sets ErrorMessage, logs the url and file, shows
    ''' the error icon and returns False. ErrorMessage is left untouched on success.
    ''' </summary>
    Public Function UploadFile(ByVal LocalFile As FileInfo, ByVal Url As String, ByVal UserName As String, ByVal Password As String, ByRef ErrorMessage As String) As Boolean
        Try
            Dim urlWithUserNameAndPassword As String = Url
            With SysTrayIcon
                .Visible = True
                .Icon = icoOn
                AddLog("Uploading image to: " & Url)
            End With
            ' Clearing the request first means the block below always builds a fresh request for
            ' this call.
            Call Reset()
            If LocalFtpWebRequest Is Nothing Then
                ' Credentials go into the URL only when the user name or the password is set.
                If String.IsNullOrEmpty(UserName) And String.IsNullOrEmpty(Password) Then
                    urlWithUserNameAndPassword = Url
                Else
                    Dim rootUrlLocation As Integer = urlWithUserNameAndPassword.IndexOf("://") + "://".Length
                    urlWithUserNameAndPassword = Url.Substring(0, rootUrlLocation) & Uri.EscapeDataString(UserName) & ":" & Uri.EscapeDataString(Password) & "@" & Url.Substring(rootUrlLocation)
                End If
                LocalFtpWebRequest = CType(WebRequest.Create(New Uri(urlWithUserNameAndPassword)), FtpWebRequest)
                LocalFtpWebRequest.Method = WebRequestMethods.Ftp.UploadFile
                ' Binary mode sends the image bytes unchanged. Setting Proxy to Nothing connects
                ' directly.
                LocalFtpWebRequest.UseBinary = True
                LocalFtpWebRequest.Proxy = Nothing
            End If
            ' The whole file is read into memory, so its length must fit in an Integer.
            Dim content() As Byte = New Byte(CInt(LocalFile.Length - 1)) {}
            Using ls As FileStream = LocalFile.OpenRead()
                ls.Read(content, 0, Convert.ToInt32(LocalFile.Length))
            End Using
            Using ws As Stream = LocalFtpWebRequest.GetRequestStream()
                ws.Write(content, 0, content.Length)
            End Using
            ' Getting the response completes the upload and raises server errors as exceptions,
            ' which the Catch handles.
            LocalFtpWebResponse = CType(LocalFtpWebRequest.GetResponse(), FtpWebResponse)
            LocalFtpWebResponse.Close()

        Catch ex As Exception
            SysTrayIcon.Icon = icoError
            ErrorMessage = ex.Message
            Call AddLog("Error in clsFileUpload:UploadFile: " & ex.Message & " (url=" & Url & ")(file=" & LocalFile.FullName & ")")
            Return False
        End Try
        SysTrayIcon.Icon = icoOff
        Call AddLog("Image uploaded to: " & Url)
        Return True
    End Function

    Private Sub SysTrayIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysTrayIcon.Click
        Call ShowLog()
    End Sub

    ' =================================================================================
    ' init
    ' =================================================================================

    Public Sub New()
        ' Starts hidden with the idle icon. UploadFile makes it visible when an upload starts.
        SysTrayIcon.Icon = icoOff
        SysTrayIcon.Text = "SELREREX-WebCam_Net - Image file uploader"
        SysTrayIcon.Visible = False
    End Sub

End Class
