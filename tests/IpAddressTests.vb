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
        'So is an IPv6 address, which the four fields cannot show.
        Ctl.IpAddress = "::1"
        Assert.Equal("127.0.0.9", Ctl.IpAddress)
    End Sub

    <Fact>
    Public Sub SavedAddressIsReadBackOnceTheFlagIsSet()
        Dim Ip As String = "10.0.0." & New Random().Next(2, 255)
        Dim Ctl As New InOut_Web.ucIpAddress With {.Name = "ipSaved", .SaveIpFlag = True}
        Ctl.IpAddress = "10.0.0.1"
        Ctl.IpAddress = Ip
        Assert.Equal(Ip, New InOut_Web.ucIpAddress With {.Name = "ipSaved", .SaveIpFlag = True}.IpAddress)
    End Sub

End Class
