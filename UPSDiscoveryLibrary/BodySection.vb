Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The body of a UPS request. SetIP lays out the whole request as:
''' byte 0, the TokenSection (Direction clear for a request, CommandID 1 for Set IP);
''' byte 1, the EncryptionSection (Authentication set, no encryption);
''' then the user name and the password, each as one length byte followed by its ASCII bytes;
''' one byte for DHCP (1 on, 0 off); and four bytes each for the new IP address, the subnet mask
''' and the gateway, in network order.
''' </summary>
Public Class BodySection
    Public Structure Body_t
        Public DHCP As Boolean
        Public IPAddress As String
        Public SubnetMask As String
        Public Gateway As String
    End Structure

    Public Property Body As Body_t

    Public Function SetIP(ByVal userName As String, ByVal password As String, ByVal newIPAddress As String) As Byte()
        Dim newAddress As IPAddress = Nothing
        If Not IPAddress.TryParse(newIPAddress, newAddress) OrElse newAddress.AddressFamily <> AddressFamily.InterNetwork Then
            Return Nothing
        End If

        Dim token As New TokenSection()
        token.CommandID = New System.Collections.BitArray(New Boolean() {True, False, False, False})
        Dim encryption As New EncryptionSection()
        encryption.Authentication = True

        Dim request As New List(Of Byte) From {token.toByte(), encryption.toByte()}
        For Each text As String In New String() {userName, password}
            request.Add(CByte(text.Length))
            request.AddRange(System.Text.Encoding.ASCII.GetBytes(text))
        Next
        request.Add(If(Me.Body.DHCP, CByte(1), CByte(0)))
        request.AddRange(newAddress.GetAddressBytes())
        request.AddRange(IPAddress.Parse(Me.Body.SubnetMask).GetAddressBytes())
        request.AddRange(IPAddress.Parse(Me.Body.Gateway).GetAddressBytes())
        Return request.ToArray()
    End Function

End Class
