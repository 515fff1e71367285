Public Class frmInput
    Private m_Url As String
    Private m_UserName As String
    Private m_Password As String
    Public ExitActive As Boolean
    Public Event UrlHasChanged()

    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            ' Each setter also writes to its text box so the form shows the assigned value.
            m_Url = value
            txtUrl.Text = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
            txtUserName.Text = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
            MaskedTextBoxPassword.Text = value
        End Set
    End Property
    Private Sub frmInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While visible and not exiting, closing only hides the form so it can be shown again with
        ' its values; at a Windows shutdown or logoff it closes.
        If ExitActive = False And Me.Visible And e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The typed values become Url, UserName and Password before the change is announced.
        Url = txtUrl.Text
        UserName = txtUserName.Text
        Password = MaskedTextBoxPassword.Text
        RaiseEvent UrlHasChanged()
    End Sub

    Private Sub btnDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDemo.Click
        ' Defaults are set first so UrlHasChanged handlers see the demo values.
        CreateDefaults()
        RaiseEvent UrlHasChanged()
    End Sub

    Private Sub CreateDefaults()
        Url = "http://203.0.113.37"
        UserName = "demouser"
        Password = "<password>"
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must follow InitializeComponent because the setters write to the text boxes.
        CreateDefaults()
    End Sub
End Class
