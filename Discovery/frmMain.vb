Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports UPSDiscoveryLibrary

''' <summary>
''' The main window: finds the devices on the LAN and opens the dialogs for the selected one.
''' </summary>
Public Class frmMain
    Private _IPSettings As New List(Of String())

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Discover()
    End Sub

    ''' <summary>
    ''' Sends "Discover" to the discovery address and lists every reply that comes in the next
    ''' three seconds, one row a device. Each reply's fields are kept for the dialogs.
    ''' </summary>
    Public Sub Discover()
        _IPSettings.Clear()
        DataGridView1.Rows.Clear()

        Dim udpSock As New UdpClient()
        udpSock.EnableBroadcast = True
        Dim CommBytes As Byte() = Encoding.ASCII.GetBytes("Discover")
        udpSock.Send(CommBytes, CommBytes.Length, New IPEndPoint(IPAddress.Parse(ConfigurationManager.AppSettings("DiscoveryAddress")), 54632))

        Dim timesUp As Date = Now.AddSeconds(3)
        Do While Now < timesUp
            If udpSock.Available > 0 Then
                Dim e As New IPEndPoint(IPAddress.Any, 0)
                Dim parts() As String = Encoding.ASCII.GetString(udpSock.Receive(e)).Split(","c)
                _IPSettings.Add(parts)
                DataGridView1.Rows.Add(parts)
            End If
            Thread.Sleep(10)
        Loop
        udpSock.Close()
    End Sub

    Private Sub btnDiscover_Click(sender As Object, e As EventArgs) Handles btnDiscover.Click
        Discover()
    End Sub

    Private Sub btnSetIP_Click(sender As Object, e As EventArgs) Handles btnSetIP.Click
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Dim dlg As New SetIP(_IPSettings(DataGridView1.CurrentRow.Index))
        dlg.DiscoverForm = Me
        ShowUnlessClosed(dlg)
    End Sub

    Private Sub btnSequence_Click(sender As Object, e As EventArgs) Handles btnSequence.Click
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        ShowUnlessClosed(New Sequence(_IPSettings(DataGridView1.CurrentRow.Index)))
    End Sub

    Private Sub btnUPSSetIP_Click(sender As Object, e As EventArgs) Handles btnUPSSetIP.Click
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Dim IPSettings() As String = _IPSettings(DataGridView1.CurrentRow.Index)
        Dim aUPS As New UPS()
        Dim body = aUPS.BodySection.Body
        body.DHCP = (IPSettings(2) = "on")
        body.IPAddress = IPSettings(3)
        body.SubnetMask = IPSettings(4)
        body.Gateway = IPSettings(5)
        aUPS.BodySection.Body = body
        Dim dlg As New UPSSetIP(aUPS)
        dlg.DiscoverForm = Me
        ShowUnlessClosed(dlg)
    End Sub

    Private Sub btnControlTest_Click(sender As Object, e As EventArgs) Handles btnControlTest.Click
        ShowUnlessClosed(New ControlTest())
    End Sub

    Private Sub btnUDPTest_Click(sender As Object, e As EventArgs) Handles btnUDPTest.Click
        ShowUnlessClosed(New UDPTest())
    End Sub

    ''' <summary>
    ''' SetIP and Sequence close themselves in their constructors when the login is cancelled or
    ''' the model can't be sequenced, so a dialog that is already disposed is not shown. The dialogs
    ''' dispose themselves when done, which Mono's modal loop doesn't survive, so they are owned
    ''' windows rather than modal ones.
    ''' </summary>
    Private Sub ShowUnlessClosed(ByVal dlg As Form)
        If Not dlg.IsDisposed Then
            dlg.Show(Me)
        End If
    End Sub

End Class
