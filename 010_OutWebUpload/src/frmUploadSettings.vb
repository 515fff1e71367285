''' <summary>
''' Where the pictures go: the ftp address (an http:// address is used as ftp://), a folder below it, and the login.
''' </summary>
Public Class frmUploadSettings

    Public Property UserName() As String
        Get
            Return txtUserName.Text
        End Get
        Set(ByVal value As String)
            txtUserName.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Hides a visible form so the instance and its settings survive, as the other dialogs do.
    ''' </summary>
    Private Sub frmUploadSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Visible = True Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub
End Class
