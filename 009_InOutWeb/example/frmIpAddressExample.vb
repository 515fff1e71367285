'Example of the IP-address control: prints each address that is typed into it.
Public Class frmIpAddressExample
    Inherits Form

    Private WithEvents IpAddress As New InOut_Web.ucIpAddress With {.Location = New Point(12, 12)}

    Public Sub New()
        Me.Text = "IP address"
        Me.ClientSize = New Size(220, 60)
        Me.Controls.Add(IpAddress)
    End Sub

    Private Sub IpAddress_IpAddressChanged() Handles IpAddress.IpAddressChanged
        Console.WriteLine(IpAddress.IpAddress)
        Me.Text = IpAddress.IpAddress
    End Sub
End Class
