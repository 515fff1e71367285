Imports Xunit

Public Class IpAddressTests

    <Fact>
    Public Sub TypedAddressIsValidatedAndAnnounced()
        Dim Ctl As New InOut_Web.ucIpAddress
        Dim Changes As Integer = 0
        AddHandler Ctl.IpAddressChanged, Sub() Changes += 1
        Ctl.IpAddress = "127.0.0.9"
        Assert.Equal("127.0.0.9", Ctl.IpAddress)
        Assert.Equal(1, Changes)
        'An address that does not parse is ignored.
        Ctl.IpAddress = "300.1.1.1"
        Assert.Equal("127.0.0.9", Ctl.IpAddress)
        Assert.Equal(1, Changes)
    End Sub

End Class
