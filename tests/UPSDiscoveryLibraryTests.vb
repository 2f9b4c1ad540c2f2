Imports UPSDiscoveryLibrary

Public Class UPSDiscoveryLibraryTests

    <Fact>
    Public Sub SetIP_BuildsTheRequestFromItsSectionsAndTheBody()
        Dim section As New BodySection()
        section.Body = New BodySection.Body_t With {.DHCP = True, .IPAddress = "127.0.0.3", .SubnetMask = "255.255.0.0", .Gateway = "127.0.0.1"}

        Dim request As Byte() = section.SetIP("ab", "xyz", "127.0.0.9")

        Assert.Equal(New Byte() {&H1, &H2, 2, &H61, &H62, 3, &H78, &H79, &H7A, 1, 127, 0, 0, 9, 255, 255, 0, 0, 127, 0, 0, 1}, request)
    End Sub

    <Fact>
    Public Sub SetIP_GivesNothingForAnAddressThatIsNotIPv4()
        ' Text that is not an address and an IPv6 address both give Nothing instead of a request.
        Dim section As New BodySection()
        section.Body = New BodySection.Body_t With {.IPAddress = "127.0.0.3", .SubnetMask = "255.0.0.0", .Gateway = "127.0.0.1"}

        Assert.Null(section.SetIP("ab", "xyz", "abc"))
        Assert.Null(section.SetIP("ab", "xyz", "::1"))
    End Sub

End Class
